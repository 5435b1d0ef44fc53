''' <summary>
''' Declares a public class without members, so creating an instance sets no state and runs no code.
''' </summary>
Public Class P_OF_L_H_P_FBET_TD_160_MP_SUR_EXP

End Class
