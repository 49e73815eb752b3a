''' <summary>
''' Modal dialog for editing an exercise's two numbers as text. Key filtering keeps typing close to
''' numeric input. When the dialog closes with OK, each box is parsed as a Decimal; the first box
''' that fails is focused and the close is cancelled, so a caller that gets OK back can convert the
''' boxes.
''' </summary>
Public Class AdvancedAdditionEditor

    ''' <summary>
    ''' Boxes are in the order Edit in AdvancedAdditionExercise fills them: index i holds number i.
    ''' </summary>
    Friend TextBoxArray As TextBox()

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Populate Textboxes.
        TextBoxArray = New TextBox() {TextBox1, TextBox2}

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles Me.Activated

        'Focus 1st edit field, select whole contents
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub

    ''' <summary>
    ''' Lets digits, control keys such as Backspace, the decimal separator and minus through, and
    ''' swallows every other key. Pasted text never raises KeyPress, which is why closing checks the
    ''' text again.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress
        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Math.Utilities.IsDecimalSeparator(e.KeyChar) = True Then
            e.Handled = False
        ElseIf e.KeyChar = "-" Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    Private Function IsValidEdit() As Boolean
        Dim myValue As Decimal
        Dim myStringValue As String

        Dim i As Integer
        For i = 0 To Me.TextBoxArray.Length - 1
            myStringValue = Me.TextBoxArray(i).Text
            ' Parses with the current culture, matching the CDec conversion Edit applies after OK.
            If Decimal.TryParse(myStringValue, myValue) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBoxArray(i).SelectionStart = 0
                Me.TextBoxArray(i).SelectionLength = 20
                Me.TextBoxArray(i).Focus()
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, _
        ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        ' Only an OK result is checked, so closing any other way is not blocked here.
        If Me.DialogResult = DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
