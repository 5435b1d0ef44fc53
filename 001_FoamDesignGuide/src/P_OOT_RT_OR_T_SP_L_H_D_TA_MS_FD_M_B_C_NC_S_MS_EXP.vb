''' <summary>
''' Declares a public class with no members, so instances carry only inherited Object behaviour.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_H_D_TA_MS_FD_M_B_C_NC_S_MS_EXP

End Class
