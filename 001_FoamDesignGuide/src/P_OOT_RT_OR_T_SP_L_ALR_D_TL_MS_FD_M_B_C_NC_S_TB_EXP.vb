''' <summary>
''' Empty public class: the compiler supplies a public parameterless constructor, and Object
''' supplies every other member.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TL_MS_FD_M_B_C_NC_S_TB_EXP

End Class
