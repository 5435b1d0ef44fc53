''' <summary>
''' Defines a public class with no members, giving a distinct type whose instances carry no data or
''' behavior.
''' </summary>
Public Class P_OF_L_H_P_CP_TD_140_MP_SUB_EXP

End Class
