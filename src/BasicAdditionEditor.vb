' Provides the dialog for editing the two addends of an addition exercise by hand. TextBoxArray
' exposes both boxes by position so the caller can load and read them in Number order. Typing is
' limited to digits and control keys, and closing with OK is cancelled until every box parses as a
' Decimal.
Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio.Math

Public Class BasicAdditionEditor

    'Properties
    Friend TextBoxArray() As TextBox

    'Event Methods
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TextBoxArray = New TextBox() {TextBox1, TextBox2}

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length


    End Sub

    ''' <summary>
    ''' Handles both boxes: digits and control keys such as Backspace pass through, and all other
    ''' keys are discarded. Comparing with the constant True is the same as testing the Char result
    ''' directly.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Const acceptedChars As Boolean = True

        If acceptedChars = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf acceptedChars = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Stops at the first box that fails Decimal.TryParse, an empty box included, then selects and
    ''' focuses it and returns False.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim index As Integer
        Dim dec As Decimal

        For index = 0 To TextBoxArray.Length - 1
            If Decimal.TryParse(TextBoxArray(index).Text, dec) = False Then
                'Tell the user what the accepted values are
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
    ''' Only an OK close is validated; any other result closes without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
