''' <summary>
''' A dialog for entering a whole number: the text is selected when the dialog is activated,
''' non-digit keys are blocked, and an OK close is cancelled until the text parses as an Integer.
''' </summary>
Public Class MultiplesEditor
	Public Sub New()
		' This call is required by the Windows Form Designer.
		Me.InitializeComponent()

	End Sub


	Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		Me.TextBox1.Focus()
		Me.TextBox1.SelectionStart = 0
		Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
	End Sub

	''' <summary>
	''' Select Case True takes the first test that holds: digits and control keys such as Backspace
	''' go through, and every other key is discarded.
	''' </summary>
	Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
		Dim match As Boolean = True
		Select Case match
			Case Is = Char.IsNumber( _
				   e.KeyChar)
				e.Handled = False
			Case Is = Char.IsControl( _
				   e.KeyChar)
				e.Handled = False
			Case Else
				e.Handled = True
		End Select
	End Sub

	Private Function IsValidEdit() As Boolean
		Dim v As Integer
		' Key filtering alone still allows text that is not an Integer, such as an empty box or a
		' number beyond the Integer range; the text is then selected for correction.
		If Not Integer.TryParse(Me.TextBox1.Text, v) Then
			MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
			TextBox1.SelectionStart = 0
			TextBox1.SelectionLength = 20
			TextBox1.Focus()
			Return False

		End If
		Return True
	End Function
	Private Sub MyEditor_FormClosing( _
		 ByVal sender As Object, _
		 ByVal e As System.Windows.Forms.FormClosingEventArgs) _
		 Handles MyBase.FormClosing
		' Only OK closes are checked, so a Cancel close always goes through.
		If Me.DialogResult = Windows.Forms.DialogResult.OK Then
			If Me.IsValidEdit = False Then
				e.Cancel = True
			End If
		End If
	End Sub

End Class
