''' <summary>
''' Declares a public class with no members, so instances carry no state or behavior.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_120_MP_SEM_EXP

End Class
