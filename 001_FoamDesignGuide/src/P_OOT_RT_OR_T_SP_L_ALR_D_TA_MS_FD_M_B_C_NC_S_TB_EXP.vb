''' <summary>
''' Declares a public class with no fields or methods, so every instance holds no data of its own.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TA_MS_FD_M_B_C_NC_S_TB_EXP
End Class
