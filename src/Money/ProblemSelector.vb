' Dialog form that shows a collection of shopping problems in a grid, one row per problem, with an
' editable check column and a read-only value column. The collection passed in is kept by
' reference, so the OK button writes each row's check state straight back onto the matching
' problem by row order. The select checkbox sets every row to its own state. Closing with an OK
' result is cancelled with a warning while no row is checked.
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Money
    Public Class ProblemSelector
        Private _problems As TCollection(Of ShoppingProblem)

        Public ReadOnly Property Problems() As TCollection(Of ShoppingProblem)
            Get
                Return Me._problems
            End Get
        End Property

        Public Sub New(ByVal problems As TCollection(Of ShoppingProblem))
            Me.InitializeComponent()

            Me._problems = problems

            For i As Integer = 0 To problems.Count - 1
                Me.DataGridView.Rows.Add()
                Me.DataGridView.Rows(i).Cells(0).Value = problems.Item(i).Active
                Me.DataGridView.Rows(i).Cells(1).Value = problems.Item(i).Value
            Next
            Me.DataGridView.Columns(1).ReadOnly = True
            Me.DataGridView.Columns(0).ReadOnly = False
        End Sub

        Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
            If Not Me.IsAtLeastOneActive() Then
                Exit Sub
            End If

            ' Row position and collection index must stay aligned, so index advances for every row
            ' except the grid's new-entry row, even when reading the cell fails.
            Dim index As Int32
            For Each row As DataGridViewRow In Me.DataGridView.Rows
                Try
                    If row.IsNewRow Then
                        Continue For
                    End If
                    If row.Cells(0).Value IsNot Nothing Then
                        Me.Problems.Item(index).Active = CBool(row.Cells(0).Value)
                    End If
                Catch exc As NullReferenceException

                End Try
                'increment index
                index += 1
            Next
        End Sub

        Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged
            Dim isActive As Boolean = Me.CheckBoxSelect.Checked

            For Each row As DataGridViewRow In Me.DataGridView.Rows
                row.Cells(0).Value = isActive
            Next
        End Sub

        Private Sub ProblemSelector_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            If Me.DialogResult = Windows.Forms.DialogResult.OK Then
                'make sure at least one active
                If Me.IsAtLeastOneActive() = False Then
                    Utilities.ShowWarningMessage("At least one problem must be active.")
                    e.Cancel = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' CBool of an empty cell gives False. The loop stops at the first checked row, so isActive
        ''' ends True only if some row is checked.
        ''' </summary>
        Private Function IsAtLeastOneActive() As Boolean
            Dim isActive As Boolean
            For Each row As DataGridViewRow In Me.DataGridView.Rows
                Try
                    isActive = CBool(row.Cells(0).Value)
                    If isActive = True Then
                        Exit For
                    End If
                Catch exc As NullReferenceException

                End Try
            Next

            Return isActive
        End Function
    End Class
End Namespace
