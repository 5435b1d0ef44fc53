''' <summary>
''' Declares a public class whose body here holds no fields, methods or state.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_O200_MP_SUB_EXP

End Class
