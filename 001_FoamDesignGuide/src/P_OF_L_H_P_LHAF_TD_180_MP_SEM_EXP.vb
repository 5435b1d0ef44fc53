''' <summary>
''' Public class with an empty body, giving instances no fields or methods beyond those inherited
''' from Object.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_180_MP_SEM_EXP

End Class
