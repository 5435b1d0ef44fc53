''' <summary>
''' Defines an empty public class, so it has no fields, methods or state of its own.
''' </summary>
Public Class P_IH_C_IS_L_H_P_CP_TD_180_EXP

End Class
