''' <summary>
''' Declares a public class whose declaration here defines no state or behavior.
''' </summary>
Public Class P_OF_L_H_P_FBET_TD_O200_MP_SUR_EXP

End Class
