Namespace Geometry
''' <summary>
''' Dialog for one line's raw length. Closing with OK stays blocked until the value is valid.
''' </summary>
Public Class MeasuringLinesEditor

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        'Focus on the first available textbox and highlight the text
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub

    ''' <summary>
    ''' Control characters are let through so Backspace and Ctrl+V work. Pasted text is not
    ''' filtered, and Char.IsNumber also accepts characters such as '½'. That is why IsValidEdit
    ''' still parses the text.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        'Only allow numerics and control characters.
        'Cancel the key press if it's not one of the previously mentioned characters.

        'Control flow whether the keypress gets handled
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select

    End Sub

    Private Function IsValidEdit() As Boolean
        Dim x As Integer

        'Check the value for numbers
        If Integer.TryParse(Me.TextBox1.Text, x) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        'Now check the range
        Dim val As Integer = CInt(Me.TextBox1.Text)

        ' Same range, 25 to 1300, as the MinLength and MaxLength validators.
        Select Case val

            Case Is > 1300
                MsgBox("Value cannot be greater than 1300.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 20
                TextBox1.Focus()
                Return False

            Case Is < 25
                MsgBox("Value cannot be less than 25.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 20
                TextBox1.Focus()
                Return False

        End Select

        Return True

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'End the edit if it's valid.

        If DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
End Namespace
