Option Explicit On
Option Strict On

''' <summary>
''' Dialog for the number of one exercise; the exercise derives its notation.
''' </summary>
Public Class ScientificNotationEditor

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Selects all the text so the first keystroke replaces the old value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' The exercise converts the text with CDec, so it must parse as a Decimal in the current
    ''' culture.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim value As Decimal
        If Not Decimal.TryParse(TextBox1.Text, value) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only OK is validated; cancelling the close keeps the dialog open for a correction.
        If DialogResult = DialogResult.OK AndAlso IsValidEdit() = False Then e.Cancel = True
    End Sub

End Class
