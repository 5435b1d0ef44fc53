''' <summary>
''' Declares a public class; its body here defines no fields or methods.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_U30_MP_FM_EXP

End Class
