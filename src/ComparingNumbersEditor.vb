' A dialog for editing a pair of numbers. On activation the first box's whole text is selected, so
' typing replaces it. Keystrokes in both boxes are filtered. When the dialog is closed with OK,
' both texts must parse as Decimal, or the close is cancelled and a message is shown.
Option Explicit On
Option Strict On
Imports System
Imports System.Windows.Forms
Public Class ComparingNumbersEditor
	Public Sub New()
		MyBase.New()
		Me.InitializeComponent()
	End Sub
	Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		Me.TextBox1.Focus()
		Me.TextBox1.SelectionStart = 0
		Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
	End Sub
	''' <summary>
	''' Accepts digits, control keys such as Backspace, the current decimal separator and minus, and
	''' swallows every other key. It does not check where a character goes, so "1-2" can still be
	''' typed.
	''' </summary>
	Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
		Dim decimalSeparator As Char = Math.Utilities.GetCurrentNumberDecimalSeparator()
		Dim keyPressAccept As Boolean = True
		If keyPressAccept = Char.IsNumber(e.KeyChar) Then
			e.Handled = False
		ElseIf keyPressAccept = Char.IsControl(e.KeyChar) Then
			e.Handled = False
		ElseIf keyPressAccept = (e.KeyChar = decimalSeparator) Then
			e.Handled = False
		ElseIf keyPressAccept = (e.KeyChar = CType("-", Char)) Then
			e.Handled = False
		Else
			e.Handled = True
		End If
	End Sub
	''' <summary>
	''' Both boxes are parsed. This catches text the key filter lets through, such as "1-2" or "--",
	''' and anything pasted.
	''' </summary>
	Private Function IsValidEdit() As Boolean
		Dim decTemp As Decimal
		If Decimal.TryParse(Me.TextBox1.Text, decTemp) = False Or Decimal.TryParse(Me.TextBox2.Text, decTemp) = False Then
			Dim message As String = "Not a valid number."
			MsgBox(message, MsgBoxStyle.Exclamation, Application.ProductName)
			Me.TextBox1.SelectionStart = 0
			Me.TextBox1.SelectionLength = 20
			Me.TextBox1.Focus()
			Return False
		End If
		Return True
	End Function
	Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Validation runs only for OK, so Cancel or the close box always closes without checks.
		If Me.DialogResult = DialogResult.OK AndAlso Me.IsValidEdit() = False Then
			e.Cancel = True
		End If
	End Sub
End Class
