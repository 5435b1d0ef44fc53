''' <summary>
''' Declares an empty public class; only the default parameterless constructor exists.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_80_MP_SUR_EXP

End Class
