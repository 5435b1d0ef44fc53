''' <summary>
''' Public class with no members, so instances hold no state and offer only the default
''' parameterless constructor.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_160_MP_SUB_EXP

End Class
