''' <summary>
''' A dialog with two text boxes that filters keystrokes to digits, control keys, decimal separators
''' and minus signs. When it closes with OK, both boxes must hold decimal numbers and the second
''' must not be zero, or the close is cancelled.
''' </summary>
Public Class AdvancedDivisionEditor

#Region "PrivateVariables"

    ''' <summary>
    ''' Holds the boxes in the order IsValidEdit checks them, so the first box that fails is the one
    ''' focused. It is filled after InitializeComponent because the boxes exist only then.
    ''' </summary>
    Friend TextBoxArray As TextBox()

#End Region

#Region "Constructor"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.TextBoxArray = New TextBox() {TextBox1, TextBox2}

    End Sub

#End Region

#Region "Events"

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Selecting the whole text on each activation lets the first keystroke replace the old
        ' value.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress,
    TextBox2.KeyPress

        Dim action As Boolean = True

        ' Since action is True, each branch asks whether its test passes. '5' is let through,
        ' while 'a' fails every test and is swallowed by Handled = True.
        If action = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf action = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf action = ZallaLor.MathResourceStudio.Math.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        ElseIf action = (e.KeyChar = "-") Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

#End Region

#Region "Methods"


    Private Function IsValidEdit() As Boolean

        Dim value As Decimal

        For index = 0 To Me.TextBoxArray.Length - 1

            If Decimal.TryParse(Me.TextBoxArray(index).Text, value) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBoxArray(index).SelectionStart = 0
                Me.TextBoxArray(index).SelectionLength = 20
                Me.TextBoxArray(index).Focus()
                Return False
            End If

        Next

        ' The loop above has already checked both texts, so this Parse cannot fail. "0.00" also
        ' parses to 0 and is rejected.
        If Decimal.Parse(TextBox2.Text) = 0 Then
            MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        Else
            Return True
        End If

    End Function

#End Region

    Private Sub AdvancedAdditionEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Only an OK result is validated, so Cancel closes without checks. Setting Cancel keeps
        ' the form open for correction.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit() Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
