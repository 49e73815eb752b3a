''' <summary>
''' Closes this window whenever the ButtonClose button raises its Click event.
''' </summary>
Public Class BigPicture

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub
End Class
