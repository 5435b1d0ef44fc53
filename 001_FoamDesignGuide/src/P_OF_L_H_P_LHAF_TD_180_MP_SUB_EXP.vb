''' <summary>
''' Public class declaring no members, so creating one needs no arguments and stores no data.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_180_MP_SUB_EXP

End Class
