''' <summary>
''' Defines an empty public class, constructible only through the implicit parameterless
''' constructor.
''' </summary>
Public Class P_OF_L_H_P_CP_TD_120_MP_SUB_EXP

End Class
