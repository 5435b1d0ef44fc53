Imports System.Reflection

'The guide's start: lists every case form (*_EXP) as a tree by the tokens of its name and opens the chosen one.
Public Class StartForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents CaseTree As TreeView
    Friend WithEvents OpenButton As Button

    Public Sub New()
        CaseTree = New TreeView() With {.Name = "CaseTree", .Dock = DockStyle.Fill, .HideSelection = False}
        OpenButton = New Button() With {.Name = "OpenButton", .Text = "Open", .Dock = DockStyle.Bottom}
        Controls.Add(CaseTree)
        Controls.Add(OpenButton)
        Text = "Foam Systems Design Guide"
        ClientSize = New Size(480, 640)
        StartPosition = FormStartPosition.CenterScreen
        ' Only Form subclasses whose names end in "_EXP" become cases, and sorting by name gives
        ' sibling nodes a fixed alphabetical order.
        For Each caseType In Assembly.GetExecutingAssembly().GetTypes().Where(Function(t) t.Name.EndsWith("_EXP") AndAlso GetType(Form).IsAssignableFrom(t)).OrderBy(Function(t) t.Name)
            Dim node As TreeNode = Nothing
            For Each token In PathOf(caseType.Name)
                Dim nodes = If(node Is Nothing, CaseTree.Nodes, node.Nodes)
                ' Find with False searches only the current level by key, and Add(token, token)
                ' sets both key and text, so cases sharing leading tokens merge into one branch.
                node = If(nodes.Find(token, False).FirstOrDefault(), nodes.Add(token, token))
            Next
            ' Only the last node of each path gets the Type, so branch nodes carry no Tag and open
            ' nothing.
            node.Tag = caseType
        Next
    End Sub

    'P_OF_L_H_P_FB_TD_120_MP_SUR -> P / OF / L_H / P_FB / TD_120 / MP_SUR: the root, the branch, then question-answer pairs.
    Public Shared Function PathOf(caseName As String) As List(Of String)
        ' Callers pass only names ending in "_EXP", so the suffix is cut off blindly; for example,
        ' A_B_EXP becomes the single node "A B".
        Dim tokens = caseName.Substring(0, caseName.Length - "_EXP".Length).Split("_"c)
        If tokens(0) <> "P" Then Return New List(Of String) From {String.Join(" ", tokens)}
        Dim path As New List(Of String) From {tokens(0), tokens(1)}
        ' From index 2 tokens are paired, so P_OF_L_H_P_EXP gives P / OF / L_H / P, with an odd
        ' leftover kept alone.
        For i = 2 To tokens.Length - 1 Step 2
            path.Add(String.Join("_", tokens.Skip(i).Take(2)))
        Next
        Return path
    End Function

    Private Sub OpenButton_Click(sender As Object, e As EventArgs) Handles OpenButton.Click, CaseTree.NodeMouseDoubleClick
        ' Both the button and a double click arrive here; no selection or a branch node makes
        ' caseType Nothing.
        Dim caseType = TryCast(CaseTree.SelectedNode?.Tag, Type)
        ' Show(Me) makes the case an owned form, which the tests read back through OwnedForms.
        If caseType IsNot Nothing Then CType(Activator.CreateInstance(caseType), Form).Show(Me)
    End Sub
End Class

Module Program
    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New StartForm())
    End Sub
End Module
