''' <summary>
''' Defines a public class with an empty body, so instances hold no state and expose only the
''' members inherited from Object.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_180_MP_SUR_EXP

End Class
