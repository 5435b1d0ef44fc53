''' <summary>
''' Provides a public class with an empty body, so it adds no behaviour or stored values to what
''' Object already supplies.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_60_MP_SEM_EXP

End Class
