''' <summary>
''' Declares a public class with no members, so instances hold no state and inherit only Object's
''' behavior.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_160_MP_SUR_EXP

End Class
