''' <summary>
''' Defines a public, memberless class that holds no data and performs no work.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_120_MP_SUB_EXP

End Class
