' Dialog for entering a rectangle's width and height. On activation the first box's text is
' selected, and keystrokes into that box are filtered. When the dialog is closed with OK, both
' boxes are validated, and the close is cancelled if either one fails, so the caller only sees OK
' with sizes that are in range.
Namespace Geometry
Public Class MeasuringRectanglesEditor
    Public Sub New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Selects all of the first box's text so that typing replaces the current value instead of
    ''' appending to it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
    ''' <summary>
    ''' Only TextBox1 is filtered here. Char.IsNumber also admits non-ASCII numeric characters,
    ''' which Integer.TryParse can still reject later.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' AndAlso stops at the first failing box, so only one message is shown and that box keeps the
    ''' focus.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Return IsValidSize(TextBox1) AndAlso IsValidSize(TextBox2)
    End Function

    ''' <summary>
    ''' Accepts whole numbers from 25 to 1300 inclusive. For example, "25" and "1300" pass, while
    ''' "24", "1301" and "abc" fail. On failure it shows a message and selects the box's text for
    ''' correction.
    ''' </summary>
    Private Function IsValidSize(ByVal box As TextBox) As Boolean
        Dim num As Integer

        'Is it a number?
        If Not Integer.TryParse(box.Text, num) Then
            'Not a number
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            box.SelectionStart = 0
            box.SelectionLength = 20
            box.Focus()
            IsValidSize = False
            Exit Function
        End If
        Dim value As Integer = CInt(box.Text)

        'Is the number in the correct range?
        Select Case value
            Case Is > 1300
                MsgBox("Value cannot be greater than 1300.", MsgBoxStyle.Exclamation, Application.ProductName)
                box.SelectionStart = 0
                box.SelectionLength = 20
                box.Focus()
                Return False
            Case Is < 25
                MsgBox("Value cannot be less than 25.", MsgBoxStyle.Exclamation, Application.ProductName)
                box.SelectionStart = 0
                box.SelectionLength = 20
                box.Focus()
                Return False
        End Select
        Return True

    End Function

    ''' <summary>
    ''' Validation runs only for an OK result. Any other close, such as Cancel, closes without
    ''' checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Test field validity if user hit ok.
        If DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then
                'Give user a chance to correct error on the dialog
                e.Cancel = True
            End If
        End If
    End Sub

End Class
End Namespace
