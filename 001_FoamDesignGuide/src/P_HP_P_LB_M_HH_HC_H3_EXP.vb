''' <summary>
''' Declares a public class with no fields or methods, so only the default constructor exists.
''' </summary>
Public Class P_HP_P_LB_M_HH_HC_H3_EXP


End Class
