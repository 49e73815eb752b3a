Option Strict On
Option Explicit On
Option Infer Off

''' <summary>
''' Dialog that edits the minuend and subtrahend of one exercise. TextBoxArray(i) corresponds to
''' NumberGroup.Numbers(i).
''' </summary>
Public Class BasicSubtractionEditor

    Friend TextBoxArray() As TextBox

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        TextBoxArray = New TextBox() {TextBox1, TextBox2}

    End Sub

    ''' <summary>
    ''' Selects the first box each time the dialog is activated, so typing replaces its value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Only digits and control keys such as Backspace can be typed; pasted text is checked by
    ''' IsValidEdit.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        e.Handled = Not (Char.IsNumber(e.KeyChar) OrElse Char.IsControl(e.KeyChar))
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim dec As Decimal

        For index As Integer = 0 To TextBoxArray.Length - 1
            ' TryParse fails on empty text, so OK with an empty box keeps the dialog open.
            If Decimal.TryParse(TextBoxArray(index).Text, dec) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
                TextBoxArray(index).SelectionStart = 0
                TextBoxArray(index).SelectionLength = 20
                TextBoxArray(index).Focus()
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Validation runs only on OK; e.Cancel keeps the dialog open so the value can be corrected.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = Windows.Forms.DialogResult.OK AndAlso IsValidEdit() = False Then
            e.Cancel = True
        End If
    End Sub

End Class
