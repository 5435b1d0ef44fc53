''' <summary>
''' Declares a public class with no members, holding no state or behavior.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_O200_MP_SEM_EXP

End Class
