''' <summary>
''' Declares a public class with a body that holds no fields or methods.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_140_MP_SUR_EXP

End Class
