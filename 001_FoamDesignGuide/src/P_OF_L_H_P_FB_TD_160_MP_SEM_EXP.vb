''' <summary>
''' Declares a public class with no fields, properties or methods of its own.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_160_MP_SEM_EXP

End Class
