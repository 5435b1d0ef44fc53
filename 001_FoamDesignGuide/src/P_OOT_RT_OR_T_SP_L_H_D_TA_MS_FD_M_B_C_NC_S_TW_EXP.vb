''' <summary>
''' Public class declaring nothing itself; instances offer just what Object provides.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_H_D_TA_MS_FD_M_B_C_NC_S_TW_EXP

End Class
