' Provides the modal dialog that edits the two fractions of one division exercise. Setup copies a
' FractionGroup into six text boxes, and the key filter lets only digits and control keys through.
' Closing with OK runs IsValidEdit, so the dialog cannot close with bad input. After ShowDialog
' returns OK, AcquireEditedValues builds a new two-fraction group from the boxes, so it should be
' called only once validation has passed.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.Fractions

Public Class FractionsDivisionEditor


#Region "Constructor"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Focuses the first whole-number box and selects all of its text, so the first keystroke
    ''' replaces the shown value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length

    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Fill the text boxes with the fraction values.
    ''' </summary>
    Public Sub Setup(ByVal fractionValueGroup As FractionGroup)

        ' The group must hold at least two fractions. A whole number of 0 is shown as an empty
        ' box, and AcquireEditedValues turns an empty box back into 0.
        If fractionValueGroup.Fractions(0).WholeNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fractionValueGroup.Fractions(0).WholeNumber)
        End If

        txtNum1.Text = CStr(fractionValueGroup.Fractions(0).Numerator)
        txtDen1.Text = CStr(fractionValueGroup.Fractions(0).Denominator)

        If fractionValueGroup.Fractions(1).WholeNumber = 0 Then
            txtWhl2.Text = String.Empty
        Else
            txtWhl2.Text = CStr(fractionValueGroup.Fractions(1).WholeNumber)
        End If

        txtNum2.Text = CStr(fractionValueGroup.Fractions(1).Numerator)
        txtDen2.Text = CStr(fractionValueGroup.Fractions(1).Denominator)

    End Sub

    ''' <summary>
    ''' Accept only numeric characters.
    ''' </summary>
    Private Overloads Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWhl1.KeyPress, txtNum1.KeyPress, txtDen1.KeyPress,
                                                    txtDen2.KeyPress, txtNum2.KeyPress, txtWhl2.KeyPress

        Const NUMERIC = True

        ' Digits pass, and so do control characters such as Backspace, so editing still works.
        ' Letters, signs and decimal points are swallowed, so only non-negative whole values can
        ' be typed.
        If NUMERIC = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf NUMERIC = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Check for valid values.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        ' Only the first box that fails the integer check is reported and focused.
        Dim nonIntegerBox As TextBox = Math.Utilities.FindNonIntegerBox(txtWhl1, txtNum1, txtDen1, txtWhl2, txtNum2, txtDen2)
        If nonIntegerBox IsNot Nothing Then
            InvalidMessage(nonIntegerBox)
            Return False
        End If

        ' Numerators and denominators must be filled and not zero. Whole-number boxes may stay
        ' empty.
        If txtNum1.Text.TrimStart("0"c) = "" Then
            InvalidMessage(txtNum1)
            Return False
        End If

        ' Trimming leading zeros catches both an empty box and a zero written with any number of
        ' digits: "00" trims to "" and fails, while "007" trims to "7" and passes.
        If txtDen1.Text.TrimStart("0"c) = "" Then
            InvalidMessage(txtDen1)
            Return False
        End If

        If txtNum2.Text.TrimStart("0"c) = "" Then
            InvalidMessage(txtNum2)
            Return False
        End If

        If txtDen2.Text.TrimStart("0"c) = "" Then
            InvalidMessage(txtDen2)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Show error message.
    ''' </summary>
    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)

        ' After the warning, the offending box gets the focus with its text selected so the user
        ' can retype it at once.
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()

    End Sub

    ''' <summary>
    ''' Get the edited values after a successful edit.
    ''' </summary>
    Public Function AcquireEditedValues() As FractionGroup

        Dim fractionValueGroup As New FractionGroup
        Dim fraction As Fraction

        ' Writes "0" into empty whole-number boxes before parsing, since CInt cannot convert an
        ' empty string.
        If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)
        If txtWhl2.Text = String.Empty Then txtWhl2.Text = CStr(0)

        ' The Fraction constructor takes numerator, denominator, then whole number.
        fraction = New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))
        fractionValueGroup.Fractions.Add(fraction)

        fraction = New Fraction(CInt(txtNum2.Text), CInt(txtDen2.Text), CInt(txtWhl2.Text))
        fractionValueGroup.Fractions.Add(fraction)

        Return fractionValueGroup

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Only an OK close is validated; Cancel exits without checks. Setting e.Cancel keeps the
        ' dialog open, so ShowDialog returns OK only with valid values.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub

        If Not IsValidEdit() Then e.Cancel = True

    End Sub
#End Region


End Class
