''' <summary>
''' Declares a public class whose declaration here adds no members or base type.
''' </summary>
Public Class P_OF_L_H_P_FBET_TD_O200_MP_SEM_EXP

End Class
