' Dialog for entering the number of a place-value exercise. Keystrokes are limited to digits,
' control keys and the current culture's decimal separator. When the dialog is closed with OK, the
' text must parse as a Decimal; otherwise a message is shown and the close is cancelled. The
' caller reads TextBox1.Text once the dialog has returned.
Option Explicit On
Option Strict On

Public Class PlaceValueEditor

#Region "Constructor and Initialization"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Private Subs and Functions"

    ''' <summary>
    ''' Selects the whole text each time the form is activated, so typing replaces the old value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' allowValue is always True, so each branch asks whether the key matches. Minus signs and
    ''' group separators are rejected, and so is anything else that is not a number, a control key
    ''' such as Backspace, or the decimal separator.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim decimalSeparator As Char = Global.ZallaLor.MathResourceStudio.Math.Utilities.GetCurrentNumberDecimalSeparator()
        Dim allowValue As Boolean = True

        If allowValue = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allowValue = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf allowValue = (e.KeyChar = decimalSeparator) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Decimal.TryParse uses the current culture, matching the separator allowed during typing.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim i As Decimal

        If Decimal.TryParse(TextBox1.Text, i) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return (False)
        End If

        Return (True)
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is checked, so Cancel always closes. Setting e.Cancel keeps the form
        ' open for another try.
        If Me.DialogResult = Windows.Forms.DialogResult.OK AndAlso Not IsValidEdit Then
            e.Cancel = True
        End If
    End Sub

#End Region

End Class
