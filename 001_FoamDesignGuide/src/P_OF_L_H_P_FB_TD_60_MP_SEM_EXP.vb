''' <summary>
''' Declares an empty public class with no members, state or behavior of its own.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_60_MP_SEM_EXP
End Class
