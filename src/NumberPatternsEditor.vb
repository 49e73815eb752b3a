''' <summary>
''' Dialog for editing a pattern and its solution in two text boxes; on activation the first box
''' takes focus with all its text selected, and an OK close is cancelled whenever IsValidEdit
''' returns False.
''' </summary>
Public Class NumberPatternsEditor

#Region " Constructors "
	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub
#End Region

#Region " Event Handlers "
	Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		TextBox1.Focus()
		' Selecting the whole text means typing at once replaces the existing pattern instead of
		' adding to it.
		TextBox1.SelectionStart = 0
		TextBox1.SelectionLength = TextBox1.Text.Length
	End Sub

	Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
	End Sub

	Private Shared Function IsValidEdit() As Boolean
		Return True
	End Function

	Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Only an OK close is checked here; other dialog results are never cancelled by this
		' handler.
		If (Me.DialogResult = Windows.Forms.DialogResult.OK) AndAlso (Not IsValidEdit()) Then e.Cancel = True
	End Sub
#End Region

End Class
