''' <summary>
''' Provides an empty public class body with no state or logic, so any instance is interchangeable
''' with another apart from reference identity.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TL_MS_FD_M_A_ST_TS_EXP

End Class
