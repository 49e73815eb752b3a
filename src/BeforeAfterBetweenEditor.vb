Option Explicit On
Option Strict On

''' <summary>
''' Dialog for the first of the three numbers of one exercise; the exercise derives the other two.
''' </summary>
Public Class BeforeAfterBetweenEditor

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' Selects all the text so the first keystroke replaces the old value.
  ''' </summary>
  Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    TextBox1.Focus()
    TextBox1.SelectionStart = 0
    TextBox1.SelectionLength = TextBox1.Text.Length
  End Sub

  ''' <summary>
  ''' Only digits and control keys such as Backspace can be typed; pasted text is checked by
  ''' IsValidEdit.
  ''' </summary>
  Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
    e.Handled = Not (Char.IsNumber(e.KeyChar) OrElse Char.IsControl(e.KeyChar))
  End Sub

  ''' <summary>
  ''' The exercise converts the text with CInt, so it must parse as an Integer.
  ''' </summary>
  Private Function IsValidEdit() As Boolean
    Dim value As Integer
    If Not Integer.TryParse(TextBox1.Text, value) Then
      MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
      TextBox1.SelectionStart = 0
      TextBox1.SelectionLength = 20
      TextBox1.Focus()
      Return False
    End If
    Return True
  End Function

  Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    ' Only OK is validated; cancelling the close keeps the dialog open for a correction.
    If DialogResult = DialogResult.OK AndAlso IsValidEdit() = False Then e.Cancel = True
  End Sub

End Class
