''' <summary>
''' Defines an empty public class: it holds no fields or methods and uses the default constructor.
''' </summary>
Public Class P_OF_L_H_P_FBET_TD_160_MP_SUB_EXP

End Class
