''' <summary>
''' Declares a public class without members, exposing only what System.Object supplies.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_30_MP_SEM_EXP

End Class
