''' <summary>
''' Declares an empty public class with only the default constructor and inherited Object members.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_120_MP_SUR_EXP

End Class
