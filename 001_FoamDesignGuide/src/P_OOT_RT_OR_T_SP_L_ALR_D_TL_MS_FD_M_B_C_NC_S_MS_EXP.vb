''' <summary>
''' An empty public class, with only the implicit parameterless constructor and the members
''' inherited from Object.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TL_MS_FD_M_B_C_NC_S_MS_EXP

End Class
