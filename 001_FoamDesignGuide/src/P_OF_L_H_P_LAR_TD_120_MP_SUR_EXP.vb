''' <summary>
''' Declares a public class with no fields or methods; its instances carry no data and do nothing.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_120_MP_SUR_EXP

End Class
