Imports ZallaLor.MathResourceStudio.Math

	''' <summary>
	''' Edit form.
	''' </summary>
Public Class AdvancedSubtractionEditor

	''' <summary>
	''' Creates a new instance of this class.
	''' </summary>
	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		TextBoxArray = New TextBox() {TextBox1, TextBox2}
	End Sub

	''' <summary>
	''' Contains the text boxes.
	''' </summary>
	Friend TextBoxArray() As TextBox

	''' <summary>
	''' Positions the cursor in the first text box when the form is shown.
	''' </summary>
	Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
		' Shown fires only once, when the dialog is first displayed, so later focus changes are kept.
		TextBox1.Focus()
		TextBox1.SelectionStart = 0
		TextBox1.SelectionLength = TextBox1.Text.Length
	End Sub

	''' <summary>
	''' Validates key input.
	''' </summary>
	''' <remarks>Only numbers, control keys, the decimal separator and
	''' the minus sign will pass.</remarks>
	Private Sub TextBox1_KeyPress(ByVal sender As Object, _
	ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
		' This only filters single keystrokes. Pasted text or a misplaced minus or separator gets
		' through here and is rejected by IsValidEdit when OK is pressed.
		Select Case True
			Case Char.IsNumber(e.KeyChar) = True
				e.Handled = False
			Case Char.IsControl(e.KeyChar) = True
				e.Handled = False
			Case Utilities.IsDecimalSeparator(e.KeyChar) = True
				e.Handled = False
			Case e.KeyChar = "-"
				e.Handled = False
			Case Else
				e.Handled = True
		End Select
	End Sub

	''' <summary>
	''' Determines whether a numeric value is valid as a new value.
	''' </summary>
	''' <returns>Returns true if the value is valid, false if the value
	''' is not valid. Also focuses and selects whatever text did not
	''' validate.</returns>
	''' <remarks>A decimal is used in this instance, as an actual new
	''' array element is not being created.</remarks>
	Private Function IsValidEdit() As Boolean
		Dim decValue As Decimal
		For i As Integer = 0 To TextBoxArray.Length - 1
			' Parsing uses the current culture; empty text fails. The parsed value is only
			' checked, never stored.
			If Decimal.TryParse(TextBoxArray(i).Text, decValue) = False Then
				MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, _
				Application.ProductName)
				TextBoxArray(i).SelectionStart = 0
				TextBoxArray(i).SelectionLength = 20
				TextBoxArray(i).Focus()
				Return False
			End If
		Next

		Return True
	End Function

	''' <summary>
	''' Validates a new value when clicking OK before the dialog actually
	''' closes.
	''' </summary>
	Private Sub MyEditor_FormClosing(ByVal sender As Object, _
	  ByVal e As System.Windows.Forms.FormClosingEventArgs) _
	  Handles Me.FormClosing

		' Cancel closes without validation; setting e.Cancel keeps the dialog open on invalid
		' input.
		If Me.DialogResult = DialogResult.OK Then
			If IsValidEdit() = False Then
				e.Cancel = True
			End If
		End If
	End Sub

End Class
