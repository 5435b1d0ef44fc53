''' <summary>
''' Declares a public class with no members, so instances hold no state and expose only the implicit
''' parameterless constructor.
''' </summary>
Public Class P_OF_L_H_P_FBET_TD_160_MP_SEM_EXP

End Class
