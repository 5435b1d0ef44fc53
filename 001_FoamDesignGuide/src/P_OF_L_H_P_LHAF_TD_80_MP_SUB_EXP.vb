''' <summary>
''' Defines a public class with no fields or methods; instances hold no state and add nothing beyond
''' Object.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_80_MP_SUB_EXP

End Class
