''' <summary>
''' Declares an empty public class with no fields, properties or methods, so it holds no state.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_U30_MP_SUR_EXP

End Class
