''' <summary>
''' Provides a public class without fields, properties or methods, so it has no behavior.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_140_MP_SEM_EXP

End Class
