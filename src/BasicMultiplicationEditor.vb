' Dialog for editing the two operands of a multiplication exercise. Typing is limited to digits
' and control keys. Closing with OK is cancelled, with the bad box focused, unless every box
' parses as a Decimal.
Option Explicit On

Public Class BasicMultiplicationEditor
    ''' <summary>
    ''' Index 0 is TextBox1 and index 1 is TextBox2, so callers and the validation loop can address
    ''' both boxes by position.
    ''' </summary>
    Friend TextBoxArray() As TextBox
    Public Sub New()

      ' This call is required by the designer.
      InitializeComponent()

      ' Add our TextBox array.
      TextBoxArray = New TextBox() {TextBox1, TextBox2}

    End Sub

    ''' <summary>
    ''' Selecting the whole first value lets the user overwrite it at once.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
      TextBox1.Focus()
      TextBox1.SelectionStart = 0
      TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
      Dim KeyPressAccept As Boolean = True
      ' Comparing True with a test equals the test itself, so only digits and control keys reach
      ' the box.
      If KeyPressAccept = Char.IsNumber(e.KeyChar) Then
        e.Handled = False
      ElseIf KeyPressAccept = Char.IsControl(e.KeyChar) Then
        e.Handled = False  ' E.G. BackSpace, Delete, and Cursor/Arrow keys.
      Else
        e.Handled = True
      End If
    End Sub

    Private Function IsValidEdit() As Boolean
      Dim I As Integer
      Dim DecimalValue As Decimal
      For I = 0 To TextBoxArray.Length - 1
        If Decimal.TryParse(TextBoxArray(I).Text, DecimalValue) = False Then
          Dim message As String = "Not a valid number."
          MsgBox(message, MsgBoxStyle.Exclamation, Application.ProductName)
          TextBoxArray(I).SelectionStart = 0
          TextBoxArray(I).SelectionLength = 20
          TextBoxArray(I).Focus()
          Return False
        End If
      Next I
      Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      ' Only OK is validated, so Cancel closes without checks; an empty box fails TryParse and
      ' keeps the dialog open.
      If DialogResult = System.Windows.Forms.DialogResult.OK Then
        If IsValidEdit() = False Then
          e.Cancel = True
        End If
      End If
    End Sub

End Class
