''' <summary>
''' Declares a public class without members, so any instance behaves exactly as a plain Object with
''' no state.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_O200_MP_SEM_EXP

End Class
