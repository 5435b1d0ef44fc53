''' <summary>
''' Declares a public class with no members; instances carry only their type and inherited Object
''' behavior.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_140_MP_SUR_EXP

End Class
