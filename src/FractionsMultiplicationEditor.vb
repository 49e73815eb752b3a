' A modal dialog for editing two mixed fractions and returning them as a FractionGroup. The caller
' fills the boxes with Setup, shows the dialog, and reads AcquireEditedValues after an OK result.
' When the form closes with OK, FormClosing runs IsValidEdit and cancels the close if any box
' fails, so values read after OK have passed those checks. Keystrokes in all six boxes are limited
' to digits and control keys.
Imports ZallaLor.MathResourceStudio.Fractions
Public Class FractionsMultiplicationEditor
    Sub New()
        InitializeComponent()
    End Sub

#Region " User-interface operations "

    ''' <summary>
    ''' Each time the dialog is activated, focus goes to the first whole-number box with its text
    ''' selected, so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub
    ''' <summary>
    ''' Reads indexes 0 and 1, so the group must hold at least two fractions. A whole number of 0 is
    ''' shown as an empty box, and AcquireEditedValues turns an empty box back into 0.
    ''' </summary>
    Public Sub Setup(ByVal fractionValueGroup As FractionGroup)
        If fractionValueGroup.Fractions(0).WholeNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = fractionValueGroup.Fractions(0).WholeNumber
        End If
        txtNum1.Text = fractionValueGroup.Fractions(0).Numerator
        txtDen1.Text = fractionValueGroup.Fractions(0).Denominator
        If fractionValueGroup.Fractions(1).WholeNumber = 0 Then
            txtWhl2.Text = String.Empty
        Else
            txtWhl2.Text = fractionValueGroup.Fractions(1).WholeNumber
        End If
        txtNum2.Text = fractionValueGroup.Fractions(1).Numerator
        txtDen2.Text = fractionValueGroup.Fractions(1).Denominator
    End Sub
    ''' <summary>
    ''' Select Case on True runs the first Case whose expression is True. Digits and control keys
    ''' such as Backspace pass through, and any other key is swallowed by setting Handled.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtDen1.KeyPress, txtWhl1.KeyPress, txtNum2.KeyPress, txtDen2.KeyPress, txtWhl2.KeyPress
        Dim validNumber As Boolean = True
        Select Case validNumber
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Checks stop at the first failing box, which gets the message and the focus. Whole-number
    ''' boxes may stay empty, but numerators and denominators must be filled and not zero.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim nonIntegerBox As TextBox = Math.Utilities.FindNonIntegerBox(txtWhl1, txtNum1, txtDen1, txtWhl2, txtNum2, txtDen2)
        If nonIntegerBox IsNot Nothing Then
            InvalidMessage(nonIntegerBox)
            Return False
        End If
        If txtNum1.Text = "" Or txtNum1.Text = CStr(0) Then
            InvalidMessage(txtNum1)
            Return False
        End If
        If txtDen1.Text = "" Or Val(txtDen1.Text) = 0 Then
            InvalidMessage(txtDen1)
            Return False
        End If
        If txtNum2.Text = "" Or txtNum2.Text = CStr(0) Then
            InvalidMessage(txtNum2)
            Return False
        End If
        If txtDen2.Text = "" Or Val(txtDen2.Text) = 0 Then
            InvalidMessage(txtDen2)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Shared because it only touches the box passed in. It selects the text so the user can retype
    ''' it at once.
    ''' </summary>
    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub
    ''' <summary>
    ''' Empty whole-number boxes are written back as 0 before reading, so the implicit
    ''' string-to-Integer conversions below get a number, and the visible text changes too. For
    ''' example, an empty whole box with 3 over 4 gives Fraction(3, 4, 0).
    ''' </summary>
    Public Function AcquireEditedValues() As FractionGroup
        Dim fractionValueGroup As New FractionGroup
        Dim fraction As Fraction
        Dim numerator As Integer
        Dim denominator As Integer
        Dim wholeNumber As Integer
        If txtWhl1.Text = String.Empty Then
            txtWhl1.Text = 0
        End If
        If txtWhl2.Text = String.Empty Then
            txtWhl2.Text = 0
        End If
        numerator = txtNum1.Text
        denominator = txtDen1.Text
        wholeNumber = txtWhl1.Text
        fraction = New Fraction(numerator, denominator, wholeNumber)
        fractionValueGroup.Fractions.Add(fraction)
        numerator = txtNum2.Text
        denominator = txtDen2.Text
        wholeNumber = txtWhl2.Text
        fraction = New Fraction(numerator, denominator, wholeNumber)
        fractionValueGroup.Fractions.Add(fraction)
        Return fractionValueGroup
    End Function
    ''' <summary>
    ''' Validation only runs for an OK close. Setting Cancel keeps the dialog open for correction,
    ''' and any other result closes it without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
#End Region

End Class
