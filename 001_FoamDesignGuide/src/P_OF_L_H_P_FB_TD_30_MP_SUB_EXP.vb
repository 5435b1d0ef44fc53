''' <summary>
''' Declares a public class; its body here holds no state or behavior.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_30_MP_SUB_EXP

End Class
