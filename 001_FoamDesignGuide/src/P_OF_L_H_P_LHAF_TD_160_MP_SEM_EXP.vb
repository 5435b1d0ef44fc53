''' <summary>
''' Declares a public class whose body has no fields, methods or state.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_160_MP_SEM_EXP

End Class
