''' <summary>
''' Defines an empty public class whose instances only have the implicit parameterless constructor
''' and inherited Object members.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TA_MS_FD_M_B_C_NC_S_MS_EXP
End Class
