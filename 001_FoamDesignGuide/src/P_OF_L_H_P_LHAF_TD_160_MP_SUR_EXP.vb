''' <summary>
''' Public class with no declared members; it carries no state and exposes only the implicit
''' parameterless constructor.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_160_MP_SUR_EXP

End Class
