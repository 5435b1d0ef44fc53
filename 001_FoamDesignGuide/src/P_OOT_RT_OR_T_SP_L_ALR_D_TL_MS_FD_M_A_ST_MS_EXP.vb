''' <summary>
''' Declares a memberless public class, so its only behavior is the implicit parameterless
''' constructor and what it inherits from Object.
''' </summary>
Public Class P_OOT_RT_OR_T_SP_L_ALR_D_TL_MS_FD_M_A_ST_MS_EXP

End Class
