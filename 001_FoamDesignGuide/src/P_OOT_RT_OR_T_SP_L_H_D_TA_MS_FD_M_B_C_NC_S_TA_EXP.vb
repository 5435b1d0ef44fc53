''' <summary>
''' Defines a public class holding no fields, properties or methods of its own.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_H_D_TA_MS_FD_M_B_C_NC_S_TA_EXP

End Class
