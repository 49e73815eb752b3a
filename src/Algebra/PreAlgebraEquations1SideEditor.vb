' Provides a dialog with two text boxes for editing an exercise's numbers. Key presses are limited
' to digits, decimal separators and control keys. When the dialog closes with OK, both boxes must
' parse as Decimal, otherwise a message is shown and closing is cancelled.
Option Explicit On 

Imports ZallaLor.MathResourceStudio.Math.Utilities

Namespace Algebra

    Public Class PreAlgebraEquations1SideEditor : Inherits Form
#Region "********** METHODS **********"

#Region "Pre-Algebra Equations (One Side) Editor Methods"

#Region "New"

        Public Sub New()
            MyBase.New()

            'The InitializeComponent() call is required for Windows Forms designer support.
            Me.InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
        End Sub

#End Region
#Region "Form Handling"

        ''' <summary>
        ''' Focuses the first box and selects all its text, so typing replaces the current value.
        ''' </summary>
        Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
            Me.TextBox1.Focus()
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
        End Sub

        ''' <summary>
        ''' Non-matching keys are swallowed by setting Handled. Control characters pass through so
        ''' that Backspace and clipboard shortcuts still work.
        ''' </summary>
        Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
            If Char.IsNumber(e.KeyChar) = True Then
                e.Handled = False
            ElseIf IsDecimalSeparator(e.KeyChar) = True Then
                e.Handled = False
            ElseIf Char.IsControl(e.KeyChar) = True Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Stops at the first box that fails to parse and selects its text so it can be retyped.
        ''' SelectionLength 20 is limited to the text's actual length.
        ''' </summary>
        Private Function IsValidEdit() As Boolean
            Dim d As Decimal

            If Decimal.TryParse(Me.TextBox1.Text, d) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBox1.SelectionStart = 0
                Me.TextBox1.SelectionLength = 20
                Me.TextBox1.Focus()
                Return False
            End If

            If Decimal.TryParse(Me.TextBox2.Text, d) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBox2.SelectionStart = 0
                Me.TextBox2.SelectionLength = 20
                Me.TextBox2.Focus()
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Only an OK result is validated, so Cancel always closes the dialog without checking the
        ''' boxes.
        ''' </summary>
        Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
            If Me.DialogResult = DialogResult.OK Then
                If IsValidEdit() = False Then
                    e.Cancel = True
                End If
            End If
        End Sub

#End Region

#End Region
#End Region

    End Class

End Namespace
