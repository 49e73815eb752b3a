' Saves the document to disk as indented XML and adds new sections and elements to the document's
' data model. Save, SaveAs and SaveAsQuickDocument each open a FileStream and pass it to
' SaveDocument, which writes an Info block, the document and print properties, every section in
' order and a first-page thumbnail, then closes the stream. The Add methods build an element or
' section, load its default options, and finish through ProcessNewElement or AddSection. Those two
' insert the object at the active section, select it, rebuild the layout and redraw the page where
' it now appears. Cut and copy clone the active section or element.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties

Namespace MyDocument
    Partial Public Class Document
#Region " Declarations "
#Region " Fields "
#End Region
#End Region

        ''' <summary>
        ''' With no path yet, this falls straight to the Save As dialog. Any error opening or
        ''' writing the existing path also falls back to the dialog, so the user can pick another
        ''' location instead of losing the save. DocumentChanged is cleared only when SaveDocument
        ''' reports success.
        ''' </summary>
        Friend Function Save() As Boolean
            If _filePath = String.Empty Then Return TrySaveAs()

            Try
                Dim fs As FileStream = File.Create(_filePath)
                If SaveDocument(fs) Then
                    fs.Close()
                    DocumentChanged = False
                    Return True
                Else
                    fs.Close()
                    Return False
                End If
            Catch ane As ArgumentNullException
                Return TrySaveAs()
            Catch ae As ArgumentException
                Return TrySaveAs()
            Catch uae As UnauthorizedAccessException
                Return TrySaveAs()
            Catch nse As NotSupportedException
                Return TrySaveAs()
            Catch dnfe As DirectoryNotFoundException
                Return TrySaveAs()
            Catch plte As PathTooLongException
                Return TrySaveAs()
            Catch fnfe As FileNotFoundException
                Return TrySaveAs()
            Catch ioe As IOException
                Return TrySaveAs()
            End Try
        End Function

        ''' <summary>
        ''' Wraps SaveAs and clears the changed flag on success, so both Save fallbacks leave the
        ''' document marked clean only after a real write.
        ''' </summary>
        Private Function TrySaveAs() As Boolean
            If SaveAs() Then
                DocumentChanged = False
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Returns False with nothing written when the dialog is cancelled, when the chosen file is
        ''' open in another workspace, or when the file cannot be created. On success, FilePath is
        ''' switched to the new name and the recent-documents lists are refreshed.
        ''' </summary>
        Friend Function SaveAs() As Boolean
            Dim fileName As String = Nothing

            Dim sfd As New SaveFileDialog
            sfd.InitialDirectory = GlobalSettings.AcquireDocumentsDirectory
            sfd.AddExtension = True
            sfd.Filter = "Math Resource Document (*.mrd)|*.mrd"
            sfd.CheckPathExists = True
            sfd.ValidateNames = True
            sfd.OverwritePrompt = True
            sfd.DefaultExt = ".mrd"
            ' Suggests the document's key as the default file name.
            sfd.FileName = Key

            Select Case sfd.ShowDialog
                Case Windows.Forms.DialogResult.OK
                    If Not sfd.FileName Is Nothing Then fileName = sfd.FileName Else Return False
                Case Else
                    Return False
            End Select

            ' Remembers the chosen folder so the next dialog can open there.
            If Not Path.GetDirectoryName(fileName) = ApplicationSettings.DocumentsFolder Then ApplicationSettings.DocumentsFolder = Path.GetDirectoryName(fileName)
            sfd.Dispose()

            'If the document is open in another workspace then abort.
            If Not fileName = FilePath Then
                If Workspace.IsOpen(fileName) Then
                    Return False
                End If
            End If

            Dim fs As FileStream
            Try
                fs = File.Create(fileName)
            Catch ane As ArgumentNullException
                Return False
            Catch ae As ArgumentException
                Return False
            Catch uae As UnauthorizedAccessException
                Return False
            Catch nse As NotSupportedException
                Return False
            Catch dnfe As DirectoryNotFoundException
                Return False
            Catch plte As PathTooLongException
                Return False
            Catch fnfe As FileNotFoundException
                Return False
            Catch ioe As IOException
                Return False
            End Try

            ' SaveDocument closes the stream itself; FilePath and DocumentChanged are updated only
            ' after it returns True.
            If Not SaveDocument(fs) Then Return False
            FilePath = fileName
            DocumentChanged = False
            fs.Close()

            'Add the resource to the recent file list.
            Utilities.AddToRecentDocuments(FilePath)
            'Update the recent documents list in the start page
            If Not Workspace.MyStartPage Is Nothing Then Workspace.MyStartPage.GetRecentDocuments()

            Return True
        End Function

        ''' <summary>
        ''' Writes a copy into a Quick Documents folder under a documents path, creating the folder
        ''' if needed. This does not change FilePath or DocumentChanged, so the open document keeps
        ''' its own identity. Success is reported to the workspace through NewQuickDocument.
        ''' </summary>
        Friend Function SaveAsQuickDocument() As Boolean
            Dim quickFolder As String = GlobalSettings.AcquireValriTecDocumentsPath & "\Quick Documents"
            If Not Directory.Exists(quickFolder) Then
                'Try to create the quick documents folder.
                Try
                    Directory.CreateDirectory(quickFolder)
                Catch ex As UnauthorizedAccessException
                    ' Each folder-creation failure shows the same warning with the exception's
                    ' reason and abandons the save.
                    Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " & ex.Message)
                    Return False
                Catch ex As NotSupportedException
                    Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " & ex.Message)
                    Return False
                Catch ex As ArgumentException
                    Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " & ex.Message)
                    Return False
                Catch ex As PathTooLongException
                    Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " & ex.Message)
                    Return False
                Catch ex As DirectoryNotFoundException
                    Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " & ex.Message)
                    Return False
                Catch ex As IOException
                    Utilities.ShowWarningMessage("Failed to create the quick documents folder in personal documents folder. Reason: " & ex.Message)
                    Return False
                End Try
            End If

            ' Needs at least one page; its thumbnail, when one can be made, previews the document
            ' in the naming dialog.
            Dim page As Page = DocumentPages.Pages(0)
            Dim thumbnail As Image = Nothing
            thumbnail = Utilities.GetDocumentThumbnail(page)
            Dim quickDocument As New FormAddQuickDocument
            If Not thumbnail Is Nothing Then quickDocument.PictureBox.Image = thumbnail
            Select Case quickDocument.ShowDialog
                Case Windows.Forms.DialogResult.OK
                    ' The file name comes straight from the dialog's text box. File.Create
                    ' replaces any existing file of that name without asking.
                    Dim fileName As String = quickFolder & "\" & quickDocument.TextBoxName.Text & ".mrd"
                    Dim fs As FileStream
                    Try
                        ' Unlike Save, a failure here returns False silently, with no warning and
                        ' no fallback dialog.
                        fs = File.Create(fileName)
                    Catch ane As ArgumentNullException
                        Return False
                    Catch ae As ArgumentException
                        Return False
                    Catch uae As UnauthorizedAccessException
                        Return False
                    Catch nse As NotSupportedException
                        Return False
                    Catch dnfe As DirectoryNotFoundException
                        Return False
                    Catch plte As PathTooLongException
                        Return False
                    Catch fnfe As FileNotFoundException
                        Return False
                    Catch ioe As IOException
                        Return False
                    End Try
                    If Not SaveDocument(fs) Then Return False
                    fs.Close()
                    Workspace.NewQuickDocument = True
                    Return True
                Case Else
                    Return False
            End Select
        End Function

