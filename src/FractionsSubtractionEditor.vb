''' <summary>
''' A dialog for changing one subtraction exercise's two fractions, each entered as a whole number,
''' numerator and denominator. Setup fills the six boxes from a FractionGroup, and key presses let
''' only numeric and control characters through. Closing with OK runs IsValidEdit and cancels the
''' close at the first invalid box. After the dialog returns OK, the caller reads the result with
''' AcquireEditedValues, which relies on that validation having passed.
''' </summary>
Public Class FractionsSubtractionEditor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#Region " Primary Form Code "
    ''' <summary>
    ''' Focuses the first whole-number box with its text selected, so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.txtWhl1.Focus()
        Me.txtWhl1.SelectionStart = 0
        Me.txtWhl1.SelectionLength = Me.txtWhl1.Text.Length

    End Sub

    Public Sub Setup(ByVal fractionValueGroup As Fractions.FractionGroup)

        ' A whole number of 0 is shown as an empty box, and AcquireEditedValues turns an empty box
        ' back into 0. The group must hold at least two fractions.
        If fractionValueGroup.Fractions.Item(0).WholeNumber = 0 Then
            Me.txtWhl1.Text = String.Empty
        Else
            Me.txtWhl1.Text = CStr(fractionValueGroup.Fractions.Item(0).WholeNumber)
        End If

        Me.txtNum1.Text = CStr(fractionValueGroup.Fractions.Item(0).Numerator)
        Me.txtDen1.Text = CStr(fractionValueGroup.Fractions.Item(0).Denominator)

        If fractionValueGroup.Fractions.Item(1).WholeNumber = 0 Then
            Me.txtWhl2.Text = String.Empty
        Else
            Me.txtWhl2.Text = CStr(fractionValueGroup.Fractions.Item(1).WholeNumber)
        End If

        Me.txtNum2.Text = CStr(fractionValueGroup.Fractions.Item(1).Numerator)
        Me.txtDen2.Text = CStr(fractionValueGroup.Fractions.Item(1).Denominator)

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, _
        txtDen1.KeyPress, _
        txtNum2.KeyPress, _
        txtDen2.KeyPress, _
        txtWhl1.KeyPress, _
        txtWhl2.KeyPress

        Dim acceptDigit As Boolean = True

        ' Comparing with True accepts Char.IsNumber characters, which include other Unicode
        ' numerals, and control keys such as Backspace. A minus sign or a decimal point is
        ' swallowed.
        If acceptDigit = Char.IsNumber(e.KeyChar) Then
            e.Handled = False

        ElseIf acceptDigit = Char.IsControl(e.KeyChar) Then
            e.Handled = False

        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Boxes are checked in order: numerator 1, denominator 1, numerator 2, denominator 2, then the
    ''' whole numbers. The first failure shows the message, focuses that box and stops.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        If Not IsPositiveInteger(Me.txtNum1.Text) Then
            InvalidMessage(Me.txtNum1)
            Return False
        End If

        If Not IsPositiveInteger(Me.txtDen1.Text) Then
            InvalidMessage(Me.txtDen1)
            Return False
        End If

        If Not IsPositiveInteger(Me.txtNum2.Text) Then
            InvalidMessage(Me.txtNum2)
            Return False
        End If

        If Not IsPositiveInteger(Me.txtDen2.Text) Then
            InvalidMessage(Me.txtDen2)
            Return False
        End If

        Dim nonIntegerBox As TextBox = Math.Utilities.FindNonIntegerBox(Me.txtWhl1, Me.txtWhl2)
        If nonIntegerBox IsNot Nothing Then
            InvalidMessage(nonIntegerBox)
            Return False
        End If

        Return True
    End Function

    Private Shared Function IsPositiveInteger(ByVal text As String) As Boolean
        Dim value As Integer
        ' Empty text, overflow and 0 all fail, so a numerator or denominator of "0" is rejected.
        Return Integer.TryParse(text, value) AndAlso value > 0
    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fractions.FractionGroup
        Dim frac As Fractions.Fraction
        Dim nfg As New Fractions.FractionGroup

        ' Empty whole-number boxes are first written back as 0, because CInt of an empty string
        ' throws.
        If Me.txtWhl1.Text = String.Empty Then Me.txtWhl1.Text = CStr(0)
        If Me.txtWhl2.Text = String.Empty Then Me.txtWhl2.Text = CStr(0)

        frac = New Fractions.Fraction(CInt(Me.txtNum1.Text), CInt(Me.txtDen1.Text), CInt(Me.txtWhl1.Text))
        nfg.Fractions.Add(frac)
        frac = New Fractions.Fraction(CInt(Me.txtNum2.Text), CInt(Me.txtDen2.Text), CInt(Me.txtWhl2.Text))
        nfg.Fractions.Add(frac)

        Return nfg

    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a close with OK is validated; cancelling the close keeps the dialog open with the
        ' bad box focused.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
#End Region

End Class
