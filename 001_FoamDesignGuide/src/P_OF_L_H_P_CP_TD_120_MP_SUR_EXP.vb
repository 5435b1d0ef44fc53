''' <summary>
''' Declares a public class with no members, so instances hold no state and offer only the default
''' constructor.
''' </summary>
Public Class P_OF_L_H_P_CP_TD_120_MP_SUR_EXP

End Class
