''' <summary>
''' Declares a public, memberless class whose instances carry only inherited Object behavior.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_180_MP_SUR_EXP

End Class
