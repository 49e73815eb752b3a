' Shows design-object files (*.dsg) from two folders as thumbnail galleries: a default set beside
' the application and a custom set under the documents path. The chosen file's path is returned
' through FilePath, with DialogResult OK. Each file is opened as XML and its Info block is
' checked; files whose version is 4.0 with a build below 2 are rejected. The Thumbnail element is
' decoded into the image shown for the file, and a file that fails any step is left out of its
' gallery. Adding or deleting through the options menu rebuilds only the custom gallery.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Math.Utilities

Public Class FormDesignGallery

    ''' <summary>
    ''' Stays empty until an Insert or double-click sets it, so callers should read it only after
    ''' the dialog returns OK.
    ''' </summary>
    Private _filePath As String = String.Empty

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            _filePath = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the default gallery first, then the custom one, with a wait cursor shown for the whole
    ''' scan.
    ''' </summary>
    Private Sub FormDesignGallery_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Cursor = Cursors.WaitCursor

        GetDefaultDesignObjects()
        GetCustomDesignObjects()

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub GetDefaultDesignObjects()

        Dim count As Integer

        Dim folderPath As String = Application.StartupPath & "\Design Objects"

        ' With no folder, the method returns before clearing, so the list is left as it was.
        If Not Directory.Exists(folderPath) Then
            Exit Sub
        End If

        ListView1.Items.Clear()

        Dim di As New System.IO.DirectoryInfo(folderPath)
        Dim fiArr As IO.FileInfo() = Nothing
        Dim fri As IO.FileInfo

        Dim thumbnail As Image
        Dim item As ListViewItem

        ' For these three exceptions the list stays cleared and empty; any other exception from
        ' GetFiles reaches the caller.
        Try
            fiArr = di.GetFiles("*.dsg")
        Catch securityException As System.Security.SecurityException
            Exit Sub
        Catch argumentNullException As System.ArgumentNullException
            Exit Sub
        Catch directoryNotFoundException As System.IO.DirectoryNotFoundException
            Exit Sub
        End Try

        ListView1.LargeImageList = ImageListThumbNailsDefault

        ' count advances only for files that gave a thumbnail. For example, with three files where
        ' the second has none, the first gets ImageIndex 0 and the third gets 1.
        For Each fri In fiArr

            thumbnail = GetThumbnailFromFile(fri.FullName)

            If Not thumbnail Is Nothing Then

                ImageListThumbNailsDefault.Images.Add(thumbnail)

                item = New ListViewItem
                item.Text = Path.GetFileNameWithoutExtension(fri.Name)
                item.Tag = fri.FullName
                item.ImageIndex = count

                ListView1.Items.Add(item)

                count += 1

            End If

        Next

        ' Preselecting the first item lets Insert work without a click first.
        If ListView1.Items.Count > 0 Then
            ListView1.Items(0).Selected = True
        End If

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub GetCustomDesignObjects()

        Dim count As Integer

        Dim folderPath As String = GlobalSettings.AcquireValriTecDocumentsPath & "\Design Objects"

        If Not Directory.Exists(folderPath) Then
            Exit Sub
        End If

        ListView2.Items.Clear()
        ' The image list is cleared too, because this method runs again after every add or delete,
        ' so each pass numbers its images from 0.
        ImageListThumbnailsCustom.Images.Clear()

        Dim di As New System.IO.DirectoryInfo(folderPath)
        Dim fiArr As IO.FileInfo() = Nothing
        Dim fri As IO.FileInfo

        Dim thumbnail As Image
        Dim item As ListViewItem

        Try
            fiArr = di.GetFiles("*.dsg")
        Catch securityException As System.Security.SecurityException
            Exit Sub
        Catch argumentNullException As System.ArgumentNullException
            Exit Sub
        Catch directoryNotFoundException As System.IO.DirectoryNotFoundException
            Exit Sub
        End Try

        ListView2.LargeImageList = ImageListThumbnailsCustom

        For Each fri In fiArr
            thumbnail = GetThumbnailFromFile(fri.FullName)

            If Not thumbnail Is Nothing Then

                ImageListThumbnailsCustom.Images.Add(thumbnail)

                item = New ListViewItem
                item.Text = Path.GetFileNameWithoutExtension(fri.Name)
                item.Tag = fri.FullName
                item.ImageIndex = count

                ListView2.Items.Add(item)

                count += 1

            End If

        Next

        If ListView2.Items.Count > 0 Then
            ListView2.Items(0).Selected = True
        End If

        ' Delete is enabled only when the custom gallery has an item to remove.
        If ListView2.Items.Count < 1 Then
            ToolStripMenuItemDelete.Enabled = False
        Else
            ToolStripMenuItemDelete.Enabled = True
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns Nothing when the file cannot be opened, is not well-formed XML or fails the version
    ''' check. Otherwise it returns the image decoded from the Thumbnail element, or Nothing if that
    ''' element is absent or has no element children.
    ''' </summary>
    Private Shared Function GetThumbnailFromFile(ByVal sourcePath As String) As Image

        Dim xmlDoc As New XmlDocument
        ' With no resolver, external DTDs and entities are not fetched while loading.
        xmlDoc.XmlResolver = Nothing

        Dim result As Image = Nothing


        '
        ' FileMode.Open: specifies that the operating system should open an existing file. 
        ' The ability to open the file will depend on the value specified by the FileAccess enumeration. 
        '
        ' FileAccess.Read:  Indicates read access to the file. 
        ' Data can be read from the file. 
        ' Combine with Write for read/write access.
        '
        ' FileShare.None: Declines sharing of the current file. 
        ' Any request to open the file (by this process or another process) will fail until the file is closed.
        '
        Dim stream As FileStream

        ' Any of these open failures returns Nothing, and the caller then skips the file.
        Try
            stream = File.Open(sourcePath, FileMode.Open, FileAccess.Read, FileShare.None)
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
            xmlDoc.Load(stream)
        Catch xe As XmlException
            ' The stream is closed here because the normal close further down is not reached on
            ' this path.
            stream.Close()
            Return Nothing
        End Try

        Dim nav As XPathNavigator = xmlDoc.CreateNavigator
        Dim xi As XPathNodeIterator

        ' Only the first Info element in the zallalor namespace is used; passing True lets the
        ' root itself match.
        xi = nav.SelectDescendants("Info", "http://www.zallalor.com", True)

        ' If no Info is found, xi stays the empty descendant iterator, its Count is 0 and the
        ' version check is skipped, so such a file is accepted.
        If xi.MoveNext() Then xi = xi.Current.SelectChildren(XPathNodeType.Element)

        If xi.Count > 0 Then

            If Not ReadApplicationInfo(xi) Then
                stream.Close()
                Return Nothing
            End If

        End If

        xi = nav.SelectDescendants("Thumbnail", "http://www.zallalor.com", True)

        If xi.MoveNext() Then xi = xi.Current.SelectChildren(XPathNodeType.Element)

        If xi.Count > 0 Then

            ' Every element child is decoded in turn and each result replaces the previous one, so
            ' the last child's image is the one returned.
            Do While xi.MoveNext()

                result = Properties.XmlUtilities.ImageFromBase64String(xi.Current.Value)

            Loop

        End If

        stream.Close()

        Return result

    End Function

    ''' <summary>
    ''' Collects the major, minor and build numbers from the Info children; any that are absent stay
    ''' 0. It returns False only for version 4.0 with build 0 or 1. For example, 4.0.1 gives False,
    ''' while 4.0.2, 4.1.0 and 3.9.0 all give True.
    ''' </summary>
    Private Shared Function ReadApplicationInfo(ByVal iterator As XPathNodeIterator) As Boolean

        Dim buildNumber As Integer
        Dim versionMajor As Integer
        Dim versionMinor As Integer


        Do While iterator.MoveNext

            ' Name is the qualified name, so a child written with a prefix matches no case and is
            ' ignored, like any name not listed here.
            Select Case iterator.Current.Name

                Case "application"
                    Continue Do

                Case "versionMajor"
                    versionMajor = IntegerStringToInvariantInteger(iterator.Current.Value)

                Case "versionMinor"
                    versionMinor = IntegerStringToInvariantInteger(iterator.Current.Value)

                Case "versionBuild"
                    buildNumber = IntegerStringToInvariantInteger(iterator.Current.Value)

                Case "versionRevision"
                    Continue Do

            End Select

        Loop

        Dim result As Boolean = True

        If versionMajor = 4 Then

            If versionMinor = 0 Then

                If buildNumber < 2 Then
                    result = False
                End If

            End If

        End If

        Return result

    End Function

    Private Sub ButtonInsert1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonInsert1.Click
        ListView1Select()
    End Sub

    Private Sub ButtonInsert2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonInsert2.Click
        ListView2Select()
    End Sub

    Private Sub ButtonClose1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose1.Click
        Me.Close()
    End Sub

    Private Sub ButtonClose2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose2.Click
        Me.Close()
    End Sub

    Private Sub ButtonOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOptions.Click
        ' Opens the menu just below the button, aligned with its left edge.
        Dim menuLocation As New Point(0, ButtonOptions.Height)
        ContextMenuStripOptions.Show(ButtonOptions, menuLocation)
    End Sub

    Private Sub ToolStripMenuItemAddSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddSelection.Click
        ' The workspace adds the design object, then the custom gallery is rebuilt so the new file
        ' appears.
        My.Forms.Workspace.AddDesignObjectToGallery()
        GetCustomDesignObjects()
    End Sub

    Private Sub ToolStripMenuItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDelete.Click

        Dim selectedPath As String = String.Empty

        ' With nothing selected, selectedPath stays empty, File.Exists is False and nothing is
        ' deleted.
        If ListView2.SelectedItems.Count > 0 Then
            selectedPath = ListView2.SelectedItems(0).Tag.ToString
        End If

        If File.Exists(selectedPath) Then
            File.Delete(selectedPath)
            ' After the rebuild the first remaining item is selected again.
            GetCustomDesignObjects()
        End If

        ' Runs even when no file was deleted, keeping Delete in step with the current item count.
        If ListView2.Items.Count < 1 Then
            ToolStripMenuItemDelete.Enabled = False
        Else
            ToolStripMenuItemDelete.Enabled = True
        End If

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ListView1Select()
    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        ListView2Select()
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes a modally shown form. With no selection the dialog stays open
    ''' and FilePath is left unchanged.
    ''' </summary>
    Private Sub ListView1Select()

        If ListView1.Items.Count > 0 Then

            If ListView1.SelectedItems.Count > 0 Then
                FilePath = ListView1.SelectedItems(0).Tag.ToString
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same as ListView1Select but for the custom gallery, so either gallery returns its file path
    ''' the same way.
    ''' </summary>
    Private Sub ListView2Select()

        If ListView2.Items.Count > 0 Then

            If ListView2.SelectedItems.Count > 0 Then
                FilePath = ListView2.SelectedItems(0).Tag.ToString
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If

        End If

    End Sub

End Class
