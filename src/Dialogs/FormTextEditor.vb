Namespace Dialogs
''' <summary>
''' Edits the text of a title or a text block. MyText is the text in the box; the caller sets it
''' before ShowDialog and reads it back after OK.
''' </summary>
Public Class FormTextEditor

    Public Property MyText() As String
        Get
            ' Lines are handed back with vbCrLf; under Mono the box gives bare line feeds.
            Return TextBoxText.Text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        End Get
        Set(ByVal value As String)
            TextBoxText.Text = value
            ' The whole text starts selected, so typing replaces it.
            TextBoxText.SelectAll()
        End Set
    End Property

End Class
End Namespace
