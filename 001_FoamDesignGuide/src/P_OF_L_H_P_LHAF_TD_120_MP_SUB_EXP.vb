''' <summary>
''' Declares a public class with an empty body, adding nothing beyond default construction.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_120_MP_SUB_EXP

End Class
