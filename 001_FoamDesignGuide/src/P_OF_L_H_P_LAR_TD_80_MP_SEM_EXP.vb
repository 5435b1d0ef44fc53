''' <summary>
''' Declares a public class with no fields, properties or methods; instances carry no state.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_80_MP_SEM_EXP

End Class
