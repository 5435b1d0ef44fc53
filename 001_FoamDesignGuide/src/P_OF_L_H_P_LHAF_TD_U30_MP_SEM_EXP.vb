''' <summary>
''' Defines an empty public class whose instances carry only what every Object provides.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_U30_MP_SEM_EXP

End Class
