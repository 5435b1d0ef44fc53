''' <summary>
''' Declares a public memberless class whose instances have only Object's members and default
''' constructor.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_H_D_TL_MS_FD_M_A_ST_MS_EXP

End Class
