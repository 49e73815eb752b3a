' Dialog for editing one fraction as separate whole, numerator and denominator boxes. Setup loads
' a fraction, with a zero whole number shown as blank. Key filtering admits only digits and
' control keys. When the dialog closes with OK, the input is validated and closing is cancelled on
' bad input; AcquireEditedValues then turns the boxes back into a Fraction, treating a blank whole
' number as 0.
Namespace Fractions
Public Class SimplifyingFractionsEditor

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

		' Selecting all the text lets the user type over the whole number straight away.
		txtWhl1.Focus()
		txtWhl1.SelectionStart = 0
		txtWhl1.SelectionLength = txtWhl1.Text.Length

	End Sub

	Public Sub Setup(ByVal fraction As Fraction)
		If fraction Is Nothing Then
			Throw New ArgumentNullException("fraction")
		End If
		If fraction.WholeNumber = 0 Then
			txtWhl1.Text = String.Empty
		Else
			txtWhl1.Text = CStr(fraction.WholeNumber)
		End If
		txtNum1.Text = CStr(fraction.Numerator)
		txtDen1.Text = CStr(fraction.Denominator)
	End Sub

	Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtWhl1.KeyPress, txtDen1.KeyPress

		Dim NumAllowed As Boolean = True

		' Digits and control keys such as Backspace pass through; any other key is swallowed.
		If NumAllowed = Char.IsNumber(e.KeyChar) Then
			e.Handled = False
		ElseIf NumAllowed = Char.IsControl(e.KeyChar) Then
			e.Handled = False
		Else : e.Handled = True
		End If

	End Sub

	Private Function IsValidEdit() As Boolean

		Dim nonIntegerBox As TextBox = Math.Utilities.FindNonIntegerBox(txtWhl1, txtNum1, txtDen1)
		If nonIntegerBox IsNot Nothing Then
			InvalidMessage(nonIntegerBox)
			Return False
		End If

		' The numerator must be non-empty and not the literal "0".
		If txtNum1.Text = "" Or txtNum1.Text = CStr(0) Then
			InvalidMessage(txtNum1)
			Return False
		End If

		' Trimming leading zeros rejects an empty denominator and any denominator made only of
		' zeros, such as "000".
		If txtDen1.Text.TrimStart("0"c) = "" Then
			InvalidMessage(txtDen1)
			Return False
		End If

		Return True

	End Function

	Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)

		MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
		txtBox.SelectionStart = 0
		txtBox.SelectionLength = 20
		txtBox.Focus()

	End Sub

	Public Function AcquireEditedValues() As Fraction

		If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)

		Return New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))

	End Function

	Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		'This sub will prevent the form from closing if the data is invalid and will display a message to the user

		If Me.DialogResult = Windows.Forms.DialogResult.OK Then
			If Me.IsValidEdit = False Then
				e.Cancel = True
			End If
		End If

	End Sub

End Class
End Namespace
