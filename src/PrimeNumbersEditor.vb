' A dialog for entering one whole number. Keystrokes are limited to digits and control keys,
' activation selects the current text so typing replaces it, and closing with OK is refused until
' the text parses as an Integer.
Imports System.Xml.XPath

Public Class PrimeNumbersEditor

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Methods"

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

#End Region

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim isNumberOnly As Boolean = True
        ' Equivalent to testing Char.IsNumber and then Char.IsControl. Digits and control
        ' characters such as Backspace pass; any other key is marked handled and never reaches the
        ' text box.
        If isNumberOnly = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf isNumberOnly = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim number As Integer = 0
        ' Integer.TryParse fails on empty text and on digit strings beyond the Integer range.
        If Not Integer.TryParse(TextBox1.Text, number) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, _
      ByVal e As System.Windows.Forms.FormClosingEventArgs) _
      Handles Me.FormClosing

        ' Validation runs only for an OK close; Cancel or other results close without checking.
        If Me.DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then
                ' Cancel the Close if the form has invalid data
                e.Cancel = True
            Else
                ' Otherwise allow form to close
                ' and transfer data to underlying data
            End If
        End If
    End Sub

End Class
