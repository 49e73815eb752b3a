''' <summary>
''' Dialog for editing a single exercise. It only checks that both text boxes hold integers when
''' closed with OK.
''' </summary>
Public Class RootsEditor

#Region " Constructors "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Activated fires each time the form regains focus, so the text is reselected every time.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Initialize text box to contain existing number and be in focus with cursor at the beginning.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim firstChar As String = String.Empty
        Dim formatChar As Boolean = True

        ' formatChar is always True, so each test is simply whether the character is a number or a
        ' control character. Control characters such as backspace stay allowed so the text can be
        ' edited. Only 2 to 6 pass, matching the selectable roots, and other Unicode digits fall
        ' to Case Else.
        If formatChar = Char.IsNumber(e.KeyChar) Then
            firstChar = e.KeyChar
            Select Case firstChar
                Case "2"
                Case "3"
                Case "4"
                Case "5"
                Case "6"
                Case Else
                    e.Handled = True
                    Exit Sub
            End Select
            e.Handled = False
        ElseIf formatChar = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        ' Setup the options for the key presses.
        Dim formatChar As Boolean = True

        If formatChar = Char.IsNumber(e.KeyChar) Then
            ' if any numbers then OK and handled by base logic
            e.Handled = False
        ElseIf formatChar = Char.IsControl(e.KeyChar) Then
            ' if a control character OK and handled by base logic
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

#Region "IsValidEdit"
    Private Function IsValidEdit() As Boolean
        Dim intRange As Int32

        ' Could still be invalid: if not valid input, do not close.
        If Not Int32.TryParse(TextBox1.Text, intRange) Or Not Int32.TryParse(TextBox2.Text, intRange) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, System.Windows.Forms.Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        ' Resolved to valid input: continue with editing other values.
        Return True

    End Function
#End Region

    ''' <summary>
    ''' Closing with OK and invalid input is cancelled, which keeps the dialog open. Cancel closes
    ''' without validation.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Valid Edit if user wants to accept the current value selected.
        If Me.DialogResult = Windows.Forms.DialogResult.OK AndAlso IsValidEdit() = False Then
            e.Cancel = True
        Else
            ' OK to close (valid result or user wanted to cancel).
        End If
    End Sub
End Class
