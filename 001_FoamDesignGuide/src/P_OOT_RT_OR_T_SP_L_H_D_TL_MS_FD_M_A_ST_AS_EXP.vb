''' <summary>
''' Declares a public class with no members, so instances hold no state beyond Object.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_H_D_TL_MS_FD_M_A_ST_AS_EXP

End Class
