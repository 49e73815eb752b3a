' Edits two mixed-number fractions through text boxes for the whole number, numerator and
' denominator. Setup fills the boxes from two Fraction objects, and a shared key handler lets only
' digits and control keys through. When the dialog closes with OK, the FormClosing handler runs
' IsValidEdit and cancels the close if any box fails. After ShowDialog returns OK, callers read
' the results with AcquireFraction1 and AcquireFraction2, which write 0 into blank boxes before
' building new Fraction objects.
Namespace Fractions
Public Class MixedOperationsEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' On every activation focus returns to the first whole-number box with all its text selected,
    ''' so typing replaces the shown value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub

    ''' <summary>
    ''' A whole number of 0 is shown as an empty box so a plain fraction shows no leading 0. The
    ''' numerator and denominator are always written, even when zero.
    ''' </summary>
    Public Sub Setup(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction)

        If fraction1 Is Nothing Then
            Throw New ArgumentNullException("fraction1")
        End If
        If fraction2 Is Nothing Then
            Throw New ArgumentNullException("fraction2")
        End If

        If fraction1.WholeNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = fraction1.WholeNumber
        End If
        txtNum1.Text = fraction1.Numerator
        txtDen1.Text = fraction1.Denominator

        If fraction2.WholeNumber = 0 Then
            txtWhl2.Text = String.Empty
        Else
            txtWhl2.Text = fraction2.WholeNumber
        End If
        txtNum2.Text = fraction2.Numerator
        txtDen2.Text = fraction2.Denominator

    End Sub

    ''' <summary>
    ''' All six boxes share this handler. Digits and control characters such as Backspace pass
    ''' through, while anything else (minus sign, decimal point, letters) is swallowed. Pasted text
    ''' is not filtered here, and IsValidEdit still checks every box for integers.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtWhl1.KeyPress, txtDen2.KeyPress, txtNum2.KeyPress, txtWhl2.KeyPress, txtDen1.KeyPress
        If True = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf True = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failing box, which is reported and
    ''' focused. Whole-number boxes may be blank or zero, but each numerator and denominator must be
    ''' present and non-zero.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        Dim nonIntegerBox As TextBox = Math.Utilities.FindNonIntegerBox(txtWhl1, txtNum1, txtDen1, txtWhl2, txtNum2, txtDen2)
        If nonIntegerBox IsNot Nothing Then
            InvalidMessage(nonIntegerBox)
            Return False
        End If

        'check text boxes for invalid (zero) values for numerator and denomiator
        If txtNum1.Text = "" Or txtNum1.Text = CStr(0) Then
            'either no numerator, or numerator is zero
            InvalidMessage(txtNum1)
            Return False
        End If
        ' Trimming spaces and then leading zeros leaves "" for a blank, "0" or "000" entry, so any
        ' all-zero denominator fails, while "007" becomes "7" and passes.
        If txtDen1.Text.Trim.TrimStart("0"c) = "" Then
            'either no denominator, or denominator is zero
            InvalidMessage(txtDen1)
            Return False
        End If

        'the whole number may be zero, or empty string

        If txtNum2.Text = "" Or txtNum2.Text = CStr(0) Then
            'either no numerator, or numerator is zero
            InvalidMessage(txtNum2)
            Return False
        End If
        If txtDen2.Text.Trim.TrimStart("0"c) = "" Then
            'either no denominator, or denominator is zero
            InvalidMessage(txtDen2)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Selects from the start of the box before focusing it, so the user can retype the rejected
    ''' value at once.
    ''' </summary>
    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    ''' <summary>
    ''' Blank boxes are written back as "0", so the visible boxes change too. For example, a blank
    ''' whole box with "3" and "4" gives New Fraction("3", "4", "0"), in numerator, denominator,
    ''' whole order.
    ''' </summary>
    Public Function AcquireFraction1() As Fraction
        Dim f As Fraction = Nothing

        'prevent conversion runtime error
        If txtNum1.Text.Trim = String.Empty Then
            txtNum1.Text = 0
        End If
        If txtDen1.Text.Trim = String.Empty Then
            txtDen1.Text = 0
        End If
        If txtWhl1.Text.Trim = String.Empty Then
            txtWhl1.Text = 0
        End If
        f = New Fraction(txtNum1.Text.Trim, txtDen1.Text.Trim, txtWhl1.Text.Trim)

        Return f

    End Function

    ''' <summary>
    ''' Same steps as AcquireFraction1, applied to the second set of boxes.
    ''' </summary>
    Public Function AcquireFraction2() As Fraction
        Dim f As Fraction = Nothing

        'prevent conversion runtime error
        If txtNum2.Text.Trim = String.Empty Then
            txtNum2.Text = 0
        End If
        If txtDen2.Text.Trim = String.Empty Then
            txtDen2.Text = 0
        End If
        If txtWhl2.Text.Trim = String.Empty Then
            txtWhl2.Text = 0
        End If
        f = New Fraction(txtNum2.Text.Trim, txtDen2.Text.Trim, txtWhl2.Text.Trim)

        Return f

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Validation runs only for OK, so Cancel or the close button shuts the form without
        ' checks. Cancelling the close keeps ShowDialog from returning until the input passes or
        ' the user cancels.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                'prevent form closing when not valid edit
                e.Cancel = True
            End If
        End If
    End Sub

End Class
End Namespace
