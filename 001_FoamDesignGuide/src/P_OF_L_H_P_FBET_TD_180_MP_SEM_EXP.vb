''' <summary>
''' Defines a memberless public class whose only constructor is the parameterless one Visual Basic
''' supplies.
''' </summary>
Public Class P_OF_L_H_P_FBET_TD_180_MP_SEM_EXP

End Class
