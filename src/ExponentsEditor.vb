''' <summary>
''' Modal dialog for editing one exercise's base in TextBox1 and its exponent in TextBox2.
''' Keystrokes are limited to numeric characters, control keys such as backspace, and the minus
''' sign, though pasted text can still be invalid. When the dialog closes with OK, both boxes must
''' parse as integers, and the base must lie from -999 to 999 and the exponent from -9 to 9.
''' Otherwise a message is shown, the offending box is selected and focused, and closing is
''' cancelled. Failures return Nothing, which Visual Basic converts to False in this Boolean
''' function.
''' </summary>
Public Class ExponentsEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim Ok As Boolean = True
        If char.IsNumber(e.KeyChar) = Ok Then
            e.Handled = False
        ElseIf char.IsControl(e.KeyChar) = Ok Then
            e.Handled = False
        ElseIf (e.KeyChar = "-"c) = Ok Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim Num As Integer
        If Not Integer.TryParse(TextBox1.Text, Num) Or _
            Not Integer.TryParse(TextBox2.Text, Num) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Dim BadBox As TextBox = If(Integer.TryParse(TextBox1.Text, Num), TextBox2, TextBox1)
            BadBox.SelectionStart = 0
            BadBox.SelectionLength = 20
            BadBox.Focus()
            Return False
        End If
        If CInt(TextBox1.Text.Trim) > 999 Or CInt(TextBox1.Text.Trim) < -999 Then
            ShowInfoMessage(My.Resources.MessageBaseMustBeBetween)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return Nothing
        End If
        If CInt(TextBox2.Text.Trim) > 9 Or CInt(TextBox2.Text.Trim) < -9 Then
            ShowInfoMessage(My.Resources.MessageExponentMustBeBetween)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return Nothing
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
