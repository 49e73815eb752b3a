''' <summary>
''' Modal dialog for entering a non-negative decimal. It selects all text when activated and filters
''' key presses to digits, control keys and decimal separators. When it closes with OK, it reparses
''' the text and cancels the close if the text is not a number or is negative.
''' </summary>
Public Class USMeasureEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Selecting the whole preloaded value lets the first keystroke replace it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim allow As Boolean = True
        ' Digits, control keys such as Backspace, and anything Math.Utilities.IsDecimalSeparator
        ' accepts pass through; every other key is swallowed. Filtering single keys still lets
        ' text like "1.2.3" through, and IsValidEdit rejects that on close.
        If allow = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allow = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf allow = Math.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean

        Dim newValue As Decimal
        ' This check must come first: it rejects empty or blank text and sets newValue, which
        ' the sign check below reads.
        If Decimal.TryParse(TextBox1.Text.Trim, newValue) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
            ' Clearing the selection and refocusing leaves the user in the box to correct the
            ' entry after dismissing the message.
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If

        If newValue < 0 Then
            MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If

        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Validation runs only for an OK close; any other close skips it. Setting e.Cancel keeps
        ' the dialog open, so the caller's ShowDialog returns OK only with a valid entry.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
