''' <summary>
''' Declares a public class with no members, so instances hold no state and offer only what Object
''' provides.
''' </summary>
Public Class P_IH_C_IS_L_H_P_BET_TD_23_EXP

End Class
