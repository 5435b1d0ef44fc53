''' <summary>
''' Declares an empty public class, usable only as a type or through its default constructor.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_120_MP_SUR_EXP

End Class
