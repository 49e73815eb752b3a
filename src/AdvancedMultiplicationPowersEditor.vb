''' <summary>
''' Provides a dialog with two text boxes that accept only digits, control keys, the decimal
''' separator and a minus sign; when closed with OK, it stays open until both boxes parse as
''' Decimal, focusing and selecting the first box that fails.
''' </summary>
Public Class AdvancedMultiplicationPowersEditor

    ''' <summary>
    ''' Lets IsValidEdit check both boxes in one loop; the order sets which box is reported first.
    ''' </summary>
    Friend TextBoxArray() As TextBox

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TextBoxArray = New TextBox(1) {TextBox1, TextBox2}

    End Sub

    ''' <summary>
    ''' Selects all text in the first box each time the form is activated, so typing replaces the
    ''' old value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

#Region "Error Handling"

    ''' <summary>
    ''' Each branch compares the test with True, so a key passes when it is a digit, a control key,
    ''' a decimal separator or a minus sign; every other key is suppressed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim indicator As Boolean = True
        If indicator = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf indicator = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf indicator = Math.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        ElseIf indicator = (CStr(e.KeyChar) = "-") Then
            e.Handled = False
        Else : e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The key filter allows strings such as "1-2" or an empty box, so each box is still parsed
    ''' with Decimal.TryParse in the current culture.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        Dim i As Int32
        Dim decimalValue As Decimal

        For i = 0 To TextBoxArray.Length - 1
            If Not Decimal.TryParse(TextBoxArray(i).Text, decimalValue) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                ' A length longer than the text is clamped by the text box, so this selects the
                ' whole entry.
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next

        Return True

    End Function

#End Region

    ''' <summary>
    ''' Validation runs only on an OK result; cancelling the close leaves the dialog open for
    ''' correction.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub

End Class
