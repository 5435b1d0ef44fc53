''' <summary>
''' Defines a public class whose body is empty, so it only has what Object provides.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_80_MP_SUR_EXP

End Class
