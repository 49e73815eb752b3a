Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.EventArgs
Imports ZallaLor.MathResourceStudio.Enums

Namespace MyDocument

Partial Public Class Document

#Region " Contents "

    'public Properties
    'public Methods
    'public Shared Methods
    'internal Properties
    'internal Methods
    'internal Shared Methods
    'private Properties
    'private Methods
    'private Shared Methods
    'private Fields
    'private Subs
    'private Functions

#End Region

#Region " Private Fields "

#End Region

#Region " Internal Methods "

    'object methods
    Friend Sub PasteObject(ByVal clipboardObject As DocObject, ByVal position As PastePositionEnumeration)

        If (clipboardObject Is Nothing) Then
            ' Returns before the wait cursor is set, so no cursor reset is needed on this path.
            Return
        End If

        ' Paired with the reset at the end of the method; the cursor also becomes the default on
        ' the early return paths of neither branch, as there are none after this point.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If (clipboardObject.ObjectType = ObjectTypeEnumeration.Section) Then

            Dim cbo As Section
            ' The clipboard object is never inserted itself; only its clone is, so the same
            ' clipboard object can be pasted again.
            Dim sourceSection As Section = clipboardObject

            'clone the instance
            cbo = sourceSection.Clone()

            'figure out how to insert it
            If (position = PastePositionEnumeration.PasteAfter) Then

                ' With no sections there is nothing to insert after, so the copy becomes the first
                ' and only section.
                If (DocumentData.Sections.Count < 1) Then
                    DocumentData.Sections.Add(cbo)
                    DocumentData.ActiveDataSectionIndex = 0
                Else
                    ' Insert after the active section and move the index forward so the pasted
                    ' copy becomes the active section.
                    DocumentData.Sections.InsertAfter(DocumentData.ActiveDataSectionIndex, cbo)
                    DocumentData.ActiveDataSectionIndex += 1
                End If
            Else
                ' Inserting before keeps the index unchanged, which now points at the pasted copy.
                DocumentData.Sections.InsertBefore(DocumentData.ActiveDataSectionIndex, cbo)
            End If

            'set the updated active element 
            Dim newSection As Section = AcquireActiveDataSection()
            DocumentData.SelectedObject = newSection
            If (newSection.DataElements.Count > 0) Then
                newSection.ActiveDataElementIndex = 0
            End If

            'make a new key to replace the old key
            newSection.Key = "Section " & (newSection.Index + 1).ToString & " " & newSection.ColumnType

            'select the newly pasted section in the propertygrid
            DocInterface.LoadElementPropertyGrid(newSection)
            ' Pages are rebuilt before the page lookup so the new section is found on the current
            ' layout.
            RefreshAllElementsAndBuild()
            'make the new page the current and display
            CurrentPageIndex = GetCurrentPageForSection()

            DrawPage(CurrentPageIndex)

        Else

            'make sure we have at least one section
            If (DocumentData.Sections.Count < 1) Then
                ' An element needs a section to live in, so an empty document first gets a
                ' one-column section.
                AddSection(SectionTypeEnumeration.OneColumn)
            End If

            'get the active data section
            Dim activeSection As Section = AcquireActiveDataSection()

            'get the Element clipboard object
            Dim sourceElement As Element = clipboardObject

            'copy pasted element
            Dim newElement As Element = sourceElement.Clone()
            ' A fresh key keeps the pasted copy from carrying over the source element's key.
            newElement.Key = GetElementKey(newElement.Name)

            'paste Element into the active element
            activeSection.PasteNewElement(newElement, position)

            'set the active item to the newly pasted element
            DocumentData.SelectedObject = newElement

            'load the propertygrid for the newly pasted element
            DocInterface.LoadElementPropertyGrid(newElement)
            ' Rebuild before locating the page that holds the pasted element.
            RefreshAllElementsAndBuild()

            'set the active item to the newly pasted element
            If (newElement.ElementType = ElementTypeEnumeration.ExerciseSet) Then
                CurrentPageIndex = GetCurrentPageForExerciseSet()
            Else
                CurrentPageIndex = GetCurrentPageForDesignElement()
            End If

            DrawPage(CurrentPageIndex)
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Friend Sub DeleteObject()

        'get the currently selected object
        If (DocumentData.SelectedObject Is Nothing) Then
            Return
        End If

        If (DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section) Then
            Dim i As Integer = DocumentData.ActiveDataSectionIndex
            ' Clamp the index after removal so the neighbour that slid into the gap becomes
            ' active; e.g. with 3 sections, deleting index 2 leaves 2 and the index falls back to
            ' 1, while deleting the last section leaves -1 and nothing selected.
            DocumentData.Sections.RemoveItemAt(i)
            'figure out what becomes active
            If ((DocumentData.Sections.Count - 1) < i) Then
                i = (DocumentData.Sections.Count - 1)
            End If
            'if there is a section make it the active one
            If (i > -1) Then
                'set the active data section
                DocumentData.ActiveDataSectionIndex = i
                'get a pointer to the active data section
                Dim newSection As Section = AcquireActiveDataSection()
                'if this section has elements
                If (newSection.DataElements.Count > 0) Then
                    'get a pointer to the active data element
                    Dim e As Element = newSection.AcquireActiveDataElement()
                    'set the active data element for our selected object
                    DocumentData.SelectedObject = e
                    'load the propertygrid
                    DocInterface.LoadElementPropertyGrid(e)
                Else
                    'no elements defined for this section so 
                    'set the selected object to the section
                    DocumentData.SelectedObject = newSection
                    'make a new key to replace the old key 
                    newSection.Key = "Section " & (newSection.Index + 1).ToString & " " & newSection.ColumnType
                    'load the propertygrid
                    DocInterface.LoadElementPropertyGrid(newSection)
                End If
            Else
                'no sections remain so null  
                DocumentData.SelectedObject = Nothing
                'load the propertygrid
                DocInterface.LoadElementPropertyGrid(Nothing)
            End If
        Else
            'an element type was selected
            'get a pointer to the active section
            Dim activeSection As Section = AcquireActiveDataSection()
            'get the active data element index
            Dim index As Integer = activeSection.ActiveDataElementIndex
            ' Take the element before removing it so it can still be disposed once it is out of
            ' the list.
            Dim currentElement As Element = activeSection.AcquireActiveDataElement()
            'remove the active element from the datasection
            activeSection.DataElements.RemoveItemAt(index)
            currentElement.Dispose()
            'figure out what becomes active
            If ((activeSection.DataElements.Count - 1) < index) Then
                ' Same clamp as for sections: deleting the last of 4 elements (index 3) selects
                ' index 2, and emptying the section selects the section itself.
                index = (activeSection.DataElements.Count - 1)
            End If
            'if there is a element make it the active one
            If (index > -1) Then
                'get an updated pointer to the active data element
                activeSection.ActiveDataElementIndex = index
                currentElement = activeSection.AcquireActiveDataElement()
                'set it to the active data element for our selected object
                DocumentData.SelectedObject = currentElement
                'load the propertygrid
                DocInterface.LoadElementPropertyGrid(currentElement)
            Else
                'no elements are left in this section so 
                'set the selected object to the section
                DocumentData.SelectedObject = activeSection
                'load the propertygrid
                DocInterface.LoadElementPropertyGrid(activeSection)
            End If
        End If

        'refresh the display
        RefreshAllElementsAndBuild()

    End Sub

    Friend Sub GenerateSet()

        ' Only generation shows the wait cursor; shuffle and update do not.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'get the active data section
        Dim activeSection As Section = AcquireActiveDataSection()

        'if there is a section make it the active one
        If (activeSection IsNot Nothing) Then

            'get a pointer to the active data element
            Dim activeElement As Element = activeSection.AcquireActiveDataElement()

            'if there is an element make it the active one
            If (activeElement IsNot Nothing) Then

                'generate a new set if we are on an exercise set
                If (activeElement.ElementType = ElementTypeEnumeration.ExerciseSet) Then

                    'make sure they can see the progress bar
                    IncrementProgressBar(2)
                    'for clarity
                    Dim activeSet As ExerciseSet = activeElement
                    'generate the set
                    activeSet.ExerciseSetGenerate()
                    'display the elements
                    RefreshActiveElementAndBuild()
                    ' Raised only after the active element was regenerated and rebuilt; nothing
                    ' fires when the active item is not an exercise set.
                    DoDocumentChanged()

                End If

            End If

        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Friend Sub GenerateSets()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'make sure they can see the progress bar
        IncrementProgressBar(2)

        ' get the datasections
        For Each docSection As Section In DocumentData.Sections

            ' Every exercise set in every section is regenerated, not just the active one, so the
            ' full rebuild follows.
            For Each docElement As Element In docSection.DataElements

                'generate a new set if we are on an exercise set
                If (docElement.ElementType = ElementTypeEnumeration.ExerciseSet) Then
                    'for clarity
                    Dim activeSet As ExerciseSet = docElement
                    'generate the set
                    activeSet.ExerciseSetGenerate()
                End If

            Next

        Next

        'update the elements
        RefreshAllElementsAndBuild()

        DoDocumentChanged()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Friend Sub ShuffleSet()

        'get the active data section
        Dim activeSection As Section = AcquireActiveDataSection()

        'if there is a section make it the active one
        If (activeSection IsNot Nothing) Then

            'get a pointer to the active data element
            Dim activeElement As Element = activeSection.AcquireActiveDataElement()

            'if there is an element make it the active one
            If (activeElement IsNot Nothing) Then

                'generate a new set if we are on an exercise set
                If (activeElement.ElementType = ElementTypeEnumeration.ExerciseSet) Then

                    'make sure they can see the progress bar
                    IncrementProgressBar(2)
                    'for clarity
                    Dim activeSet As ExerciseSet = activeElement
                    'generate the set
                    activeSet.Shuffle()
                    PairAnswerBankWithShuffledItems(activeSet)
                    'display the elements
                    RefreshActiveElementAndBuild()
                    DoDocumentChanged()

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' The answer bank pairs its entries with the exercises by position, so after a shuffle each
    ''' exercise takes its new position as its ExerciseIndex and each entry the answer now there.
    ''' </summary>
    Private Shared Sub PairAnswerBankWithShuffledItems(ByVal shuffledSet As ExerciseSet)
        For position As Integer = 0 To shuffledSet.Items.Count - 1
            Dim shuffledExercise As Items.Exercise = TryCast(shuffledSet.Items(position), Items.Exercise)
            If shuffledExercise IsNot Nothing Then shuffledExercise.ExerciseIndex = position
        Next
        If shuffledSet.HasAnswerBank Then shuffledSet.AnswerBank.UpdateValues(shuffledSet.Items)
    End Sub

    Friend Sub ShuffleSets()

        'make sure they can see the progress bar
        IncrementProgressBar(2)

        ' get the datasections
        For Each docSection As Section In DocumentData.Sections

            For Each docElement As Element In docSection.DataElements

                'generate a new set if we are on an exercise set
                If (docElement.ElementType = ElementTypeEnumeration.ExerciseSet) Then
                    'for clarity
                    Dim activeSet As ExerciseSet = docElement
                    'generate the set
                    activeSet.Shuffle()
                    PairAnswerBankWithShuffledItems(activeSet)
                End If

            Next

        Next

        'update the elements
        RefreshAllElementsAndBuild()

        DoDocumentChanged()

    End Sub

    ''' <summary>
    ''' Sets every answer bank to the same state instead of toggling each one.
    ''' </summary>
    Friend Sub ShowAnswerBanks(ByVal visible As Boolean)

        'make sure they can see the progress bar
        IncrementProgressBar(2)

        ' get the datasections
        For Each docSection As Section In DocumentData.Sections

            For Each docElement As Element In docSection.DataElements

                'generate a new set if we are on an exercise set
                If (docElement.ElementType = ElementTypeEnumeration.ExerciseSet) Then
                    'for clarity
                    Dim activeSet As ExerciseSet = docElement
                    ' Non-exercise elements have no answer bank and are skipped.
                    activeSet.AnswerBank.Visible = visible
                End If

            Next

        Next

        'update the elements
        RefreshAllElementsAndBuild()

        ' Raised once after all banks change rather than per set.
        DoDocumentChanged()

    End Sub

    ''' <summary>
    ''' Same guards as GenerateSet; does nothing unless the active element is an exercise set.
    ''' </summary>
    Friend Sub UpdateSet()

        'get the active data section
        Dim activeSection As Section = AcquireActiveDataSection()

        'if there is a section make it the active one
        If (activeSection IsNot Nothing) Then

            'get a pointer to the active data element
            Dim activeElement As Element = activeSection.AcquireActiveDataElement()

            'if there is an element make it the active one
            If (activeElement IsNot Nothing) Then

                'generate a new set if we are on an exercise set
                If (activeElement.ElementType = ElementTypeEnumeration.ExerciseSet) Then

                    'make sure they can see the progress bar
                    IncrementProgressBar(2)
                    'for clarity
                    Dim activeSet As ExerciseSet = activeElement
                    'generate the set
                    activeSet.ExerciseSetUpdate()
                    'display the elements
                    RefreshActiveElementAndBuild()
                    DoDocumentChanged()

                End If

            End If

        End If

    End Sub


    Friend Sub UpdateSetSecondary()

        'get the active data section
        Dim activeSection As Section = AcquireActiveDataSection()

        'if there is a section make it the active one
        If (activeSection IsNot Nothing) Then

            'get a pointer to the active data element
            Dim activeElement As Element = activeSection.AcquireActiveDataElement()

            'if there is an element make it the active one
            If (activeElement IsNot Nothing) Then

                'generate a new set if we are on an exercise set
                If (activeElement.ElementType = ElementTypeEnumeration.ExerciseSet) Then

                    'make sure they can see the progress bar
                    IncrementProgressBar(2)
                    'for clarity
                    Dim activeSet As ExerciseSet = activeElement
                    'generate the set
                    activeSet.ExerciseSetUpdateSecondary()
                    'display the elements
                    RefreshActiveElementAndBuild()
                    DoDocumentChanged()

                End If

            End If

        End If

    End Sub


    Friend Sub ShowKey()

        If (m_answerKey = False) Then
            m_answerKey = True
        Else
            m_answerKey = False
        End If
        ' Only the current page is redrawn and no document change is raised, so toggling the key
        ' does not rebuild or mark the document changed.
        DrawPage(CurrentPageIndex)

    End Sub

    Public Sub SaveItemOptions()

        ' Options are written only while the save-options box is checked; each section type and
        ' each element name maps to a single file, so when several share one, the last one in
        ' document order wins.
        If (Me.DocInterface.CheckBoxSaveOptions.Checked = True) Then

            ' get the datasections
            For Each docSection As Section In DocumentData.Sections

                'save the option for the Section
                SaveSectionOptions(docSection)

                'do the data elements in the section
                For Each docElement As Element In docSection.DataElements

                    'save the option for the DataElement
                    SaveElementOptions(docElement)

                Next

            Next

        End If

    End Sub

    Friend Sub SaveSectionOptions(ByVal section As Section)

        Dim gifFileName As String = String.Concat("\", section.SectionType.ToString.ToLower(Globalization.CultureInfo.CurrentCulture), ".xml")
        Dim fileStream As System.IO.FileStream = Nothing

        Try
            Try
                ' Any failure to create the file ends the save silently, with nothing written for
                ' this section type; the outer Finally still runs but finds no stream to close.
                fileStream = System.IO.File.Create(GlobalSettings.AcquireApplicationDataPath() & gifFileName)
            Catch ex As ArgumentNullException
                Return
            Catch ex As ArgumentException
                Return
            Catch ex As System.UnauthorizedAccessException
                Return
            Catch ex As NotSupportedException
                Return
            Catch ex As System.IO.DirectoryNotFoundException
                Return
            Catch ex As System.IO.PathTooLongException
                Return
            Catch ex As System.IO.FileNotFoundException
                Return
            Catch ex As System.IO.IOException
                Return
            End Try

            ' Written as UTF-16; the load methods accept it because XmlDocument reads the encoding
            ' from the stream.
            Dim xmlW As New XmlTextWriter(fileStream, System.Text.Encoding.Unicode)
            With xmlW
                .Formatting = Formatting.Indented
                .Indentation = 4
                .WriteStartDocument()
                .WriteComment(My.Resources.TextCompanyWebsite)
                .WriteComment(My.Resources.TextCompanyEmail)
                .WriteComment(My.Resources.MessageXMLWarning)
                ' Name and namespace must match what LoadSectionOptions and LoadElementOptions
                ' search for, or saved options are never read back.
                .WriteStartElement("Options", "http://www.zallalor.com")
                section.WriteOptions(xmlW)
                ' Closes the Options element and anything WriteOptions left open.
                .WriteEndDocument()
                ' The writer itself is never closed, so Flush is what pushes the buffered XML into
                ' the file before the stream closes.
                .Flush()
            End With

        Finally
            If fileStream IsNot Nothing Then
                fileStream.Close()
                fileStream.Dispose()
            End If
        End Try

    End Sub

    Friend Sub SaveElementOptions(ByVal element As Element)

        Dim gifFileName As String = String.Concat("\", element.ElementName.ToLower(Globalization.CultureInfo.CurrentCulture), ".xml")
        Dim fileStream As System.IO.FileStream = Nothing

        Try
            Try
                fileStream = System.IO.File.Create(GlobalSettings.AcquireApplicationDataPath() & gifFileName)
            Catch ex As ArgumentNullException
                Return
            Catch ex As ArgumentException
                Return
            Catch ex As System.UnauthorizedAccessException
                Return
            Catch ex As NotSupportedException
                Return
            Catch ex As System.IO.DirectoryNotFoundException
                Return
            Catch ex As System.IO.PathTooLongException
                Return
            Catch ex As System.IO.FileNotFoundException
                Return
            Catch ex As System.IO.IOException
                Return
            End Try

            Dim xmlW As New XmlTextWriter(fileStream, System.Text.Encoding.Unicode)
            With xmlW
                .Formatting = Formatting.Indented
                .Indentation = 4
                .WriteStartDocument()
                .WriteComment(My.Resources.TextCompanyWebsite)
                .WriteComment(My.Resources.TextCompanyEmail)
                .WriteComment(My.Resources.MessageXMLWarning)
                ' Element files also record the element name as a comment; section files do not.
                .WriteComment(element.ElementName)
                .WriteStartElement("Options", "http://www.zallalor.com")
                element.WriteOptions(xmlW)
                .WriteEndDocument()
                .Flush()
            End With

        Finally
            If fileStream IsNot Nothing Then
                fileStream.Close()
                fileStream.Dispose()
            End If
        End Try

    End Sub

    Private Shared Function LoadElementOptions(ByVal newElement As Element) As Boolean

        Dim documentPath As String = String.Empty
        ' Files are named by element name, so all elements sharing a name share one options file;
        ' returns False when the file is missing, cannot be opened exclusively or is not
        ' well-formed XML, and True otherwise.
        Dim newFileName As String = String.Concat("\", newElement.ElementName.ToLower(Globalization.CultureInfo.CurrentCulture), ".xml")

        documentPath = String.Concat(GlobalSettings.AcquireApplicationDataPath(), newFileName)
        If Not System.IO.File.Exists(documentPath) Then
            Return False
        End If

        Dim fs As System.IO.FileStream
        Try
            ' FileShare.None holds the file exclusively while it is read, so a concurrent save
            ' fails to create it instead of truncating it mid-read.
            fs = System.IO.File.Open(documentPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
        Catch ex As ArgumentNullException
            Return False
        Catch ex As ArgumentOutOfRangeException
            Return False
        Catch ex As ArgumentException
            Return False
        Catch ex As System.UnauthorizedAccessException
            Return False
        Catch ex As NotSupportedException
            Return False
        Catch ex As System.IO.DirectoryNotFoundException
            Return False
        Catch ex As System.IO.PathTooLongException
            Return False
        Catch ex As System.IO.FileNotFoundException
            Return False
        Catch ex As System.IO.IOException
            Return False
        End Try

        Try
        Dim xmlD As New XmlDocument()
        ' With no resolver, loading fetches no external DTDs or entities.
        xmlD.XmlResolver = Nothing

        Try
            xmlD.Load(fs)
        Catch ex As System.Xml.XmlException
            fs.Close()
            Return False
        End Try

        Dim xmlN As XPathNavigator

        'enable the XPathnavigator
        xmlN = xmlD.CreateNavigator

        'gets the settings
        Dim optionIterator As XPath.XPathNodeIterator = xmlN.SelectDescendants("Options", "http://www.zallalor.com", True)
        optionIterator.MoveNext()
        optionIterator = optionIterator.Current.SelectChildren(XPathNodeType.Element)

        ' An Options element with no child elements leaves the element's current settings
        ' untouched, yet the function still returns True.
        If (optionIterator.Count > 0) Then

            newElement.ReadOptions(optionIterator)

        End If

        Return True

        Finally
            'close the file
            fs.Close()
        End Try

    End Function

    Private Shared Sub LoadSectionOptions(ByVal newSection As Section)

        Dim documentPath As String = String.Empty
        Dim newFileName As String = String.Empty

        ' Only the three listed section types get a file name; any other type leaves the name
        ' unset, so the path is the data folder itself, File.Exists is False for a folder, and
        ' nothing loads.
        Select Case newSection.SectionType
            Case SectionTypeEnumeration.OneColumn
                newFileName = String.Concat("\", SectionTypeEnumeration.OneColumn.ToString.ToLower(Globalization.CultureInfo.InvariantCulture), ".xml")
            Case SectionTypeEnumeration.TwoColumn
                newFileName = String.Concat("\", SectionTypeEnumeration.TwoColumn.ToString.ToLower(Globalization.CultureInfo.InvariantCulture), ".xml")
            Case SectionTypeEnumeration.AutoColumn
                newFileName = String.Concat("\", SectionTypeEnumeration.AutoColumn.ToString.ToLower(Globalization.CultureInfo.InvariantCulture), ".xml")
        End Select

        documentPath = String.Concat(GlobalSettings.AcquireApplicationDataPath(), newFileName)
        If Not System.IO.File.Exists(documentPath) Then
            Return
        End If

        Dim fs As System.IO.FileStream
        Try
            ' Same exclusive read as LoadElementOptions; any open failure means the section keeps
            ' its current settings.
            fs = System.IO.File.Open(documentPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
        Catch ex As ArgumentNullException
            Return
        Catch ex As ArgumentOutOfRangeException
            Return
        Catch ex As ArgumentException
            Return
        Catch ex As System.UnauthorizedAccessException
            Return
        Catch ex As NotSupportedException
            Return
        Catch ex As System.IO.DirectoryNotFoundException
            Return
        Catch ex As System.IO.PathTooLongException
            Return
        Catch ex As System.IO.FileNotFoundException
            Return
        Catch ex As System.IO.IOException
            Return
        End Try

        Try
        Dim xmlD As New XmlDocument()
        xmlD.XmlResolver = Nothing

        Try
            xmlD.Load(fs)
        Catch ex As System.Xml.XmlException
            fs.Close()
            Return
        End Try

        Dim xmlN As XPathNavigator

        'enable the XPathnavigator
        xmlN = xmlD.CreateNavigator

        'gets the settings
        Dim optionIterator As XPath.XPathNodeIterator = xmlN.SelectDescendants("Options", "http://www.zallalor.com", True)
        optionIterator.MoveNext()
        optionIterator = optionIterator.Current.SelectChildren(XPathNodeType.Element)

        If (optionIterator.Count > 0) Then

            newSection.ReadOptions(optionIterator)

        End If

        Finally
            'close the file
            fs.Close()
        End Try

    End Sub

#End Region

#Region " Private Subs "

    ''' <summary>
    ''' The shift state is passed on so editing can act differently when shift is held.
    ''' </summary>
    Private Sub DocInterface_DisplayDoubleClick(ByVal sender As Object, ByVal e As ClickEventArgs) Handles _docInterface.OnDisplayMouseDoubleClick

        'edit mouse double click in the current exercise
        EditExercise(CurrentPageIndex, e.Left, e.Top, e.ShiftDown)

    End Sub

    ''' <summary>
    ''' Handles single clicks despite the MouseUp name.
    ''' </summary>
    Private Sub DocInterface_DisplayMouseUp(ByVal sender As Object, ByVal e As LocationEventArgs) Handles _docInterface.OnDisplayMouseClick

        'see if we have pages
        If (Me.DocumentPages.Pages.Count = 0) Then
            ' With no pages there is nothing to hit-test.
            Return
        End If

        ' make sure there is a current page
        If Not IsValidPageIndex(CurrentPageIndex) Then
            'make the last page the current page
            CurrentPageIndex = Me.DocumentPages.Pages.Count - 1
        End If

        'send the active item the mouse click
        SetActiveItem(CurrentPageIndex, e.Left, e.Top)

    End Sub

#End Region

End Class

End Namespace
