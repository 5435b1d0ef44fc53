''' <summary>
''' Declares a public class with no members, so it carries no state or behavior beyond what Object
''' gives it.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TA_MS_FD_M_A_ST_TS_EXP
End Class
