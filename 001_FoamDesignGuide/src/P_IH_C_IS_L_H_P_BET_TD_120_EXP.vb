''' <summary>
''' An empty public class with no members, offering only the implicit parameterless constructor.
''' </summary>
Public Class P_IH_C_IS_L_H_P_BET_TD_120_EXP


End Class
