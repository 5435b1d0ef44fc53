''' <summary>
''' Defines an empty public class; instances hold no state and add no members.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_30_MP_FM_EXP

End Class
