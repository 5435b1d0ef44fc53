''' <summary>
''' Declares an empty public class whose instances carry no data and expose no behavior.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_120_MP_SEM_EXP

End Class
