''' <summary>
''' Declares a memberless public class whose instances offer only what Object provides.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_60_MP_SUB_EXP

End Class
