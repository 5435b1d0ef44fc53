''' <summary>
''' Defines an empty public class; instances carry no state and only Object's inherited members.
''' </summary>
Public Class P_OF_L_H_P_FB_TD_O200_MP_SUB_EXP

End Class
