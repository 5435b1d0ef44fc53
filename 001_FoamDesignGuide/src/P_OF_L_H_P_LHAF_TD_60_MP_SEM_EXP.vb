''' <summary>
''' Defines a public type with no fields or methods; it inherits everything from Object.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_60_MP_SEM_EXP

End Class
