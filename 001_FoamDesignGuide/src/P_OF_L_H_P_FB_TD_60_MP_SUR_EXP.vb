''' <summary>
''' An empty public class whose instances hold no data and expose only members inherited from
''' Object.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_60_MP_SUR_EXP
End Class
