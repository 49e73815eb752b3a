' Dialog for editing one clock time, with the hour in TextBox1 and minutes in TextBox2. Key
' filtering limits typing to digits and control keys, and when the dialog closes with OK the
' values are checked and the close is cancelled if they fail.
Option Explicit On
Option Strict On

Public Class TellingTimeEditor

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "EventHandlers"

    ''' <summary>
    ''' Selects the whole hour text on activation so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Digits and control keys such as Backspace pass through; anything else, including a minus
    ''' sign, is swallowed by setting Handled.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Const VALIDKEYS As Boolean = True
        If char.IsNumber(e.KeyChar) = VALIDKEYS Then
            e.Handled = False
        ElseIf char.IsControl(e.KeyChar) = VALIDKEYS Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Const VALIDKEYS As Boolean = True
        If char.IsNumber(e.KeyChar) = VALIDKEYS Then
            e.Handled = False
        ElseIf char.IsControl(e.KeyChar) = VALIDKEYS Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Both boxes must parse as integers before CInt runs, so empty text shows a message instead of
    ''' throwing. Only upper limits are checked: an hour of 24 or minutes of 60 is refused, with the
    ''' offending box focused and selected.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim Hour As Integer
        Dim Minute As Integer
        If Not Integer.TryParse(TextBox1.Text, Hour) Or Not Integer.TryParse(TextBox2.Text, Hour) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        Hour = CInt(TextBox1.Text)
        Select Case Hour

            Case Is > 23
                MsgBox("Hour must be between 0 and 23.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 20
                TextBox1.Focus()
                Return False
        End Select

        Minute = CInt(TextBox2.Text)
        Select Case Minute

            Case Is > 59
                MsgBox("Minutes must be between 0 and 59.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox2.SelectionStart = 0
                TextBox2.SelectionLength = 20
                TextBox2.Focus()
                Return False
            Case Else
                Return True
        End Select
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then 'make sure clicking cancel or X always closes w/o check
            ' Setting e.Cancel stops the close so the user can correct the entry.
            If IsValidEdit() = False Then e.Cancel = True
        End If
    End Sub
End Class
