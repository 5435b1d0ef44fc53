''' <summary>
''' Defines an empty public class whose instances offer just Object's inherited methods.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_30_MP_SUB_EXP

End Class
