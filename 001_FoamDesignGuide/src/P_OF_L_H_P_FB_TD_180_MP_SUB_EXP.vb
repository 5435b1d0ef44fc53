''' <summary>
''' Public class with no declared members, so construction uses the implicit parameterless
''' constructor and stores no data.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_180_MP_SUB_EXP

End Class
