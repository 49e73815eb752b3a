Imports System.IO

Namespace Dialogs
''' <summary>
''' Picks a picture: one of the clipart files in ApplicationSettings.ClipartFolder, or any picture
''' file the user browses to. SelectedImage is the picture shown in the preview; the caller sets
''' it before ShowDialog and reads it back after OK.
''' </summary>
Public Class FormPictureEditor

    Private Shared ReadOnly s_imagePatterns As String() = {"*.bmp", "*.gif", "*.jpg", "*.jpeg", "*.png", "*.wmf", "*.emf"}

    Private _selectedImage As Image

    Public Property SelectedImage() As Image
        Get
            Return _selectedImage
        End Get
        Set(ByVal value As Image)
            _selectedImage = value
            PictureBoxPreview.Image = value
        End Set
    End Property

    Private Sub FormPictureEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        LoadClipart()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' A missing clipart folder leaves the list empty; Browse still works. Files that are not
    ''' readable pictures are left out.
    ''' </summary>
    Private Sub LoadClipart()
        Dim folderPath As String = ApplicationSettings.ClipartFolder
        If folderPath = String.Empty OrElse Not Directory.Exists(folderPath) Then Exit Sub

        Dim files As New List(Of String)
        Try
            For Each pattern As String In s_imagePatterns
                files.AddRange(Directory.GetFiles(folderPath, pattern))
            Next
        Catch ex As UnauthorizedAccessException
            Exit Sub
        Catch ex As IOException
            Exit Sub
        End Try
        files.Sort(StringComparer.OrdinalIgnoreCase)

        ListViewClipart.BeginUpdate()
        For Each filePath As String In files
            Dim thumbnail As Image = LoadImage(filePath)
            If thumbnail Is Nothing Then Continue For
            ImageListClipart.Images.Add(thumbnail)
            Dim item As New ListViewItem(Path.GetFileNameWithoutExtension(filePath))
            item.Tag = filePath
            item.ImageIndex = ImageListClipart.Images.Count - 1
            ListViewClipart.Items.Add(item)
        Next
        ListViewClipart.EndUpdate()
    End Sub

    Private Sub ListViewClipart_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewClipart.SelectedIndexChanged
        If ListViewClipart.SelectedItems.Count = 0 Then Exit Sub
        Dim picture As Image = LoadImage(CStr(ListViewClipart.SelectedItems(0).Tag))
        If picture IsNot Nothing Then SelectedImage = picture
    End Sub

    ''' <summary>
    ''' Double-clicking a clipart picture picks it and closes the dialog.
    ''' </summary>
    Private Sub ListViewClipart_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewClipart.ItemActivate
        If SelectedImage Is Nothing Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBrowse.Click
        Using dialog As New OpenFileDialog
            dialog.Filter = "Pictures|" & String.Join(";", s_imagePatterns) & "|All files (*.*)|*.*"
            If Directory.Exists(ApplicationSettings.ClipartFolder) Then dialog.InitialDirectory = ApplicationSettings.ClipartFolder
            If dialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
            Dim picture As Image = LoadImage(dialog.FileName)
            If picture Is Nothing Then
                Utilities.ShowWarningMessage("The file " & dialog.FileName & " is not a picture that can be opened.")
            Else
                SelectedImage = picture
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Reads the picture into memory and closes the file, so the file is not kept locked while
    ''' the picture is in the document. Returns Nothing when the file cannot be read as a picture.
    ''' </summary>
    Private Shared Function LoadImage(ByVal filePath As String) As Image
        Try
            Using stream As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                Using picture As Image = Image.FromStream(stream)
                    Return New Bitmap(picture)
                End Using
            End Using
        Catch ex As ArgumentException
            Return Nothing
        Catch ex As OutOfMemoryException
            ' GDI+ reports a file it cannot decode this way.
            Return Nothing
        Catch ex As UnauthorizedAccessException
            Return Nothing
        Catch ex As IOException
            Return Nothing
        End Try
    End Function

End Class
End Namespace
