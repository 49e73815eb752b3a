Option Explicit On
Option Strict On
Option Infer Off

Public Class ExpandedNotationEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    'Form Events
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated fires each time the dialog regains focus, so the whole number is reselected
        ' and typing replaces it.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        'digits, control keys and the decimal separator only
        Dim ok As Boolean = True
        ' ok is always True, so each branch is taken only when its test holds; any other key is
        ' swallowed. The minus key never gets through here.
        If ok = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf ok = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf ok = Math.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        'check whether number is valid
        Dim n As Decimal
        If Not Decimal.TryParse(Me.TextBox1.Text.Trim(), n) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If
        'is the number negative?
        If n < 0 Then
            MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If
        'does the maximum decimal places apply?
        If n <> 0 Then 'no need to check if number is zero
            'get the decimal portion of the parsed number
            Dim decimalValue As Decimal = n - Decimal.Truncate(n)
            If decimalValue > 0 Then
                'assign decimal portion to string
                Dim s As String = CType(decimalValue, String)
                ' With a one-character separator the fraction prints as "0." plus its digits, so
                ' more than five characters means over three places. For example, 3.1254 leaves
                ' 0.1254, which is six characters and is rejected.
                If s.Length > 5 Then
                    MsgBox("Decimal places cannot be greater than three.", _
                           MsgBoxStyle.Exclamation, _
                           Application.ProductName)
                    TextBox1.SelectionStart = 0
                    TextBox1.SelectionLength = 0
                    TextBox1.Focus()
                    Return False
                End If
            End If
        End If
        'the number is valid
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated, so Cancel or Esc always closes. Cancelling the close
        ' keeps the dialog open until the text passes.
        If Me.DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub

End Class
