''' <summary>
''' Declares a public class, with no members given in this declaration.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_30_MP_SUR_EXP

End Class
