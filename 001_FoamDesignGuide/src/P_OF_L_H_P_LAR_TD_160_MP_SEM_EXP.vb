''' <summary>
''' Declares an empty public class with no fields or methods; instances hold no state and use only
''' the implicit parameterless constructor.
''' </summary>
Public Class P_OF_L_H_P_LAR_TD_160_MP_SEM_EXP

End Class
