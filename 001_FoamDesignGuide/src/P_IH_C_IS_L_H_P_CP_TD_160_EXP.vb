''' <summary>
''' Declares a public class with no members, so instances hold no state or behavior.
''' </summary>
Public Class P_IH_C_IS_L_H_P_CP_TD_160_EXP

End Class
