''' <summary>
''' Declares a public class whose body here defines no fields or methods.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_30_MP_SEM_EXP

End Class
