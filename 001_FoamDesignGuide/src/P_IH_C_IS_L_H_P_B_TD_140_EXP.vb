''' <summary>
''' Declares an empty public class; instances carry no data or behavior.
''' </summary>
Public Class P_IH_C_IS_L_H_P_B_TD_140_EXP
End Class
