''' <summary>
''' Declares a public class with no fields or methods; creating one needs no arguments, since only
''' the implicit constructor exists.
''' </summary>
Public Class P_OF_L_H_P_CP_TD_140_MP_SEM_EXP

End Class
