''' <summary>
''' Defines a public class that contains no fields, methods or properties at all.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_60_MP_SUB_EXP
End Class
