''' <summary>
''' Defines a public class with no members of its own beyond those inherited from Object.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_80_MP_SUB_EXP

End Class
