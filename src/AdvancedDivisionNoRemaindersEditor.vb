' Dialog for editing the two numbers of a division exercise. Keystrokes are filtered to digits,
' control keys and minus. When the dialog closes with OK, each box must parse as a decimal and the
' divisor must not be zero. An invalid entry cancels the close, shows a message and selects the
' offending text.
Option Strict Off
Option Explicit On

Public Class AdvancedDivisionNoRemaindersEditor
    Friend TextBoxArray() As TextBox

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The array order sets the order in which IsValidEdit checks the boxes; TextBox2 holds the
        ' divisor.
        TextBoxArray = New TextBox() {TextBox1, TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim BlnValidKey As Boolean = True

        ' Each branch compares True with a test, so a key passes if it is a digit, a control key
        ' or a minus sign. A decimal point is rejected.
        If BlnValidKey = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf BlnValidKey = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf BlnValidKey = (e.KeyChar = "-") Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim d As Decimal
        For i As Integer = 0 To TextBoxArray.Length - 1
            If Not Decimal.TryParse(TextBoxArray(i).Text, d) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, _
                       Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next

        ' Parse cannot fail at this point because TryParse already accepted the same text under
        ' the same culture.
        If Decimal.Parse(TextBox2.Text) = 0D Then
            MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, _
                   Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If

        Return True
    End Function

    Private Sub AdvancedAdditionEditor_FormClosing(ByVal sender As Object, _
                                                   ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                                   Handles Me.FormClosing
        ' Validation runs only when the dialog result is OK; any other result closes the form
        ' unchecked.
        If Me.DialogResult() = DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub
End Class
