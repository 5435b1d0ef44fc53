''' <summary>
''' Declares an empty public class; it holds no fields, methods or state.
''' </summary>
Public Class P_LR_M_FW_ST_PR_EXP

End Class
