Imports System.Windows.Forms
Imports Xunit

Public Class StartFormTests
    'Every case in the start form's tree opens its form, showing that case's problem and solution texts.
    <Fact>
    Public Sub OpensEachChosenCaseWithItsResourceTexts()
        Using start As New FoamDesignGuide.StartForm()
            start.Show()
            Dim tree = CType(start.Controls("CaseTree"), TreeView)
            Dim leaves = New List(Of TreeNode)
            ' The lambda is declared before it is assigned so that it can call itself for each
            ' child collection.
            Dim collect As Action(Of TreeNodeCollection) = Sub(nodes)
                                                              For Each n As TreeNode In nodes
                                                                  If n.Nodes.Count = 0 Then leaves.Add(n) Else collect(n.Nodes)
                                                              Next
                                                          End Sub
            collect(tree.Nodes)
            Assert.Equal(156, leaves.Count)
            For Each node In leaves
                tree.SelectedNode = node
                CType(start.Controls("OpenButton"), Button).PerformClick()
                ' Each PerformClick opens one more owned form, and the newest one is last.
                Dim shown = start.OwnedForms.Last()
                ' FullPath joins node texts with the default "\" separator, so P\OF\L_H maps back
                ' to P_OF_L_H_EXP, and spaces from non-P names return to underscores.
                Assert.Equal(node.FullPath.Replace("\", "_").Replace(" ", "_") & "_EXP", shown.GetType().Name)
                ' Both labels must show the texts stored in that form's own resources, and those
                ' texts must not be empty.
                Dim resources As New System.ComponentModel.ComponentResourceManager(shown.GetType())
                Assert.Equal(resources.GetString("Label4.Text"), shown.Controls("Label4").Text)
                Assert.Equal(resources.GetString("Label1.Text"), shown.Controls("Label1").Text)
                Assert.NotEmpty(shown.Controls("Label4").Text)
                Assert.NotEmpty(shown.Controls("Label1").Text)
                ' Closing each form keeps just one case open at a time.
                shown.Close()
            Next
        End Using
    End Sub
End Class
