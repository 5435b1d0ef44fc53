''' <summary>
''' Declares a public class; its body defines no fields, methods or state.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_140_MP_SUB_EXP

End Class
