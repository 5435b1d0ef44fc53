''' <summary>
''' A public class with an empty body, holding no fields, so all its instances behave the same.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TL_MS_FD_M_B_C_NC_S_TW_EXP

End Class
