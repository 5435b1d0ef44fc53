''' <summary>
''' Declares a public class whose body defines no fields, methods or event handlers.
''' </summary>
Public Class P_LR_M_FW_ST_DEL_EXP

End Class
