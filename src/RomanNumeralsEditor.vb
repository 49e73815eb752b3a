' Modal dialog for editing an exercise's number: the text in TextBox1 is checked when the form
' closes with OK, and an invalid entry keeps the form open.
#Region "Imports"

Option Explicit On
Option Strict On
Imports ZallaLor.MathResourceStudio.Math

#End Region

Public Class RomanNumeralsEditor

#Region "Constructors and Destructors"

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

#End Region

#Region "Private Methods"

  Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    ' Selects the whole current value on activation, so typing replaces it.
    TextBox1.Focus()
    TextBox1.SelectionStart = 0
    TextBox1.SelectionLength = TextBox1.Text.Length
  End Sub

  Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
    ' Only numeric and control characters such as Backspace reach the box; text can still arrive
    ' by paste, so IsValidEdit checks it again.
    Select Case True
      Case True = Char.IsNumber(e.KeyChar)
        e.Handled = False
      Case True = Char.IsControl(e.KeyChar)
        e.Handled = False
      Case Else
        e.Handled = True
    End Select
  End Sub

  Private Function IsValidEdit() As Boolean
    Dim i As Integer
    If Not Integer.TryParse(TextBox1.Text, i) Then
      MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
      TextBox1.SelectionStart = 0
      TextBox1.SelectionLength = 20
      TextBox1.Focus()
      Return False
    End If
    Return True
  End Function

  Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    ' Cancelling the close on a bad OK entry keeps the dialog open; a close with any other result
    ' skips validation.
    If DialogResult = DialogResult.OK AndAlso IsValidEdit() = False Then e.Cancel = True
  End Sub

#End Region

End Class
