''' <summary>
''' Declares a public class with no members of its own; instances carry only what Object provides.
''' </summary>
Public Class P_IH_C_IS_L_H_P_BET_TD_180_EXP

End Class
