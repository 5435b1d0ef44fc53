''' <summary>
''' Defines a public class with no members at all, so creating one yields an object holding no data
''' and exposing only inherited Object methods.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TL_MS_FD_M_A_ST_CS_EXP

End Class
