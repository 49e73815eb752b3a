' A modal dialog for editing the two mixed-number operands of an addition exercise. The caller
' runs Setup to fill six text boxes from a FractionGroup, shows the dialog, and after an OK result
' calls AcquireEditedValues to build a new group from the boxes. Closing with OK is refused until
' IsValidEdit accepts every numerator and denominator box.
Imports ZallaLor.MathResourceStudio.Fractions

Public Class FractionsAdditionEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Runs on every activation, putting focus on the first whole-number box with its text selected
    ''' so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.txtWhl1.Focus()
        Me.txtWhl1.SelectionStart = 0
        Me.txtWhl1.SelectionLength = Me.txtWhl1.Text.Length
    End Sub

    ''' <summary>
    ''' Reads only the first two fractions; a zero whole number shows as a blank box, so whole 0
    ''' with 3/4 fills the boxes with blank, 3 and 4.
    ''' </summary>
    Public Sub Setup(ByVal fractionValueGroup As FractionGroup)
        If fractionValueGroup.Fractions.Item(0).WholeNumber = 0 Then
            Me.txtWhl1.Text = String.Empty
        Else
            Me.txtWhl1.Text = fractionValueGroup.Fractions.Item(0).WholeNumber
        End If
        Me.txtNum1.Text = fractionValueGroup.Fractions.Item(0).Numerator
        Me.txtDen1.Text = fractionValueGroup.Fractions.Item(0).Denominator
        If fractionValueGroup.Fractions.Item(1).WholeNumber = 0 Then
            Me.txtWhl2.Text = String.Empty
        Else
            Me.txtWhl2.Text = fractionValueGroup.Fractions.Item(1).WholeNumber
        End If
        Me.txtNum2.Text = fractionValueGroup.Fractions.Item(1).Numerator
        Me.txtDen2.Text = fractionValueGroup.Fractions.Item(1).Denominator
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtNum2.KeyPress, txtDen1.KeyPress, txtDen2.KeyPress, txtWhl1.KeyPress, txtWhl2.KeyPress
        Select Case True
            Case Char.IsNumber(e.KeyChar) = True 'if the key is a number, process normally
                e.Handled = False
            Case Char.IsControl(e.KeyChar) = True 'allow backspace and other control keys
                e.Handled = False
            Case Else 'ignore if other
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim nonIntegerBox As TextBox = Math.Utilities.FindNonIntegerBox(txtWhl1, txtNum1, txtDen1, txtWhl2, txtNum2, txtDen2)
        If nonIntegerBox IsNot Nothing Then
            InvalidMessage(nonIntegerBox)
            Return False
        End If
        'First let's check for a number
        If Me.txtNum1.Text = "" OrElse Me.txtNum1.Text = 0 Then
            InvalidMessage(Me.txtNum1)
            Return False
        End If

        ' OrElse catches an empty box before the numeric comparison converts its text;
        ' whole-number boxes get no zero check.
        If Me.txtDen1.Text = "" OrElse Me.txtDen1.Text = 0 Then
            InvalidMessage(Me.txtDen1)
            Return False
        End If


        If Me.txtNum2.Text = "" OrElse Me.txtNum2.Text = 0 Then
            InvalidMessage(Me.txtNum2)
            Return False
        End If

        If Me.txtDen2.Text = "" OrElse Me.txtDen2.Text = 0 Then
            InvalidMessage(Me.txtDen2)
            Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' Shared because it uses only the box it is given; selecting that box's text and focusing it
    ''' lets the user retype the rejected value.
    ''' </summary>
    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As FractionGroup
        Dim tmpGroup As New FractionGroup
        Dim tmpFraction As Fraction

        ' CInt cannot convert an empty string, so blank whole-number boxes are set to 0 first and
        ' keep showing 0 afterwards.
        If Me.txtWhl1.Text = String.Empty Then
            Me.txtWhl1.Text = 0
        End If
        If Me.txtWhl2.Text = String.Empty Then
            Me.txtWhl2.Text = 0
        End If


        ' Arguments run numerator, denominator, whole number: a blank whole box with 1 and 2 gives
        ' New Fraction(1, 2, 0).
        tmpFraction = New Fraction(CInt(Me.txtNum1.Text), CInt(Me.txtDen1.Text), CInt(Me.txtWhl1.Text))
        tmpGroup.Fractions.Add(tmpFraction)
        tmpFraction = New Fraction(CInt(Me.txtNum2.Text), CInt(Me.txtDen2.Text), CInt(Me.txtWhl2.Text))
        tmpGroup.Fractions.Add(tmpFraction)

        Return tmpGroup
    End Function

    ''' <summary>
    ''' Cancelling keeps the dialog open, so ShowDialog returns OK only after IsValidEdit passes;
    ''' other results close without validation.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Me.IsValidEdit Then
            Else
                e.Cancel = True
            End If
        End If
    End Sub
End Class
