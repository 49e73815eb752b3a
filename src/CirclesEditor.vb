' Dialog for entering one number. Keystrokes are limited to digits, control keys and the decimal
' separator, the text is fully selected when the form activates, and closing with OK is refused
' until the text parses as a Decimal.
Imports ZallaLor.MathResourceStudio.Math

Public Class CirclesEditor


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Selecting all the text lets the first keystroke replace the old value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Select Case True runs the first Case whose test is True, so a key is accepted if it is a
    ''' digit, a control key such as backspace, or the decimal separator; any other key is
    ''' suppressed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim goodentry As Boolean = True 'helps the code read more clearly

        Select Case goodentry
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select

    End Sub

    Private Function IsValidEdit() As Boolean
        Dim n As Decimal
        ' The filter alone does not guarantee a number (for example, two separators), so the text
        ' is parsed again here.
        If Not Decimal.TryParse(TextBox1.Text, n) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Only OK is validated. Setting Cancel keeps the dialog open so the entry can be corrected.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub

End Class
