' Fills two list views with document thumbnails when the form loads: one from a templates folder
' under the application startup path and one from a Quick Documents folder under a documents path
' taken from GlobalSettings. Each .mrd file is opened as XML. A file is dropped if it cannot be
' opened or parsed, or if its Info block gives a major version below 2. Otherwise its image comes
' from the base64 text under the Thumbnail element. Each list item shows the file name without its
' extension and keeps the full path in its Tag. Files that yield no image get no item.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio.Math

Public Class QuickDocGallery
#Region "Form Events"
    Private Sub QuickDocGallery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The two loaders are independent, and each one quietly exits if its folder is missing, so
        ' one list can be filled while the other stays empty.
        GetDefaultDocTemplates()
        GetUserDocTemplates()
    End Sub
#End Region
#Region "Helper functions"
    Private Sub GetDefaultDocTemplates()
        Dim templates() As FileInfo
        Dim count As Integer
        Dim templateDir As String = Application.StartupPath & "\templates"
        If Not Directory.Exists(templateDir) Then
            Exit Sub
        End If
        lstvwStandardDocs.Items.Clear()

        Dim thumbs As DirectoryInfo = New DirectoryInfo(templateDir)
        Try
            ' If listing the folder raises any of the exceptions caught below, the loader exits
            ' after the list has already been cleared, leaving it empty.
            templates = thumbs.GetFiles("*.mrd")
        Catch ex As System.Security.SecurityException
            Exit Sub
        Catch ex As ArgumentNullException
            Exit Sub
        Catch ex As System.IO.DirectoryNotFoundException
            Exit Sub
        End Try

        lstvwStandardDocs.LargeImageList = imglstStandardDocs

        For Each template As FileInfo In templates
            Dim image As Image = GetThumbnailFromFile(template.FullName)
            If Not image Is Nothing Then
                imglstStandardDocs.Images.Add(image)
                Dim item As ListViewItem = New ListViewItem()
                item.Text = Path.GetFileNameWithoutExtension(template.Name)
                item.Tag = template.FullName
                ' count goes up only when an image is added, so ImageIndex follows the image
                ' positions added in this call; if file A has no thumbnail and file B does, B gets
                ' index 0.
                item.ImageIndex = count
                lstvwStandardDocs.Items.Add(item)
                count += 1
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub GetUserDocTemplates()
        Dim templates() As FileInfo
        Dim count As Integer
        ' Same steps as the standard loader, but it fills the personal list and its own image
        ' list.
        Dim docDir As String = GlobalSettings.AcquireValriTecDocumentsPath() & "\Quick Documents"
        If Not Directory.Exists(docDir) Then
            Exit Sub
        End If
        lstvwMyDocs.Items.Clear()

        Dim myDocs As DirectoryInfo = New DirectoryInfo(docDir)
        Try
            templates = myDocs.GetFiles("*.mrd")
        Catch ex As System.Security.SecurityException
            Exit Sub
        Catch ex As ArgumentNullException
            Exit Sub
        Catch ex As System.IO.DirectoryNotFoundException
            Exit Sub
        End Try
        lstvwMyDocs.LargeImageList = imglstMyDocs

        For Each template As FileInfo In templates
            Dim image As Image = GetThumbnailFromFile(template.FullName)
            If Not image Is Nothing Then
                imglstMyDocs.Images.Add(image)
                Dim item As ListViewItem = New ListViewItem()
                item.Text = Path.GetFileNameWithoutExtension(template.Name)
                item.Tag = template.FullName
                item.ImageIndex = count
                lstvwMyDocs.Items.Add(item)
                count += 1
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub

    Private Shared Function GetThumbnailFromFile(ByVal filePath As String) As Image
        Dim xmlDocument As XmlDocument = New XmlDocument()
        ' With no resolver set, Load does not fetch external resources that a document refers to,
        ' such as a DTD.
        xmlDocument.XmlResolver = Nothing
        Dim thumbnail As Image = Nothing
        Dim fileStream As FileStream

        Try
            ' FileShare.None stops other openers while the file is read; any open failure listed
            ' below returns Nothing, so the caller just skips that file.
            fileStream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch ex As ArgumentNullException
            Return Nothing
        Catch ex As ArgumentOutOfRangeException
            Return Nothing
        Catch ex As ArgumentException
            Return Nothing
        Catch ex As UnauthorizedAccessException
            Return Nothing
        Catch ex As NotSupportedException
            Return Nothing
        Catch ex As DirectoryNotFoundException
            Return Nothing
        Catch ex As PathTooLongException
            Return Nothing
        Catch ex As FileNotFoundException
            Return Nothing
        Catch ex As IOException
            Return Nothing
        End Try

        Try
            ' A malformed file closes its stream and is skipped; other exceptions from Load are
            ' not caught here.
            xmlDocument.Load(fileStream)
        Catch ex As XmlException
            fileStream.Close()
            Return Nothing
        End Try

        Dim myXmlNavigator As XPathNavigator = xmlDocument.CreateNavigator
        Dim myXmlIterator As XPathNodeIterator

        'Application Info
        myXmlIterator = myXmlNavigator.SelectDescendants("Info", "http://www.zallalor.com", True)
        ' Only the first Info element is used, and the iterator is replaced by that element's
        ' child elements. If there is no Info element, or it has no child elements, Count is 0 and
        ' the version check is skipped, so the file is not rejected.
        If myXmlIterator.MoveNext() Then myXmlIterator = myXmlIterator.Current.SelectChildren(XPathNodeType.Element)
        If myXmlIterator.Count > 0 Then
            If Not ReadApplicationInfo(myXmlIterator) Then
                fileStream.Close()
                Return Nothing
            End If
        End If

        'Thumbnail
        myXmlIterator = myXmlNavigator.SelectDescendants("Thumbnail", "http://www.zallalor.com", True)
        If myXmlIterator.MoveNext() Then myXmlIterator = myXmlIterator.Current.SelectChildren(XPathNodeType.Element)
        If myXmlIterator.Count > 0 Then
            ' Every child element of the first Thumbnail element is decoded in turn, and the last
            ' one decoded becomes the result; a file with no such children returns Nothing.
            While myXmlIterator.MoveNext()
                thumbnail = Properties.XmlUtilities.ImageFromBase64String(myXmlIterator.Current.Value)
            End While
        End If

        ' The stream is closed on each normal return path before the image is handed back.
        fileStream.Close()
        Return thumbnail
    End Function

    ''' <summary>
    ''' The number compared is the value of versionMajor; the other cases read nothing. If that
    ''' element is absent, the value stays 0 and the file is rejected. For example, 1 returns False
    ''' and 2 returns True.
    ''' </summary>
    Private Shared Function ReadApplicationInfo(ByVal iterator As XPathNodeIterator) As Boolean
        Dim thumbnailMajorVersion As Integer
        While iterator.MoveNext
            Select Case iterator.Current.Name
                Case "application"
                Case "versionMajor"
                    ' If versionMajor appears more than once, the last value read is the one
                    ' compared.
                    thumbnailMajorVersion = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                Case "versionMinor"
                Case "versionBuild"
                Case "versionRevision"
            End Select
        End While
        If thumbnailMajorVersion < 2 Then Return False
        Return True
    End Function
#End Region
End Class
