Namespace Algebra
Public Class ProblemSelector

#Region "Class Properties"
    Private _problems As MyCollections.TCollection(Of NumberProblem)
    Public ReadOnly Property Problems() As MyCollections.TCollection(Of NumberProblem)
        Get
            Return _problems
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Row i shows problems(i). The OK handler relies on this order to write ticks back by index.
    ''' </summary>
    Sub New(ByVal problems As MyCollections.TCollection(Of NumberProblem))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        _problems = problems

        For i As Integer = 0 To problems.Count - 1
            DataGridView.Rows.Add()
            DataGridView.Rows(i).Cells(0).Value = problems(i).Active
            DataGridView.Rows(i).Cells(1).Value = problems(i).Value
        Next

        DataGridView.Columns(1).ReadOnly = True
        DataGridView.Columns(0).ReadOnly = False

    End Sub

    ''' <summary>
    ''' Writes into the caller's collection, because Problems is that same object. Cancel skips this
    ''' and leaves the collection untouched.
    ''' </summary>
    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Dim counter As Integer
        For Each row As DataGridViewRow In DataGridView.Rows
            Try
                If row.IsNewRow Then Continue For

                If row.Cells(0).Value IsNot Nothing Then
                    Problems(counter).Active = CBool(row.Cells(0).Value)
                End If

            Catch nex As NullReferenceException
                'You'll get these if you haven't saved the file yet.  If you have shreved the file, then you'll have to
                'reselect your problems.
            End Try

            ' This runs even when a row fails, so counter stays equal to the row index.
            counter += 1
        Next
    End Sub

    ''' <summary>
    ''' Overwrites every row's tick, including ones set by hand.
    ''' </summary>
    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged
        Dim setting As Boolean = CheckBoxSelect.Checked
        For Each row As DataGridViewRow In DataGridView.Rows
            row.Cells(0).Value = setting
        Next
    End Sub
End Class
End Namespace
