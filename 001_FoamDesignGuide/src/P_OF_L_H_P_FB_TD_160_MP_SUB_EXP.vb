''' <summary>
''' Declares a public class with no members, so any use rests on its type alone.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_160_MP_SUB_EXP

End Class
