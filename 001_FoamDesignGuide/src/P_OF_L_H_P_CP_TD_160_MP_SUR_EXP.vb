''' <summary>
''' Declares a public class with no members, so instances carry no state and offer only inherited
''' Object behavior.
''' </summary>
Public Class P_OF_L_H_P_CP_TD_160_MP_SUR_EXP

End Class