#Region " Save Document Methods "
        ''' <summary>
        ''' Writes the whole document and returns True only if every step completes. An XmlException
        ''' shows an error and falls through to the function's default False. The Finally block
        ''' always hides the progress bar and closes the stream, so callers get it back closed
        ''' whether or not the write succeeded.
        ''' </summary>
        Private Function SaveDocument(ByVal fs As FileStream) As Boolean
            Try
                ' The progress bar advances by 2 at the start, once per section and once before
                ' finishing. A document with three sections therefore adds 2 + 3×2 + 2 = 10.
                IncrementProgressBar(2)
                ' The writer uses Unicode (UTF-16) encoding, and the elements below share one
                ' namespace URI. Any loader must look elements up with that same namespace.
                Dim xtw As XmlTextWriter = New XmlTextWriter(fs, Encoding.Unicode)
                xtw.Formatting = Formatting.Indented
                xtw.Indentation = 4
                xtw.WriteStartDocument()
                ' Three comment nodes from the application's resources head the file, before the
                ' root element.
                xtw.WriteComment(My.Resources.TextCompanyWebsite)
                xtw.WriteComment(My.Resources.TextCompanyEmail)
                xtw.WriteComment(My.Resources.MessageXMLWarning)

                xtw.WriteStartElement("Document", "http://www.zallalor.com")

                'Write the information about this version of MRS.
                xtw = WriteApplicationInfo(xtw)

                'Write the document properties to XML.
                xtw.WriteStartElement("Properties", "http://www.zallalor.com")
                DocumentData.Properties.WriteGeneralProperties(xtw)
                DocumentData.Properties.WriteHeaderProperties(xtw)
                DocumentData.Properties.WriteFooterProperties(xtw)
                DocumentData.Properties.WritePropertyExpansionProperties(xtw)
                ' Print settings are stored alongside the document properties, inside the same
                ' Properties element.
                XmlUtilities.WriteProperties(xtw, DocumentPages.PrintSettings, "PrintSettings")
                xtw.WriteEndElement() 'properties

                'Write the data sections and their element children.
                xtw.WriteStartElement("Sections", "http://www.zallalor.com")
                For Each section As Section In DocumentData.Sections
                    IncrementProgressBar(2)
                    ' Each section writes its own element and its child elements. They are written
                    ' in collection order, so the saved order matches the section order on the
                    ' page.
                    xtw = section.WriteElement(xtw)
                Next
                xtw.WriteEndElement() 'sections

                'Write the document thumbnail used for previewing the document in the open/import resource windows.
                WriteDocumentThumbnail(xtw)

                IncrementProgressBar(2)
                ' Closes the root Document element; everything above must have been properly ended
                ' for the XML to be well formed.
                xtw.WriteEndElement()
                xtw.WriteEndDocument()
                xtw.Flush()
                fs.Close()
                HideProgressBar()
                Return True
            Catch ex As XmlException
                Utilities.ShowErrorMessage("Document could not be saved.")
            Finally
                HideProgressBar()
                fs.Close()
            End Try
        End Function

        ''' <summary>
        ''' Writes the product name and the four version parts of the running application, each as a
        ''' child element of Info. The integers are turned into text when passed to
        ''' WriteElementString.
        ''' </summary>
        Private Shared Function WriteApplicationInfo(ByVal writer As XmlTextWriter) As XmlTextWriter
            writer.WriteStartElement("Info", "http://www.zallalor.com")

            Dim versionMajor As Integer = My.Application.Info.Version.Major
            Dim versionMinor As Integer = My.Application.Info.Version.Minor
            Dim versionBuild As Integer = My.Application.Info.Version.Build
            Dim versionRevision As Integer = My.Application.Info.Version.Revision

            writer.WriteElementString("application", My.Application.Info.ProductName)
            writer.WriteElementString("versionMajor", versionMajor)
            writer.WriteElementString("versionMinor", versionMinor)
            writer.WriteElementString("versionBuild", versionBuild)
            writer.WriteElementString("versionRevision", versionRevision)

            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Builds the preview image from the first page and stores it Base64-encoded inside
        ''' Thumbnail/image. When no thumbnail can be produced, the whole Thumbnail element is left
        ''' out.
        ''' </summary>
        Private Function WriteDocumentThumbnail(ByVal writer As XmlTextWriter) As XmlTextWriter
            Dim page As Page = DocumentPages.Pages(0)
            Dim thumbnail As Image = Nothing
            thumbnail = Utilities.GetDocumentThumbnail(page)
            If Not thumbnail Is Nothing Then
                writer.WriteStartElement("Thumbnail", "http://www.zallalor.com")
                writer.WriteElementString("image", XmlUtilities.ImageToBase64String(thumbnail))
                writer.WriteEndElement()
            End If
            Return writer
        End Function
