''' <summary>
''' Declares a memberless public class whose instances carry no data of their own.
''' </summary>
Public Class P_OF_L_H_P_CP_TD_120_MP_SEM_EXP

End Class
