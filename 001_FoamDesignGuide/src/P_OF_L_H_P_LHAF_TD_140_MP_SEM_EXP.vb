''' <summary>
''' Declares a public class whose body holds no fields, methods or state.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_140_MP_SEM_EXP

End Class
