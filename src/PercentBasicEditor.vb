' Provides a dialog with two text boxes that accepts digits and control keys only. When closed
' with OK, it stays open until both texts parse as integers.
Option Strict On
Option Explicit On
Public Class PercentBasicEditor

#Region "Constructor"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region
#Region "Event Handlers"
    ''' <summary>
    ''' Selects all of the first box's text on activation, so typing replaces the current value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
    ''' <summary>
    ''' Char.IsNumber and Char.IsControl keep digits, backspace and other control keys; every other
    ''' key is discarded. Pasted text does not pass through KeyPress, so IsValidEdit checks it
    ''' again.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Const ALLOW_KEY_PRESS As Boolean = True
        Const SUPPRESS_KEY_PRESS As Boolean = False
        ' Allow Numeric (0-9) & Backspace / Delete keys / Disallow in all other cases.
        If ALLOW_KEY_PRESS = Char.IsNumber(e.KeyChar) Then
            e.Handled = SUPPRESS_KEY_PRESS
        ElseIf ALLOW_KEY_PRESS = Char.IsControl(e.KeyChar) Then
            e.Handled = SUPPRESS_KEY_PRESS
        Else
            'Flag Other Key presses to be Ignored
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Cancelling the close keeps the dialog open for correction when OK was pressed with invalid
    ''' text.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub
#End Region
#Region "Methods"
    ''' <summary>
    ''' Or evaluates both parses, and failure of either shows the message. Too large a value such as
    ''' "9999999999" fails too. Focus always returns to the first box.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim d As Integer
        If Not Integer.TryParse(TextBox1.Text, d) Or _
        Not Integer.TryParse(TextBox2.Text, d) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            'Set Focus / Selection
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function
#End Region
End Class
