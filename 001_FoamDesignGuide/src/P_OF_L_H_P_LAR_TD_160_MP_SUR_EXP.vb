''' <summary>
''' Defines a public class with no members, so creating it yields an object without data, and
''' behavior comes only from Object.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_160_MP_SUR_EXP

End Class
