''' <summary>
''' Declares a public class with no members, so its instances hold no state and have no behavior.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_120_MP_SEM_EXP

End Class
