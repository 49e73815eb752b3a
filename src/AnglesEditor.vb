''' <summary>
''' Dialog for typing one angle in whole degrees. Keystrokes are limited to digits and control keys,
''' and the text is selected whenever the dialog is activated, so typing replaces it. Closing with
''' OK is blocked until the text parses as an integer from 1 to 359.
''' </summary>
Public Class AnglesEditor
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Control characters pass so that Backspace still works; pasted text is not filtered here,
    ''' which is why IsValidEdit parses it again.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If True = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf True = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Rejects text that does not fit an Int32, empty text included, then anything outside 1 to
    ''' 359; each failure shows a message and reselects the text for retyping.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim i As Int32
        If Int32.TryParse(Me.TextBox1.Text, i) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        End If

        i = CInt(Me.TextBox1.Text)
        Select Case i
            ' Values above 359 and values of zero or below are rejected.
            Case Is > 359
                MsgBox("Not a valid angle value.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBox1.SelectionStart = 0
                Me.TextBox1.SelectionLength = 20
                Me.TextBox1.Focus()
                Return False

            Case Is <= 0
                MsgBox("Not a valid angle value.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBox1.SelectionStart = 0
                Me.TextBox1.SelectionLength = 20
                Me.TextBox1.Focus()
                Return False

            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Validation runs only for an OK result; cancelling the event keeps the dialog open, while any
    ''' other result closes it unchecked.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
