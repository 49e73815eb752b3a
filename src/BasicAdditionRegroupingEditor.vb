''' <summary>
''' Dialog for editing the two addends of an exercise. It exposes TextBox1 and TextBox2 through
''' TextBoxArray so callers can fill and read them by index. On activation the first box is focused
''' with its text selected. When the dialog closes with OK, each box must parse as a Decimal;
''' otherwise a message is shown, the bad box is refocused and the close is cancelled.
''' </summary>
Public Class BasicAdditionRegroupingEditor
    Friend TextBoxArray As TextBox()

    ' Alter form init as necessary.
    Sub New()
        MyBase.New()
        ' The InitializeComponent() call is required for Windows Forms designer support.
        InitializeComponent()
        TextBoxArray = New TextBox() {TextBox1, TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim bValue As Boolean
        bValue = True
        ' Select Case True runs the first Case whose expression is True. As a result, only digits
        ' and control keys such as Backspace reach TextBox1, and a decimal point or minus sign is
        ' blocked there; TextBox2 has no such filter.
        Select Case bValue
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub
    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim dValue As Decimal
        For i = 0 To TextBoxArray.Length - 1
            ' An empty box also fails TryParse and so stops the OK close.
            If Not Decimal.TryParse(TextBoxArray(i).Text, dValue) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If

        Next
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
