''' <summary>
''' Defines a public class with no fields, properties or methods declared in its body.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_O200_MP_SEM_EXP

End Class
