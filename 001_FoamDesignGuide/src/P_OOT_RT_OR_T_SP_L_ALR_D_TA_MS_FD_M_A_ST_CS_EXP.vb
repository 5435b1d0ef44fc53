''' <summary>
''' Declares a memberless public class whose only constructor is the implicit parameterless one.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TA_MS_FD_M_A_ST_CS_EXP
End Class
