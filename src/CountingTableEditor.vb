''' <summary>
''' Dialog for changing one counting exercise. Key filtering lets only digits, control keys and the
''' minus sign into the start and step boxes. Closing with OK checks both boxes again as integers
''' and keeps the dialog open on failure. On activation, the start box text is selected so typing
''' replaces it.
''' </summary>
Public Class CountingTableEditor

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' A minus sign is accepted at any position, so "5-" can be typed; IsValidEdit rejects it on
    ''' OK.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Select Case True

            Case Char.IsNumber(e.KeyChar)
                e.Handled = False

            Case Char.IsControl(e.KeyChar)
                e.Handled = False

            Case e.KeyChar = "-"
                e.Handled = False

            Case Else

                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Checks the start box before the step box and stops at the first failure, focusing that box.
    ''' An empty box also fails TryParse.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim iTemp As Integer
        Dim valid As Boolean
        Dim prompt As String

        'Test for min and max values, number format, and empty
        prompt = "Not a valid number."
        valid = Integer.TryParse(TextBox1.Text.Trim, iTemp)
        If Not valid Then
            MsgBox(prompt, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If

        'Test for min and max values, number format, and empty
        prompt = "Not a valid number."
        valid = Integer.TryParse(TextBox2.Text.Trim, iTemp)
        If Not valid Then
            MsgBox(prompt, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 0
            TextBox2.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Validation runs only for OK, so Cancel closes without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If

    End Sub
End Class
