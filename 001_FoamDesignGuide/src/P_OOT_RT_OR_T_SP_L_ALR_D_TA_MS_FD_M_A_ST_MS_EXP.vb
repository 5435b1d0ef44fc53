''' <summary>
''' Declares a public class with no members; everything it exposes is inherited from Object.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TA_MS_FD_M_A_ST_MS_EXP
End Class
