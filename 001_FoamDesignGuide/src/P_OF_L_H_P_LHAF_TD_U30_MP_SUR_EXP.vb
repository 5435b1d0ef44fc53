''' <summary>
''' Defines an empty public class, so its instances have no state or behavior of their own.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_U30_MP_SUR_EXP

End Class
