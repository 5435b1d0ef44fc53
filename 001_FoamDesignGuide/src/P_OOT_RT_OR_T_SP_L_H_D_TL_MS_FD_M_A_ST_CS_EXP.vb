''' <summary>
''' Declares a public class with no fields or methods, inheriting only Object's default behavior.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_H_D_TL_MS_FD_M_A_ST_CS_EXP

End Class
