''' <summary>
''' Keeps several count text boxes to digit-only entry and restores an empty or zero box to 1 when
''' it loses focus. The key filter stops bad typing, and the focus-loss check covers boxes that were
''' cleared.
''' </summary>
Public Class FormTesting

    Private Sub FormTesting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBoxSetDelay.SelectedIndex = 0
    End Sub

    Private Sub TextBoxDesignElements_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxDesignElements.KeyDown

    End Sub

    Private Sub TextBoxDesignElements_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxGenerateAll.KeyPress, TextBoxDocuments.KeyPress, TextBoxSections.KeyPress, TextBoxDesignElements.KeyPress, TextBoxExerciseSets.KeyPress
        Select Case True
            ' Char.IsNumber also accepts non-ASCII numeric characters such as superscript digits,
            ' not just 0 to 9.
            Case Char.IsNumber(e.KeyChar) 'is numberic key
                e.Handled = False
            ' Control characters such as backspace must pass, or the box could not be edited.
            Case Char.IsControl(e.KeyChar) 'is backspace to delete
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBoxDesignElements_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxGenerateAll.LostFocus, TextBoxDocuments.LostFocus, TextBoxSections.LostFocus, TextBoxDesignElements.LostFocus, TextBoxExerciseSets.LostFocus
        ''if box is empty or zero, make it 1
        Dim textBox As TextBox = CType(sender, TextBox)
        ' Only the exact text "0" counts as zero, so "00" stays as typed.
        If textBox.Text = String.Empty Or textBox.Text = CStr(0) Then
            textBox.Text = CStr(1)
        End If
    End Sub
End Class
