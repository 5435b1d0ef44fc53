''' <summary>
''' Declares a public class without fields, properties or methods, so it adds nothing to Object.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_U30_MP_SUB_EXP

End Class
