''' <summary>
''' Declares a public class whose body here holds no fields, properties or methods.
''' </summary>
Public Class P_IH_C_IS_L_H_P_B_TD_80_EXP

End Class
