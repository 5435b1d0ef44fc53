''' <summary>
''' Declares a public class with no members, so it holds no state and defines no behavior.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_140_MP_SUB_EXP

End Class
