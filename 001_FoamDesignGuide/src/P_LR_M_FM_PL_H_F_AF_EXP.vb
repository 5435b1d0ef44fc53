''' <summary>
''' Label4's click event is wired to a handler with an empty body, so clicking that label runs no
''' code.
''' </summary>
Public Class P_LR_M_FM_PL_H_F_AF_EXP

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub
End Class
