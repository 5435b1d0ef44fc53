''' <summary>
''' Declares a public class with no members, so instances carry only Object's behavior.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_30_MP_SUR_EXP

End Class
