''' <summary>
''' Declares a public class with no members of its own, relying solely on Object's members.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_H_D_TL_MS_FD_M_A_ST_TS_EXP

End Class
