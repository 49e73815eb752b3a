' Dialog with two numeric text boxes for editing a counting pattern. Keystrokes are filtered to
' digits, control keys and minus signs, and closing with OK is blocked until both boxes parse as
' integers.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items

Namespace Numeration
Public Class CountingPatternsEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Selects all of TextBox1 on activation so typing replaces the current value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Control characters pass so Backspace keeps working. Minus is accepted at any position, so
    ''' text like 5-3 can be typed, and IsValidEdit then rejects it on close.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Const yes As Boolean = True
        If Char.IsNumber(e.KeyChar) = yes Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = yes Then
            e.Handled = False
        ElseIf e.KeyChar = "-" Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Only OK closes are checked, so Cancel always closes; setting e.Cancel keeps the dialog open
    ''' for correction.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        Else
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only whether the trimmed text parses is checked, and the parsed number is discarded. The
    ''' first box that fails gets focus with the caret at its start.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        Dim answerNumber As Integer
 
        If Not Integer.TryParse(TextBox1.Text.Trim, answerNumber) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If

        If Not Integer.TryParse(TextBox2.Text.Trim, answerNumber) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 0
            TextBox2.Focus()
            Return False
        End If

        Return True

    End Function


End Class
End Namespace
