' Dialog for editing one fraction's numerator and denominator plus a separate whole number in
' three text boxes. Setup fills the boxes before the dialog is shown. Keystrokes are filtered as
' they are typed, and an OK close is validated in FormClosing. Afterwards, AcquireFraction1 and
' AcquireFraction2 read the boxes back as two separate Fraction objects.
Namespace Fractions
Public Class MultiplicationXWholeNumbersEditor
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, _
                          ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Selecting all of the numerator's text lets the first keystroke replace the old value.
        txtNum.Focus()
        txtNum.SelectionStart = 0
        txtNum.SelectionLength = txtNum.Text.Length
    End Sub


    Public Sub Setup(ByVal fraction As Fraction, ByVal wholeNumber As Integer)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        If fraction.WholeNumber = 0 Then
            txtWhl.Text = String.Empty
        Else : txtWhl.Text = CType(fraction.WholeNumber, String)
        End If
        txtNum.Text = CType(fraction.Numerator, String)
        txtDen.Text = CType(fraction.Denominator, String)
        txtWhl.Text = CType(wholeNumber, String)
    End Sub

    Private Sub TextBox_KeyPress( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDen.KeyPress, txtNum.KeyPress, txtWhl.KeyPress

        ' Digits and control characters such as Backspace get through. Any other character, such
        ' as a minus sign or a decimal point, is swallowed, so typed values hold digits only.
        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' The numerator fails if it is blank, exactly "0" or not parseable. The denominator must be
    ''' nonzero, but the whole number may be 0. Boxes are checked in order, so only the first bad
    ''' box is reported and focused.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        If txtNum.Text.Trim = "" Or txtNum.Text.Trim = CStr(0) Or Not IsInteger(txtNum.Text.Trim) Then
            Call InvalidMessage(txtNum)
            Return False
        End If

        If txtDen.Text.Trim = "" Or Val(txtDen.Text) = 0 Or Not IsInteger(txtDen.Text.Trim) Then
            Call InvalidMessage(txtDen)
            Return False
        End If

        If txtWhl.Text.Trim = "" Or Not IsInteger(txtWhl.Text.Trim) Then
            Call InvalidMessage(txtWhl)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' CInt throws InvalidCastException for text that isn't numeric and OverflowException for
    ''' values outside the Integer range; both give False.
    ''' </summary>
    Private Shared Function IsInteger(ByVal text As String) As Boolean
        Try
            Dim value As Integer = CInt(text)
            Return True
        Catch ex As InvalidCastException
            Return False
        Catch ex As OverflowException
            Return False
        End Try
    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireFraction1() As Fraction
        Dim result As Fraction = Nothing
        ' Blank boxes become "0" first so CInt doesn't throw. The whole-number part of this result
        ' is always 0.
        If txtNum.Text.Trim = String.Empty Then
            txtNum.Text = CStr(0)
        End If
        If txtDen.Text.Trim = String.Empty Then
            txtDen.Text = CStr(0)
        End If
        result = New Fraction(CInt(txtNum.Text.Trim), CInt(txtDen.Text.Trim), 0)
        Return (result)
    End Function
    Public Function AcquireFraction2() As Fraction
        Dim result As Fraction = Nothing
        If txtWhl.Text = String.Empty Then
            txtWhl.Text = CStr(0)
        End If
        ' Numerator and denominator are both 0, so this Fraction carries only the whole number.
        result = New Fraction(0, 0, CInt(txtWhl.Text.Trim))
        Return (result)
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                            Handles MyBase.FormClosing
        ' Only an OK close is validated. Setting e.Cancel keeps the form open with the bad box
        ' focused.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
End Namespace
