Imports ZallaLor.MathResourceStudio.Math

Namespace CircleDrills
Public Class CircleDrillEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Runs on every activation, so any typing replaces the whole current number.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' select textbox content on entry
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Only filters typed keys; minus and separator may still appear several times or in any
    ''' position, so IsValidEdit does the real check.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        ' get character used as decimal separator for current locale
        Dim decimalSeparator As Char = Utilities.GetCurrentNumberDecimalSeparator()

        ' only allow numeric digits, control keys, the decimal separator and a minus sign
        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        ElseIf e.KeyChar = decimalSeparator Then
            e.Handled = False
        ElseIf e.KeyChar = "-"c Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean

        ' see if entered number is valid
        Dim value As Decimal
        ' Decimal.TryParse(String) parses with the current culture, the same locale as the
        ' separator allowed in KeyPress.
        If Decimal.TryParse(TextBox1.Text, value) = False Then
            Utilities.ShowWarningMessage(My.Resources.MessageNotValidNumber)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        ' Only the upper bound is checked here; there is no lower-bound check.
        If value > 9999 Then
            Utilities.ShowWarningMessage(My.Resources.MessageNumberCannotBeGreaterThan & " " & 9999)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = TextBox1.Text.Length
            TextBox1.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Cancelling the close keeps the dialog open with the bad text selected; closing with Cancel
    ''' skips validation.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' validate number when form closes via OK button
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                ' if invalid, cancel close
                e.Cancel = True
            End If
        End If


    End Sub

End Class
End Namespace
