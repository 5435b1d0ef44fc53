''' <summary>
''' Provides an empty public type whose only constructor is the implicit parameterless one, so it
''' carries no data or logic.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_80_MP_SUR_EXP

End Class
