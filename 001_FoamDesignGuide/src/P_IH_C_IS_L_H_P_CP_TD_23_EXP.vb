''' <summary>
''' Defines a public class with an empty body, so it has no members or state.
''' </summary>
Public Class P_IH_C_IS_L_H_P_CP_TD_23_EXP

End Class
