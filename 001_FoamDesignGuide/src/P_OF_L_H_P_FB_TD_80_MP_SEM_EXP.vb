''' <summary>
''' A public class with an empty body, so it adds nothing beyond what Object already provides.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_80_MP_SEM_EXP
End Class
