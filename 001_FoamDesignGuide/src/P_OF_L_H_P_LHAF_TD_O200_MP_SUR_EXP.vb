''' <summary>
''' Declares a public class; this declaration adds no members, fields or behavior.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_O200_MP_SUR_EXP

End Class
