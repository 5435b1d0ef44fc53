''' <summary>
''' Defines a public class with no members, so only Object's inherited behavior applies.
''' </summary>
Public Class P_LR_M_FW_ST_WP_EXP

End Class
