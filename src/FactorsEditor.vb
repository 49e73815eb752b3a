Option Strict On
Option Explicit On
Option Infer Off


Public Class FactorsEditor

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' All text is selected so that typing replaces the current number.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Digits and control keys such as backspace pass, and everything else is dropped, including a
    ''' minus sign. Pasted text is not filtered here, which is why IsValidEdit checks again on OK.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Only allow numeric entries
        Const isNumber As Boolean = True
        If Char.IsNumber(e.KeyChar) = isNumber Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = isNumber Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        ' Local variables
        Dim rslt As Integer

        ' Try to convert and validate the value
        If Not Integer.TryParse(TextBox1.Text, rslt) Then
            ' Cannot convert entry to integer, so alert user and refocus for confirmation
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Closing with OK is cancelled while the text does not parse as an Integer, including when it
    ''' is empty or too large. Cancel closes without any check.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
