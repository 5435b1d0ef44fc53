Imports System.Windows.Forms
Imports Xunit

Public Class StartFormTests
    <Fact>
    Public Sub OpensTheChosenCaseWithItsResourceTexts()
        Using start As New FoamDesignGuide.StartForm()
            start.Show()
            Dim tree = CType(start.Controls("CaseTree"), TreeView)
            For Each path In {"P/OF/L_H/P_FB/TD_120/MP_SUR", "P/HP/P_LB/M_HH/HC_H2"}
                Dim node As TreeNode = Nothing
                For Each token In path.Split("/"c)
                    node = If(node Is Nothing, tree.Nodes, node.Nodes)(token)
                Next
                tree.SelectedNode = node
                CType(start.Controls("OpenButton"), Button).PerformClick()
                Dim shown = start.OwnedForms.Last()
                Dim caseName = "P_" & path.Substring(2).Replace("/", "_") & "_EXP"
                Assert.Equal(caseName, shown.GetType().Name)
                Dim resources As New System.ComponentModel.ComponentResourceManager(shown.GetType())
                Assert.Equal(resources.GetString("Label4.Text"), shown.Controls("Label4").Text)
                Assert.Equal(resources.GetString("Label1.Text"), shown.Controls("Label1").Text)
                Assert.NotEmpty(shown.Controls("Label1").Text)
                shown.Close()
            Next
        End Using
    End Sub
End Class
