''' <summary>
''' Defines an empty public class whose instances carry no fields, properties or methods beyond
''' those inherited from Object.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_30_MP_SEM_EXP

End Class
