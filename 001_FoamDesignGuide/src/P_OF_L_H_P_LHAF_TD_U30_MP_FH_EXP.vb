''' <summary>
''' Declares a public class whose body here contains no members or logic.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_U30_MP_FH_EXP

End Class
