''' <summary>
''' Declares an empty public class with no fields, methods or state.
''' </summary>
Public Class P_IH_C_IS_L_H_P_B_TD_120_EXP
End Class
