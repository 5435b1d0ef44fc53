''' <summary>
''' Declares a memberless public class, so its instances carry no data or logic.
''' </summary>
Public Class P_IH_C_IS_L_H_P_CP_TD_200_EXP

End Class
