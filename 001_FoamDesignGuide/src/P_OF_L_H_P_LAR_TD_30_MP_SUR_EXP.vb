''' <summary>
''' Declares a memberless public class that can be created only through its implicit parameterless
''' constructor and holds no data.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_30_MP_SUR_EXP

End Class
