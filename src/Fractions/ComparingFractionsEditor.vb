' A modal dialog for editing the two mixed numbers that the exercise compares. Setup fills six
' text boxes from the first two fractions of a group, and the key filter lets only digits and
' control keys into them. When the dialog closes with OK, the boxes are validated; if any fails,
' the close is cancelled and that box gets focus. After a successful close, the caller reads
' AcquireEditedValues, which builds a new group in the same order: fraction one, then fraction
' two.
Namespace Fractions
Public Class ComparingFractionsEditor

    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each time the dialog becomes active, focus goes to the first whole-number box with its whole
    ''' text selected, so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length

    End Sub

    Public Sub Setup(ByVal fractionValueGroup As FractionGroup)

        ' A zero whole number is shown as an empty box, and AcquireEditedValues turns an empty box
        ' back into 0, so a round trip keeps the value.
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

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtNum2.KeyPress, txtDen2.KeyPress, txtDen1.KeyPress, txtWhl2.KeyPress, txtWhl1.KeyPress

        Dim goodKey As Boolean = True
        ' Select Case on True runs the first Case whose expression is True: digits and control
        ' keys such as Backspace pass through, and any other key is swallowed by setting Handled.
        Select Case goodKey
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' The boxes are checked in screen order and the check stops at the first failure, so the
    ''' message and the focus point at one box only.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        ' An empty whole-number box is allowed, because it stands for zero.
        Dim nonIntegerBox As TextBox = Math.Utilities.FindNonIntegerBox(txtWhl1, txtWhl2)
        If nonIntegerBox IsNot Nothing Then
            InvalidMessage(nonIntegerBox)
            Return False
        End If

        If Not IsValidInteger(txtNum1.Text) Then
            InvalidMessage(txtNum1)
            Return False
        End If

        If Not IsValidInteger(txtDen1.Text) Then
            InvalidMessage(txtDen1)
            Return False
        End If

        If Not IsValidInteger(txtNum2.Text) Then
            InvalidMessage(txtNum2)
            Return False
        End If

        If Not IsValidInteger(txtDen2.Text) Then
            InvalidMessage(txtDen2)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Passes only text that parses as an Integer and is not zero, so "3" passes while "0" and
    ''' empty text fail; numerators and denominators therefore cannot be left blank.
    ''' </summary>
    Private Shared Function IsValidInteger(ByVal text As String) As Boolean

        Dim value As Integer
        Return Integer.TryParse(text, value) AndAlso value <> 0

    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)

        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        ' The box is focused with its text selected from the start, so the user can retype the
        ' rejected value at once.
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()

    End Sub

    Public Function AcquireEditedValues() As FractionGroup

        Dim myFractionGroup As New FractionGroup

        Dim myFraction As Fraction
        ' An empty whole-number box is written back as 0 before conversion, because CInt throws on
        ' empty text.
        If txtWhl1.Text = String.Empty Then
            txtWhl1.Text = CStr(0)
        End If
        If txtWhl2.Text = String.Empty Then
            txtWhl2.Text = CStr(0)
        End If
        myFraction = New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))
        myFractionGroup.Fractions.Add(myFraction)
        myFraction = New Fraction(CInt(txtNum2.Text), CInt(txtDen2.Text), CInt(txtWhl2.Text))
        myFractionGroup.Fractions.Add(myFraction)

        Return myFractionGroup

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Validation runs only when the dialog closes with OK, so Cancel closes it without checks;
        ' setting Cancel keeps the dialog open on the box that InvalidMessage focused.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not Me.IsValidEdit() Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
End Namespace
