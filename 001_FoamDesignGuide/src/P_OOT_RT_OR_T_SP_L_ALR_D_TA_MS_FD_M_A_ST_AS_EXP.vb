''' <summary>
''' Declares a public class with no members, so its instances carry no data of their own.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TA_MS_FD_M_A_ST_AS_EXP
End Class
