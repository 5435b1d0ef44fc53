''' <summary>
''' Declares an empty public class that holds no state and defines no members.
''' </summary>
Public Class P_OF_L_H_P_FBET_TD_140_MP_SUR_EXP

End Class
