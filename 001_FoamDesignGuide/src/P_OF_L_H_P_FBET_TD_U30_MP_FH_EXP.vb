''' <summary>
''' Declares a public class with an empty body, so this declaration adds no members.
''' </summary>
Public Class P_OF_L_H_P_FBET_TD_U30_MP_FH_EXP

End Class
