''' <summary>
''' Declares an empty public class with no fields or methods, so instances carry no state beyond the
''' default constructor that Visual Basic supplies.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TL_MS_FD_M_A_ST_AS_EXP

End Class
