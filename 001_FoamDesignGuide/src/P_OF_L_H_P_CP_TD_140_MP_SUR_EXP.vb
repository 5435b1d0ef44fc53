''' <summary>
''' Declares a public class with no fields, properties or methods, which can be instantiated only
''' through its implicit parameterless constructor.
''' </summary>
Public Class P_OF_L_H_P_CP_TD_140_MP_SUR_EXP

End Class
