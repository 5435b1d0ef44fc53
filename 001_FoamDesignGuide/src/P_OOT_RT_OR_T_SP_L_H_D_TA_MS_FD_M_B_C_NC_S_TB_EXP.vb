''' <summary>
''' A public class with an empty body: it adds no state or behaviour.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_H_D_TA_MS_FD_M_B_C_NC_S_TB_EXP

End Class
