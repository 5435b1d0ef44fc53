''' <summary>
''' Declares a public class with no members, so its instances hold no state beyond what Object
''' gives.
''' </summary>
Public Class P_OOT_RT_OR_SP_L_ALR_D_TA_MS_FD_M_B_C_NC_S_TA_EXP
End Class
