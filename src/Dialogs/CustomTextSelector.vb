Namespace Dialogs
''' <summary>
''' Picks another entry of the custom text file for a custom text element. txtSelection holds
''' the text; the caller fills it before ShowDialog and reads it back after OK. It can also be
''' typed in.
''' </summary>
Public Class CustomTextSelector

    ''' <summary>
    ''' Lists every entry of the custom text file, and selects the one the element shows now if
    ''' it is there. A missing or unreadable file leaves the list empty.
    ''' </summary>
    Private Sub CustomTextSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim currentText As String = txtSelection.Text
        Dim customTextCollection As ArrayList = Properties.XmlUtilities.GetCustomTextCollection(GlobalSettings.AcquireCustomTextFilePath())
        If customTextCollection Is Nothing Then Exit Sub

        For Each customText As String In customTextCollection
            ListBoxEntries.Items.Add(customText)
        Next
        ListBoxEntries.SelectedItem = currentText
    End Sub

    Private Sub ListBoxEntries_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxEntries.SelectedIndexChanged
        If ListBoxEntries.SelectedIndex < 0 Then Exit Sub
        txtSelection.Text = CStr(ListBoxEntries.SelectedItem)
    End Sub

    Private Sub ListBoxEntries_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxEntries.DoubleClick
        If ListBoxEntries.SelectedIndex < 0 Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
