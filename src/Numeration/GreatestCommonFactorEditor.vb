Namespace Numeration
Public Class GreatestCommonFactorEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on every activation, selecting the whole text so typing replaces the current value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles Me.Activated

        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub

    ''' <summary>
    ''' Lets digits and control keys such as Backspace through. Char.IsNumber also passes non-ASCII
    ''' numerals, which IsValidEdit's parse still has to reject.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.KeyPressEventArgs)

        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Empty text in TextBox1, or a value beyond Int32 range in either box, fails the parse.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        'Check that value 1 is a valid number
        Dim _value1 As Integer

        If Int32.TryParse(TextBox1.Text, _value1) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        ' An empty second box keeps the previous value, so only text is checked.
        If TextBox2.Text <> String.Empty AndAlso Int32.TryParse(TextBox2.Text, _value1) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If

        Return True

    End Function


    Private Sub MyEditor_FormClosing(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                     Handles Me.FormClosing

        ' Cancel closes without checks. OK with an invalid value keeps the dialog open.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
End Namespace
