' Dialog for editing one fraction: Setup loads the numerator and denominator into two text boxes,
' key filtering limits typing to digits, and closing with OK runs IsValidEdit, which cancels the
' close until both values are acceptable. AcquireEditedValues then builds the fraction from the
' boxes with a whole part of 0.
Imports ZallaLor.MathResourceStudio.Math
Imports System.Windows.Forms

Namespace Fractions

Public Class EquivalentFractionsEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Focuses and selects the numerator so typing replaces it straight away.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtNum1.Focus()
        txtNum1.SelectionStart = 0
        txtNum1.SelectionLength = txtNum1.Text.Length
    End Sub

    Public Sub Setup(ByVal fraction As Fraction)

        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

        txtNum1.Text = fraction.Numerator
        txtDen1.Text = fraction.Denominator

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtDen1.KeyPress

        ' Setting Handled drops the key, so only digits and control keys such as Backspace reach
        ' the boxes.
        e.Handled = Not (Char.IsControl(e.KeyChar) OrElse (e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c))

    End Sub

    Private Function IsValidEdit() As Boolean

        Dim nonIntegerBox As TextBox = Math.Utilities.FindNonIntegerBox(txtNum1, txtDen1)
        If nonIntegerBox IsNot Nothing Then
            InvalidMessage(nonIntegerBox)
            Return False
        End If

        ' The numerator must be non-empty and must not be the single character 0.
        If txtNum1.Text = "" Or txtNum1.Text = CStr(0) Then
            InvalidMessage(txtNum1)
            Return False
        End If

        ' Leading zeros are stripped first, so an empty, "0" or "000" denominator is rejected
        ' while "010" passes.
        If txtDen1.Text.TrimStart("0"c) = "" Then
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

        Return New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), 0)

    End Function

    ''' <summary>
    ''' Only an OK result is checked; any other result closes without validation, and a failed check
    ''' sets e.Cancel to keep the dialog open.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing

        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class

End Namespace
