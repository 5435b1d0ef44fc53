''' <summary>
''' Declares a memberless public class; its only constructor is the implicit parameterless one, and
''' instances carry no fields to initialize.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_180_MP_SEM_EXP

End Class
