''' <summary>
''' Modal choice between showing and hiding answer lines. Either button stores the choice in
''' _showAnswerLines and closes with OK, so ShowAnswerLines holds the choice after an OK result and
''' stays False otherwise.
''' </summary>
Public Class FormAnswerLines
    Private _showAnswerLines As Boolean

    Public ReadOnly Property ShowAnswerLines() As Boolean
        Get
            Return _showAnswerLines
        End Get

    End Property

    Private Sub btnShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShow.Click
        _showAnswerLines = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnHide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHide.Click
        _showAnswerLines = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
