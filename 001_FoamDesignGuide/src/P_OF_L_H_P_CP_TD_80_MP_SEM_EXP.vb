''' <summary>
''' Declares a public class with no members, so it adds no fields, methods or behavior beyond
''' Object.
''' </summary>
Public Class P_OF_L_H_P_CP_TD_80_MP_SEM_EXP

End Class
