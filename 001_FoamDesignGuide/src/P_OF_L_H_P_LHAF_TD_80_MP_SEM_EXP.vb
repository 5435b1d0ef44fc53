''' <summary>
''' Declares an empty public class with no members, so only the implicit parameterless constructor
''' and inherited Object behaviour exist.
''' </summary>
Public Class P_OF_L_H_P_LHAF_TD_80_MP_SEM_EXP

End Class
