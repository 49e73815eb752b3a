' Dialog for editing one exercise's fraction and whole number. Setup fills the numerator,
' denominator and whole-number boxes, and key filtering lets only digits and control keys in. When
' the dialog closes with OK, IsValidEdit must pass or the close is cancelled. The caller then
' reads AcquireFraction1, a fraction with no whole part, and AcquireFraction2, a whole number
' only.
Namespace Fractions
Public Class DivisionWholeNumbersEditor

   Public Sub New()

      ' This call is required by the designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.

   End Sub

#Region " Private Methods "
   ''' <summary>
   ''' Selects the whole numerator text when the form activates, so typing replaces it.
   ''' </summary>
   Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
      Me.txtNum.Focus()
      Me.txtNum.SelectionStart = 0
      Me.txtNum.SelectionLength = Me.txtNum.Text.Length
   End Sub

   Public Sub Setup(ByVal fraction As Fraction, ByVal wholeNumber As Integer)
      If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
      If fraction.WholeNumber = 0 Then
         Me.txtWhl.Text = String.Empty
      Else
         Me.txtWhl.Text = fraction.WholeNumber
      End If
      Me.txtNum.Text = fraction.Numerator
      Me.txtDen.Text = fraction.Denominator
      ' This replaces the value just written from the fraction, so txtWhl ends up showing the
      ' wholeNumber argument.
      Me.txtWhl.Text = wholeNumber
   End Sub

   Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWhl.KeyPress, txtNum.KeyPress, txtDen.KeyPress
      ' Only numeric and control characters such as Backspace get through; all other keys are
      ' discarded.
      Select Case Char.IsNumber(e.KeyChar)
         Case True
            e.Handled = False
         Case Else

            Select Case Char.IsControl(e.KeyChar)
               Case True
                  e.Handled = False
               Case Else
                  e.Handled = True
            End Select
      End Select
   End Sub

   Private Function IsValidEdit() As Boolean
      Dim value As Integer

      ' The numerator and denominator must parse and be non-zero, while the whole number may be
      ' zero but not blank.
      If Not Integer.TryParse(Me.txtNum.Text.Trim, value) OrElse value = 0 Then
         InvalidMessage(Me.txtNum)
         Return False
      End If

      If Not Integer.TryParse(Me.txtDen.Text.Trim, value) OrElse value = 0 Then
         InvalidMessage(Me.txtDen)
         Return False
      End If

      'whole number CAN be 0
      If Not Integer.TryParse(Me.txtWhl.Text.Trim, value) Then
         InvalidMessage(Me.txtWhl)
         Return False
      End If

      Return True
   End Function

   Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
      MsgBox("Not a valid number. Must be greater than zero.", _
            MsgBoxStyle.Exclamation, _
            Application.ProductName)
      txtBox.SelectionStart = 0
      ' A length of 20 selects all of the text box's current text.
      txtBox.SelectionLength = 20
      txtBox.Focus()
   End Sub

   Public Function AcquireFraction1() As Fraction
      Dim result As Fraction = Nothing

      ' Blank boxes become "0" so that CInt does not fail on empty text.
      If Me.txtNum.Text.Trim = String.Empty Then Me.txtNum.Text = 0
      If Me.txtDen.Text.Trim = String.Empty Then Me.txtDen.Text = 0
      result = New Fraction(CInt(Me.txtNum.Text.Trim), CInt(Me.txtDen.Text.Trim), 0)

      Return result
   End Function

   Public Function AcquireFraction2() As Fraction
      Dim result As Fraction = Nothing

      If Me.txtWhl.Text = String.Empty Then Me.txtWhl.Text = 0
      result = New Fraction(0, 0, CInt(Me.txtWhl.Text.Trim))

      Return result
   End Function

   Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      ' Validation runs only on OK; a failed check cancels the close and leaves the dialog open.
      If Me.DialogResult = Windows.Forms.DialogResult.OK Then
         'NOTICE:  when cancel, valid edits are not required
         If IsValidEdit() = False Then e.Cancel = True
      End If
   End Sub
#End Region

End Class
End Namespace
