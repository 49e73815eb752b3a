''' <summary>
''' Dialog that takes the amount for MoneyInWordsExercise.Edit. Keystrokes are filtered to digits,
''' control keys and the decimal separator. The full text is checked only when the form closes with
''' an OK result, and the close is cancelled while the text is invalid. This means Edit only
''' receives text with OK once it has passed these checks.
''' </summary>
Public Class MoneyInWordsEditor
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        ' Selecting the whole text lets typing replace the current amount.
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim valid As Boolean = True

        ' valid is always True, so each Case tests its condition against True. The first passing
        ' test lets the key through, and anything else is swallowed.
        Select Case valid
            Case Char.IsNumber(e.KeyChar) = True : e.Handled = False
            Case Char.IsControl(e.KeyChar) = True : e.Handled = False
            Case Math.Utilities.IsDecimalSeparator(e.KeyChar) = True : e.Handled = False
            Case Else : e.Handled = True
        End Select
    End Sub
    Private Function IsValidEdit() As Boolean

        'Parse the number
        Dim number As Decimal
        If Decimal.TryParse(TextBox1.Text.Trim, number) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If

        'Check for reasonable limits
        If number > 9999999999999D Then
            MsgBox("Value cannot be > 9,999,999,999,999.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If


        'Check for a negative
        If number < 0 OrElse TextBox1.Text.Substring(0, 1) = "-" Then
            MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If
        
        'Check for decimal places
        Dim whole, fraction As Decimal
        whole = Decimal.Truncate(number)
        fraction = number - whole
        If fraction > 0 Then
            ' The fraction's string holds "0" and a separator before its digits, so more than 4
            ' characters means more than two decimals. For example, 0.25 gives "0.25" and passes,
            ' while 0.125 gives "0.125" and is rejected.
            Dim frac As String = fraction
            If frac.Length > 4 Then
                MsgBox("Decimal places cannot be greater than two.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 0
                TextBox1.Focus()
                Return False
            End If
        End If


        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub
End Class
