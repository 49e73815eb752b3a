' Dialog for editing one fraction in whole-number, numerator and denominator boxes. Setup fills
' the boxes, key filtering limits typing, and closing with OK runs IsValidEdit and keeps the
' dialog open on bad input. AcquireEditedValues then builds the Fraction from the boxes.
Imports ZallaLor.MathResourceStudio.Fractions

Namespace Fractions
Public Class FractionsDecimalsEditor

  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()
    ' Add any initialization after the InitializeComponent() call.

  End Sub

  Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

    ' Selects the whole-number text so typing replaces it.
    txtWhl1.Focus()
    txtWhl1.SelectionStart = 0
    txtWhl1.SelectionLength = txtWhl1.Text.Length

  End Sub

  Public Sub Setup(ByVal fraction As Fraction)

    If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

    ' A whole part of 0 is shown as an empty box; AcquireEditedValues turns an empty box back into
    ' 0.
    If fraction.WholeNumber = 0 Then
      txtWhl1.Text = String.Empty
    Else
      txtWhl1.Text = fraction.WholeNumber
    End If

    txtNum1.Text = fraction.Numerator
    txtDen1.Text = fraction.Denominator

  End Sub

  Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtDen1.KeyPress, _
         txtWhl1.KeyPress

    ' With this set to True, digits and control keys such as Backspace pass through, and every
    ' other character, including the minus sign, is suppressed.
    Dim ALLOW_NEGATIVE As Boolean = True

    'http://msdn.microsoft.com/library/default.asp?url=/library/en-us/dv_vstechart/html/vtconhandlingkeypressevents.asp
    If ALLOW_NEGATIVE = Char.IsNumber(e.KeyChar) Then
      e.Handled = False
    ElseIf ALLOW_NEGATIVE = Char.IsControl(e.KeyChar) Then
      e.Handled = False
    Else
      e.Handled = True
    End If

  End Sub

  ''' <summary>
  ''' Checks the boxes in order and stops at the first failure, reporting and focusing that box.
  ''' </summary>
  Private Function IsValidEdit() As Boolean

    Dim nonIntegerBox As TextBox = Math.Utilities.FindNonIntegerBox(txtWhl1, txtNum1, txtDen1)
    If nonIntegerBox IsNot Nothing Then
      InvalidMessage(nonIntegerBox)
      Return False
    End If

    'Numerator cannot be empty or zero.
    If txtNum1.Text = "" Or txtNum1.Text = CStr(0) Then
      InvalidMessage(txtNum1)
      Return False
    End If

    'Denominator cannot be empty or zero.
    If txtDen1.Text = "" Or Val(txtDen1.Text) = 0 Then
      InvalidMessage(txtDen1)
      Return False
    End If

    Return True

  End Function

  Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)

    MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
    txtBox.SelectionStart = 0
    txtBox.SelectionLength = 20
    txtBox.Focus()

  End Sub

  Public Function AcquireEditedValues() As Fraction

    'Whole number can be empty (indicating that it does not exist).
    If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)

    Return New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))

  End Function

  Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    If Me.DialogResult = Windows.Forms.DialogResult.OK Then
      ' Setting Cancel keeps the dialog open for correction; closing any other way skips
      ' validation.
      If Not IsValidEdit() Then
        e.Cancel = True
      End If
    End If

  End Sub

End Class
End Namespace
