' Holds a modal dialog for editing one non-negative decimal. Key presses are filtered, and the
' text is selected when the form activates so that typing replaces it. Closing with OK is refused
' until the trimmed text parses as a Decimal that is not below zero. The caller reads TextBox1
' after ShowDialog returns.
Imports System.Windows.Forms
Public Class MetricMeasureEditor
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' Selecting the whole text on each activation lets the first keystroke overwrite the shown
    ''' value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Const allow As Boolean = True
        Const disallow As Boolean = False
        ' Setting Handled to True discards the character. Digits, control characters such as
        ' Backspace and whatever IsDecimalSeparator accepts get through, and everything else is
        ' dropped.
        If Char.IsNumber(e.KeyChar) = allow Then
            e.Handled = disallow
        ElseIf Char.IsControl(e.KeyChar) = allow Then
            e.Handled = disallow
        ElseIf Math.Utilities.IsDecimalSeparator(e.KeyChar) = allow Then
            e.Handled = disallow
        Else 'Halt the character entry
            e.Handled = allow
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim testAmount As Decimal
        If Decimal.TryParse(TextBox1.Text.Trim, testAmount) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If
        If testAmount < 0 Then
            MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only an OK result is checked. Setting Cancel keeps the dialog open with the rejected text
    ''' still in place, and any other result closes without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
