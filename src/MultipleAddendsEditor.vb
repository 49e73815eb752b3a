''' <summary>
''' Dialog form that holds six numeric text boxes for editing an exercise's addends. The constructor
''' gathers the designer's boxes into TextBoxArray so that code elsewhere can fill and read them by
''' index. One KeyPress handler shared by all six boxes filters what the user can type. When the
''' form closes with an OK result, IsValidEdit parses each enabled box as a Decimal and cancels the
''' close at the first failure, leaving that box focused and selected.
''' </summary>
Public Class MultipleAddendsEditor

    Friend TextBoxArray As TextBox()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Positions 0 to 5 follow the order of the group's numbers, because
        ' MultipleAddendsExercise.Edit fills and reads the boxes by that same index.
        TextBoxArray = New TextBox() {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        '  Set and select the 1st textbox.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress, TextBox2.KeyPress, TextBox1.KeyPress

        '  Only allow numbers.

        Const ALLOW As Boolean = True

        ' Select Case True runs the first case whose test is True. Digits, control keys such as
        ' Backspace, the decimal separator and "-" pass through, and any other key is swallowed by
        ' setting Handled.
        Select Case True
            Case Char.IsNumber(e.KeyChar) = ALLOW
                e.Handled = False
            Case Char.IsControl(e.KeyChar) = ALLOW
                e.Handled = False
            Case Math.Utilities.IsDecimalSeparator(e.KeyChar) = ALLOW
                e.Handled = False
            Case e.KeyChar = "-"
                e.Handled = False
            Case Else
                e.Handled = True
        End Select

    End Sub

    Private Function IsValidEdit() As Boolean
        Dim result As Boolean

        Dim index As Integer
        Dim number As Decimal
        For index = 0 To Me.TextBoxArray.Length - 1
            ' Only enabled boxes are validated, so slots that were never filled cannot block the
            ' close.
            If (Me.TextBoxArray(index).Enabled = True) Then
                If (Decimal.TryParse(Me.TextBoxArray(index).Text, number) = False) Then
                    MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                    Me.TextBoxArray(index).SelectionStart = 0
                    Me.TextBoxArray(index).SelectionLength = 20
                    Me.TextBoxArray(index).Focus()
                    ' Leaving here returns result's default of False, so FormClosing cancels the
                    ' close with the bad box selected.
                    Exit Function
                End If
            End If
        Next
        result = True

        Return result
    End Function

    '  cancel the form closing if the user is trying to save with invalid data. 
    Private Sub MyEditor_FormClosing(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Only an OK close is validated. Cancel and other results close without any parsing.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then

            If (IsValidEdit() = False) Then
                e.Cancel = True
                Exit Sub
            End If

        End If

    End Sub

End Class
