''' <summary>
''' Dialog that shows measures categories as a two-level check tree and refuses to close with OK
''' unless something is selected. The constructor turns each category into a top-level node and each
''' of its units into a child node, copying names, checked flags and expansion; the closing handler
''' then scans those nodes.
''' </summary>
Public Class MeasuresSelector

    Public Sub New(ByVal measures As  _
       MyCollections.TCollection(Of MeasuresCategory))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.TreeView1.BackColor = Color.White
        ' Layout is suspended while all nodes are added and resumed once at the end, which avoids
        ' a relayout for every node.
        TreeView1.SuspendLayout()

        Dim treeNode As TreeNode

        For Each category As MeasuresCategory In measures
            treeNode = New TreeNode(category.Name)
            treeNode.Checked = category.Checked
            If category.IsExpanded Then
                treeNode.Expand()
            End If

            Me.TreeView1.Nodes.Add(treeNode)
            Dim childNode As TreeNode
            For Each unit As MeasuresUnit In category.Units
                childNode = New TreeNode(unit.Name)
                childNode.Checked = unit.Checked
                treeNode.Nodes.Add(childNode)
            Next
        Next
        TreeView1.ResumeLayout()
        TreeView1.Refresh()

    End Sub

    Private Sub MeasuresSelector_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then

            Dim hasSelection As Boolean = False

            For i As Integer = 0 To TreeView1.Nodes.Count - 1
                Dim node As TreeNode = Me.TreeView1.Nodes(i)
                ' A checked unit counts only under a checked category, so a checked child of an
                ' unchecked category still leaves hasSelection False and the close is cancelled
                ' with a warning.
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
