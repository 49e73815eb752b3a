''' <summary>
''' Modal dialog for editing up to six numbers, one per text box. Keys are filtered as they are
''' typed, whole values are checked only when the dialog closes with OK, and a bad entry keeps the
''' dialog open with that box focused. Callers fill and enable boxes through TextBoxArray and read
''' their text back afterwards.
''' </summary>
Public Class OrderingNumbersEditor
    ''' <summary>
    ''' Boxes in fixed order, where position n carries the nth number for the caller. Only enabled
    ''' boxes are validated.
    ''' </summary>
    Friend TextBoxArray() As TextBox


    Public Sub New()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        TextBoxArray = New TextBox() {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6}
    End Sub

    ''' <summary>
    ''' Runs on every activation, refocusing the first box with its text selected so that typing
    ''' replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Lets through only digits, control keys such as Backspace, characters that IsDecimalSeparator
    ''' accepts, and the minus sign; every other key is dropped. The position of a key is not
    ''' checked, so text like 1-2 can be typed and is caught later by IsValidEdit.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress
        Const ValidityFlag As Boolean = True

        If ValidityFlag = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf ValidityFlag = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf ValidityFlag = Math.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        ElseIf ValidityFlag = (CStr(e.KeyChar) = "-") Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Every enabled box must parse before any range check runs, and the first failing box gets the
    ''' message and the caret. Empty text fails parsing. Bounds are inclusive: 9999999 passes and
    ''' 10000000 does not.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim d As Decimal

        For i = 0 To TextBoxArray.Length - 1
            If TextBoxArray(i).Enabled Then
                If Not Decimal.TryParse(TextBoxArray(i).Text, d) Then
                    MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                    With TextBoxArray(i)
                        .SelectionStart = 0
                        .SelectionLength = 0
                        .Focus()
                    End With
                    Return False
                End If
            End If
        Next

        For i = 0 To TextBoxArray.Length - 1
            If TextBoxArray(i).Enabled Then
                d = CDec(TextBoxArray(i).Text)
                If d > 9999999 Then
                    MsgBox("Number is too large. Maximum value is 9999999.", MsgBoxStyle.Information, Application.ProductName)
                    With TextBoxArray(i)
                        .SelectionStart = 0
                        .SelectionLength = 0
                        .Focus()
                    End With
                    Return False
                End If
            End If
        Next

        For i = 0 To TextBoxArray.Length - 1
            If TextBoxArray(i).Enabled Then
                d = CDec(TextBoxArray(i).Text)
                If d < -9999999 Then
                    MsgBox("Number is too small. Minimum value is -9999999.", MsgBoxStyle.Information, Application.ProductName)
                    With TextBoxArray(i)
                        .SelectionStart = 0
                        .SelectionLength = 0
                        .Focus()
                    End With
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    Private Sub OrderingNumbersEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated. Cancelling the close keeps the dialog up, so ShowDialog
        ' has not returned yet.
        If Me.DialogResult = Windows.Forms.DialogResult.OK AndAlso Not IsValidEdit() Then
            e.Cancel = True
        End If
    End Sub
End Class
