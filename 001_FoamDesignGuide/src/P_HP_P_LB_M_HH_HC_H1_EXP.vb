''' <summary>
''' Declares an empty public class with no members, state or behaviour beyond the default
''' constructor.
''' </summary>
Public Class P_HP_P_LB_M_HH_HC_H1_EXP


End Class
