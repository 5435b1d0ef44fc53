''' <summary>
''' An empty public class whose instances hold no data and perform no work.
''' </summary>
Public Class P_HP_P_LB_M_HH_HC_H2_EXP


End Class
