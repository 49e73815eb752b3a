''' <summary>
''' Window used to change the numbers used in an exercise
''' </summary>
''' <remarks></remarks>
Public Class AdvancedDivisionRemaindersEditor

    ' Variables
    Friend TextBoxArray As TextBox()

#Region "Constructor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TextBoxArray = New TextBox() {TextBox1, TextBox2}
    End Sub

#End Region

#Region "Windows Form Methods"

    ''' <summary>
    ''' Set focus to the first value when the editor becomes active
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        ' Selecting all the text lets typing replace the current value.
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Allow numbers and the - key only
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress

        Const Handle As Boolean = True

        ' Control characters are allowed so Backspace still works, and "-" is allowed for negative
        ' values.
        If Char.IsNumber(e.KeyChar) = Handle Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = Handle Then
            e.Handled = False
        ElseIf CStr(e.KeyChar) = "-" = Handle Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Confirm numbers can be parsed
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim x As Decimal

        For i = 0 To TextBoxArray.Length - 1
            ' Validation stops at the first box that fails to parse and focuses it.
            If Not Decimal.TryParse(TextBoxArray(i).Text, x) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next

        ' Divisor cannot be 0
        If Decimal.Parse(TextBox2.Text) = 0D Then
            MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Validate item before allowing form to close
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AdvancedAdditionEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only OK is validated; Cancel closes without checks. Setting e.Cancel keeps the dialog
        ' open so the user can correct the value.
        If Me.DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

End Class
