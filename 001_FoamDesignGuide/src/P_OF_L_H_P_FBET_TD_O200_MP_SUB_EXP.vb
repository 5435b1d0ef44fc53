''' <summary>
''' Declares a public class, contributing no fields, methods or inheritance in this declaration.
''' </summary>
Public Class P_OF_L_H_P_FBET_TD_O200_MP_SUB_EXP

End Class
