''' <summary>
''' Provides a public class with an empty body, adding nothing beyond Object's members.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_60_MP_SUR_EXP

End Class
