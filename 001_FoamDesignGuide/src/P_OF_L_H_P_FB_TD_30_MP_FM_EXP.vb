''' <summary>
''' Declares a public class; this declaration adds no members or base type.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_30_MP_FM_EXP

End Class
