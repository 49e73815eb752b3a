' Dialog that edits two non-negative whole numbers in two text boxes. Typing is limited to digits
' and control keys, and closing with OK re-checks both boxes, cancelling the close and focusing
' the first invalid one.
Imports VisualHint.SmartPropertyGrid

Public Class QuickFactsEditor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Selects all of the first box's text on activation, so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Format the controls.
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Shared by both boxes: digits and control keys such as Backspace pass through, and everything
    ''' else is discarded. Char.IsNumber also accepts non-ASCII numeric characters, so IsValidEdit
    ''' still parses the text.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress

        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks TextBox1, then TextBox2; each must parse as an Integer of at least zero after
    ''' trimming. The first failure shows a message, moves focus to that box and returns False.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim v As Integer

        If Not Integer.TryParse(Me.TextBox1.Text.Trim, v) OrElse v < 0 Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        End If

        If Not Integer.TryParse(Me.TextBox2.Text.Trim, v) OrElse v < 0 Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox2.SelectionStart = 0
            Me.TextBox2.SelectionLength = 0
            Me.TextBox2.Focus()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Only an OK result is validated; any other result closes without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing


        If Me.DialogResult = Windows.Forms.DialogResult.OK AndAlso Not IsValidEdit() Then
            e.Cancel = True
        End If

    End Sub

End Class
