''' <summary>
''' Declares an empty public class; instances have only the default constructor and Object's
''' members.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_H_D_TL_MS_FD_M_B_C_NC_S_TW_EXP

End Class
