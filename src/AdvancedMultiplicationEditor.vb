Imports System.Windows.Forms

''' <summary>
''' Dialog for editing an exercise's two numbers. TextBoxArray holds the boxes in the order
''' IsValidEdit checks them.
''' </summary>
Public Class AdvancedMultiplicationEditor

    Friend TextBoxArray() As TextBox

    Public Sub New()

        ' Call to initialize controls on the form.
        Me.InitializeComponent()

        ' Set the TextBox array (order is important - they may be populated reversed)
        Me.TextBoxArray = New TextBox() {Me.TextBox1, Me.TextBox2}

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Set focus to the first text box.
        ' Controls must be visible to get, set focus and selected text.
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Filters typed keys only. Pasted text is not filtered, and a minus sign or separator can land
    ''' anywhere, so IsValidEdit checks the full text again on OK.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress

        ' Declare allowed characters that can be entered into the text box.
        Const allow As Boolean = True
        If Char.IsNumber(e.KeyChar) = allow Then                  ' Allow numbers.
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = allow Then       ' Allow control characters such as Back, Delete, ...
            e.Handled = False
        ElseIf Math.Utilities.IsDecimalSeparator(e.KeyChar) = allow Then ' Allow '.' and ','
            e.Handled = False
        ElseIf e.KeyChar = "-" = allow Then
            e.Handled = False
        Else
            e.Handled = True                    ' Do not allow any other keystrokes.
        End If

    End Sub

    Private Function IsValidEdit() As Boolean

        ' Check that every text box holds a valid number.
        Dim d As Decimal
        For i As Integer = 0 To Me.TextBoxArray.Length - 1
            ' TryParse uses the current culture, so the accepted decimal separator depends on the
            ' user's settings.
            If Not Decimal.TryParse(Me.TextBoxArray(i).Text, d) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBoxArray(i).SelectionStart = 0
                Me.TextBoxArray(i).SelectionLength = 20
                Me.TextBoxArray(i).Focus()
                Return False
            End If

        Next
        Return True
    End Function

    ''' <summary>
    ''' Validation runs only for an OK close, so Cancel always closes. Setting e.Cancel keeps the
    ''' dialog open with the bad box selected.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit() Then e.Cancel = True
        End If
    End Sub

End Class
