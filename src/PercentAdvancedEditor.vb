' Lets the user edit two decimal values in TextBox1 and TextBox2 and only lets an OK close through
' once both parse as Decimal. Keystrokes are filtered as they are typed, the first box gets focus
' with its text selected when the form activates, and FormClosing runs the final check.
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio.Math

Public Class PercentAdvancedEditor

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Selecting the whole text means the first keystroke replaces the current value instead of
        ' adding to it.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub


    ''' <summary>
    ''' Only digits, decimal separators and control keys such as Backspace get through, but this
    ''' does not stop input like two separators, so IsValidEdit parses again on close.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Utilities.IsDecimalSeparator(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim tempDecimal As Decimal
        If Decimal.TryParse(TextBox1.Text, tempDecimal) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        If Decimal.TryParse(TextBox2.Text, tempDecimal) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is checked, so Cancel or the close box always leaves without a check;
        ' when a check fails, setting Cancel keeps the dialog open on the field with the bad
        ' value.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
