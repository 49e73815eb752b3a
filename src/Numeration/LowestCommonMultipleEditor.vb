' Dialog for editing the two numbers of an exercise: typing is limited to digits and control keys,
' and closing with OK is refused until both boxes parse as integers.
Namespace Numeration
Public Class LowestCommonMultipleEditor

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Selects all of the first box on activation so typing replaces the current number.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub


    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' With the constant True, digits and control keys such as Backspace pass, and everything
        ' else, including a minus sign, is blocked.
        Const numeric As Boolean = True

        If numeric = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf numeric = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean

        Dim value As Int32

        ' TryParse still catches empty text, pasted text and numbers too large for Int32.
        If Not Int32.TryParse(TextBox1.Text, value) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        If Not Int32.TryParse(TextBox2.Text, value) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If

        Return True

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; a failed check cancels the close and leaves focus on the
        ' bad box.
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
End Namespace