#End Region

        ''' <summary>
        ''' Returns Nothing when the document has no sections; otherwise it returns the section at
        ''' ActiveDataSectionIndex, which must be a valid index.
        ''' </summary>
        Public Function AcquireActiveDataSection() As Section
            If DocumentData.Sections.Count < 1 Then Return Nothing
            Return DocumentData.Sections.Item(DocumentData.ActiveDataSectionIndex)
        End Function

        ''' <summary>
        ''' Finds the first set reference whose list name matches and creates its class by name. The
        ''' element's options are loaded, then it is generated and added to the document. If no
        ''' reference matches, or every matching class fails to instantiate, the loop ends and
        ''' nothing is added. blockMessages is applied before generation, so it affects messages
        ''' raised while the set is built.
        ''' </summary>
        Public Sub AddSetElement(ByVal listName As String, ByVal blockMessages As Boolean)
            For Each setReference As SetReference In Workspace.SetReferences.Items
                If setReference.ListName = listName Then
                    ' The class name from the reference is resolved relative to the
                    ' ZallaLor.MathResourceStudio namespace.
                    Dim assemblyQualifiedClassName As String = "ZallaLor.MathResourceStudio." & setReference.ClassName
                    ' The class name is resolved under the application's root namespace; a Nothing
                    ' result moves the search on to the next matching reference.
                    Dim setElement As Element = DirectCast(Utilities.CreateInstance(assemblyQualifiedClassName), Element)
                    If Not setElement Is Nothing Then
                        IncrementProgressBar(2)
                        LoadElementOptions(setElement)
                        If blockMessages Then setElement.BlockMessages = True
                        setElement.ExerciseSetGenerate()
                        ProcessNewElement(setElement)
                        Return
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Maps a design list name to its element class. The new element gets its options before
        ''' being added to the document.
        ''' </summary>
        Friend Sub AddDesignElement(ByVal listName As String)
            Dim newElement As Element = Nothing
            Select Case listName
                Case "Divider Line"
                    newElement = New LineElement
                Case "Text Block"
                    newElement = New TextElement
                Case "Title"
                    newElement = New TitleElement
                Case "Line Space"
                    newElement = New LineSpaceElement
                Case "Number Line"
                    newElement = New NumberLineElement
                Case "Fraction Line"
                    newElement = New FractionLineElement
            End Select
            LoadElementOptions(newElement)
            ProcessNewElement(newElement)
        End Sub

        ''' <summary>
        ''' Options are loaded first, then random custom text is picked, and only then is the
        ''' element added.
        ''' </summary>
        Friend Sub AddCustomTextDesignElement()
            Dim newElement As New CustomTextElement(False)
            LoadElementOptions(newElement)
            newElement.GetRandomCustomText()
            ProcessNewElement(newElement)
        End Sub

        ''' <summary>
        ''' The caller's image is assigned after the default options have been loaded.
        ''' </summary>
        Friend Sub AddPictureDesignElement(ByVal selectedImage As Image)
            Dim newElement As New ImageElement
            LoadElementOptions(newElement)
            newElement.CurrentImage = selectedImage
            ProcessNewElement(newElement)
        End Sub

        ''' <summary>
        ''' Central path for every new element. If there are no sections, a one-column section is
        ''' created first so the element has somewhere to go. The element gets a numbered key, is
        ''' added to the active section and becomes the selected object. The layout is then rebuilt,
        ''' and only after that can the page holding the element be found and drawn.
        ''' </summary>
        Friend Sub ProcessNewElement(ByVal newElement As Element)
            If DocumentData.Sections.Count < 1 Then AddSection(SectionTypeEnumeration.OneColumn)

            Dim activeSection As Section = AcquireActiveDataSection()
            newElement.Key = GetElementKey(newElement.Name)

            activeSection.ProcessNewElement(newElement)
            DocumentData.SelectedObject = newElement

            DocInterface.LoadElementPropertyGrid(newElement)
            RefreshActiveElementAndBuild()
            ' Both branches pick the page by locating the active element in the rebuilt layout.
            If newElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                CurrentPageIndex = GetCurrentPageForDesignElement()
            Else
                CurrentPageIndex = GetCurrentPageForDesignElement()
            End If
            DrawPage(CurrentPageIndex)
        End Sub

        ''' <summary>
        ''' Inserts the new section directly after the active one and makes it active. An empty
        ''' document instead gets the section at index 0. The section is then selected, the layout
        ''' rebuilt with no active element, and the page showing the section is drawn.
        ''' </summary>
        Friend Sub AddSection(ByVal sectionType As SectionTypeEnumeration)
            Dim section As Section = Nothing

            Select Case sectionType
                Case SectionTypeEnumeration.OneColumn
                    section = New OneColumnSection
                Case SectionTypeEnumeration.TwoColumn
                    section = New TwoColumnSection
                Case SectionTypeEnumeration.AutoColumn
                    section = New AutoColumnSection
            End Select

            LoadSectionOptions(section)

            If DocumentData.Sections.Count < 1 Then
                DocumentData.Sections.Add(section)
                DocumentData.ActiveDataSectionIndex = 0
            Else
                ' Moving ActiveDataSectionIndex up by one points it at the section just inserted.
                ' With sections 0..2 and index 1 active, the new section lands at 2 and becomes
                ' the active one.
                DocumentData.Sections.InsertAfter(DocumentData.ActiveDataSectionIndex, section)
                DocumentData.ActiveDataSectionIndex += 1
            End If

            Dim activeSection As Section = section
            DocumentData.SelectedObject = activeSection

            'Key and Index values can only be set after the section has been added to the sections collection
            activeSection.Key = "Section " & (activeSection.Index + 1) & " " & activeSection.ColumnType

            DocInterface.LoadElementPropertyGrid(activeSection)
            RefreshNoElementsAndBuild()
            CurrentPageIndex = GetCurrentPageForSection()
            DrawPage(CurrentPageIndex)
        End Sub

        ''' <summary>
        ''' Returns the page number of the active element's first item, or the default 0 when the
        ''' element has no items.
        ''' </summary>
        Private Function GetCurrentPageForExerciseSet() As Integer
            Dim activeSection As Section = AcquireActiveDataSection()
            Dim activeElement As Element = activeSection.AcquireActiveDataElement()
            For Each item As Items.Item In activeElement.Items
                Return item.PageNumber
            Next
        End Function

        ''' <summary>
        ''' Walks pages, then section segments, then columns, then element segments. It returns the
        ''' page of the first segment that belongs to both the active section and that section's
        ''' active element. If the element is not laid out anywhere, the function ends with its
        ''' default value, 0.
        ''' </summary>
        Private Function GetCurrentPageForDesignElement() As Integer
            For Each page As Page In DocumentPages.Pages
                For Each pageSectionSegment As PageSectionSegment In page.SectionSegments
                    If pageSectionSegment.SectionIndex = DocumentData.ActiveDataSectionIndex Then
                        For Each pageSectionColumn As PageSectionColumn In pageSectionSegment.Columns
                            For Each pageElementSegment As PageElementSegment In pageSectionColumn.ElementSegments
                                If pageElementSegment.DataElementIndex = AcquireActiveDataSection.ActiveDataElementIndex Then
                                    Return pageElementSegment.PageNumber
                                End If
                            Next
                        Next
                    End If
                Next
            Next
        End Function

        ''' <summary>
        ''' Returns the page of the first segment of the active section, scanning pages in order, or
        ''' 0 when none is found.
        ''' </summary>
        Private Function GetCurrentPageForSection() As Integer
            For Each page As Page In DocumentPages.Pages
                For Each pageSectionSegment As PageSectionSegment In page.SectionSegments
                    If pageSectionSegment.SectionIndex = DocumentData.ActiveDataSectionIndex Then
                        Return pageSectionSegment.PageNumber
                    End If
                Next
            Next
        End Function

        ''' <summary>
        ''' Builds a key such as "Title 2" by counting how many times this list name has been
        ''' requested from this document instance, the current call included. For example, requests
        ''' for Title, Text Block, Title give "Title 1", "Text Block 1", "Title 2". The Static
        ''' counter keeps its value between calls on the same instance.
        ''' </summary>
        Friend Function GetElementKey(ByVal elementListName As String) As String
            Static setCount As Integer
            setCount += 1
            ' The array is grown to setCount + 1 slots and the name is stored at setCount - 1, so
            ' the last slot stays empty until the next call fills it.
            ReDim Preserve m_setNumbering(setCount)
            m_setNumbering(setCount - 1) = elementListName

            Dim currentCount As Integer = 0
            Dim elementNumber As Integer
            For j As Integer = 0 To m_setNumbering.Length - 1
                If m_setNumbering(j) = elementListName Then
                    currentCount += 1
                    elementNumber = currentCount
                End If
            Next
            Return elementListName & " " & elementNumber
        End Function

        ''' <summary>
        ''' The selection must already be set. The clone is taken before DeleteObject removes the
        ''' original, and it is returned so the workspace can hold it for pasting.
        ''' </summary>
        Friend Function CutSelectedObject() As DocObject
            Dim activeSection As Section = AcquireActiveDataSection()

            Dim cutCopyObject As DocObject
            If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
                'Create a copy of the current section then call the delete active section procedure
                cutCopyObject = DirectCast(activeSection.Clone(), DocData.Section)
                DeleteObject()
                'Return the cut copy object so that it can be processed as part of the workspace
                Return cutCopyObject
            Else
                'Create a copy of the active element
                Dim activeElement As Element = activeSection.AcquireActiveDataElement()
                cutCopyObject = DirectCast(activeElement.Clone(), DocData.Element)
                DeleteObject()
                Return cutCopyObject
            End If
        End Function

        ''' <summary>
        ''' Same choice as CutSelectedObject, but the original is left in place. A section is copied
        ''' whole; any other selection copies the active element of the active section.
        ''' </summary>
        Friend Function CopyActiveObject() As DocObject
            Dim cutCopyObject As DocObject

            Dim activeSection As Section = AcquireActiveDataSection()
            If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
                cutCopyObject = DirectCast(activeSection.Clone(), DocData.Section)
                'Return the cut copy object so that it can be processed as part of the workspace
                Return cutCopyObject
            Else
                'Create a copy of the active element
                Dim activeElement As Element = activeSection.AcquireActiveDataElement()
                cutCopyObject = DirectCast(activeElement.Clone(), DocData.Element)
                Return cutCopyObject
            End If
        End Function

    End Class

End Namespace
