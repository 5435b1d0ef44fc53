''' <summary>
''' Declares a public class with no members of its own, so instances hold no state and only have
''' what Object provides.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_30_MP_FM_EXP

End Class
