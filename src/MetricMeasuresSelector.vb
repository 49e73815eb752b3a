''' <summary>
''' Dialog that shows metric measures categories as a two-level check tree and only lets the user
''' close it with OK once a unit is selected. The constructor creates a top-level node per category
''' and a child node per unit, copying names, checked flags and expansion. The closing handler then
''' checks those nodes.
''' </summary>
Public Class MetricMeasuresSelector

    Public Sub New(ByVal measures As  _
       MyCollections.TCollection(Of MetricMeasuresCategory))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.TreeView1.BackColor = Color.White
        ' Layout is suspended while the nodes are added and resumed once afterwards, so the tree
        ' is laid out once rather than after every node.
        TreeView1.SuspendLayout()

        Dim treeNode As TreeNode

        For Each category As MetricMeasuresCategory In measures
            treeNode = New TreeNode(category.Name)
            treeNode.Checked = category.Checked
            If category.IsExpanded Then
                treeNode.Expand()
            End If

            Me.TreeView1.Nodes.Add(treeNode)
            Dim childNode As TreeNode
            For Each unit As MetricMeasuresUnit In category.Units
                childNode = New TreeNode(unit.Name)
                childNode.Checked = unit.Checked
                treeNode.Nodes.Add(childNode)
            Next
        Next
        TreeView1.ResumeLayout()
        TreeView1.Refresh()

    End Sub

    ''' <summary>
    ''' Despite its name this handler serves this form's FormClosing; it cancels an OK close with a
    ''' warning unless some checked category has at least one checked unit, while other dialog
    ''' results close without the check.
    ''' </summary>
    Private Sub MeasuresSelector_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then

            Dim hasSelection As Boolean = False

            For i As Integer = 0 To TreeView1.Nodes.Count - 1
                Dim node As TreeNode = Me.TreeView1.Nodes(i)
                If node.Checked Then
                    For j As Integer = 0 To node.Nodes.Count - 1
                        Dim secondNode As TreeNode = node.Nodes(j)
                        If secondNode.Checked Then
                            hasSelection = True
                            Exit For
                        End If
                    Next
                End If
                If hasSelection Then
                    Exit For
                End If
            Next
            If hasSelection = False Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                e.Cancel = True
            End If
        End If
    End Sub
End Class
