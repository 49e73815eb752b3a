Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.DocData
Imports System.Drawing.Printing
Namespace MyDocument
Partial Public Class Document

#Region "Properties"

#End Region

#Region "Methods - Open"

    'Opens a design group file (partial resource file) into the current document
    Public Function OpenDesignGroup(ByVal filePath As String) As Boolean
        Dim mrsfStream As FileStream = Nothing
        Dim iterators As XPathNodeIterator

        ' Set before the file is opened, so it stays True on every return path below.
        m_isTemplate = True
        Dim error1 As String
        ' A non-empty string means failure. Read-write is tried first and read-only is the
        ' fallback, so a read-only file can still be loaded.
        error1 = Utilities.OpenFileStreamReadWrite(mrsfStream, filePath)
        If error1 <> String.Empty Then
            error1 = Utilities.OpenFileStreamReadOnly(mrsfStream, filePath)
            If error1 <> String.Empty Then
                Utilities.ShowWarningMessage(My.Resources.MessageDesignGroupCannotBeOpened & " " & error1)
                Return False
            End If
        End If
        Dim xmlDoc As New XmlDocument()

        Try
            xmlDoc.Load(mrsfStream)

        Catch ex As XmlException
            Utilities.ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened & " " & ex.Message & " " & ex.StackTrace)
            mrsfStream.Close()
            Return False
        Finally
            mrsfStream.Close()
        End Try

        Dim rootIterator As XPathNavigator = xmlDoc.CreateNavigator()

        'The info is at the root element so select the parent
        iterators = rootIterator.SelectDescendants("Info", "http://www.zallalor.com", True)
        iterators.MoveNext()
        iterators = iterators.Current.SelectChildren(XPathNodeType.Element)

        'if may  not have application version - 2005
        If iterators.Count > 0 Then
            ' A False result stops before any section is read, so the open document is left
            ' unchanged.
            If ReadApplicationInfo(iterators) = False Then
                mrsfStream.Close()
                Return False
            End If
        End If
        
        iterators = rootIterator.SelectDescendants("Sections", "http://www.zallalor.com", True)
        iterators.MoveNext()
        iterators = iterators.Current.SelectChildren(XPathNodeType.Element)

        If iterators.Count > 0 Then
            'Get the sections
            ReadDesignGroupSection(iterators)
        End If
        mrsfStream.Close()
        Return True
    End Function

    ''' <summary>
    ''' Reads each child of Sections into a new section. Each section is set up and inserted on
    ''' the pass that builds it.
    ''' </summary>
    Friend Sub ReadDesignGroupSection(ByVal iterator As XPathNodeIterator)
        Dim sectionName As String = String.Empty
        Dim dataSection As Section = Nothing

        While iterator.MoveNext()
            Dim sectionIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)

            sectionName = sectionIterator.Current.Name

            Select Case sectionName
                Case "SectionOneColumn", "OneColumn"
                    dataSection = New OneColumnSection()
                Case "SectionTwoColumn", "TwoColumn"
                    dataSection = New TwoColumnSection()
                Case "SectionAutoFlow", "AutoColumn"
                    dataSection = New AutoColumnSection()
                Case Else
                    ' An unrecognised name leaves the whole method, so no later section is read;
                    ' sections read before it are already inserted.
                    Exit Sub
            End Select

            dataSection.ReadElement(sectionIterator)
            Dim elementIterator As XPathNodeIterator = sectionIterator.Current.SelectDescendants("Elements", "http://www.zallalor.com", True)
            elementIterator.MoveNext()
            elementIterator = elementIterator.Current.SelectChildren(XPathNodeType.Element)
            If elementIterator.Count > 0 Then
                ReadElements(elementIterator, dataSection)
            End If

            ' Each recognised section is set up and inserted as soon as it is read.
            SetupAfterDesignGroupOpen(dataSection)
            LoadDesignGroupSection(dataSection)
        End While
    End Sub

    Private Sub LoadDesignGroupSection(ByVal newSection As Section)
        Dim activeSection As Section
        activeSection = AcquireActiveDataSection()

        If activeSection IsNot Nothing Then
            ' The new section goes right after the active one and the active index moves on by
            ' one. For example, active section 2 puts the new section at 3 and sets the index to
            ' 3.
            DocumentData.Sections.InsertAfter(activeSection.Index, newSection)
            DocumentData.ActiveDataSectionIndex += 1
        Else
            DocumentData.Sections.Add(newSection)
            DocumentData.ActiveDataSectionIndex = 0
        End If
        DocumentData.SelectedObject = newSection
        activeSection = AcquireActiveDataSection()

        DocInterface.LoadElementPropertyGrid(activeSection)
        ' Index + 1 is evaluated before the & joins, so a zero-based index 0 shows as "1".
        Me.DocInterface.LabelOptions.Text = My.Resources.LabelOptionsSection & " " & activeSection.Index + 1 & " " & activeSection.ColumnType
        DocInterface.CheckBoxSaveOptions.Enabled = True

        RefreshActiveElementAndBuild()

        CurrentPageIndex = GetCurrentPageForSection()
        DrawPage(CurrentPageIndex)

    End Sub

    Friend Sub SetupAfterDesignGroupOpen(ByVal newSection As Section)
        ' Each element takes the new section's index, a key made from its name, and a layout for
        ' the page inside width.
        For Each dataElement As Element In newSection.DataElements
            dataElement.SectionIndex = newSection.Index
            dataElement.Key = GetElementKey(dataElement.Name)
            dataElement.SetupAfterOpen(Me.DocumentPages.PageInsideWidth)
        Next
    End Sub

#End Region

#Region "Methods - Undo"

    'Call this method after any changes that are made to the document
    Public Sub AddUndo()
        ' When adding is blocked or nothing is current yet, the data only becomes the current
        ' state. Nothing is pushed and the undo buttons are not refreshed.
        If BlockUndoAdd = False And Me.UndoRedo.CurrentDocData IsNot Nothing Then
            Me.UndoRedo.AddToStack(Me.DocumentData)
            Workspace.UpdateUndoButtons()
        Else
            'If the doc data is nothing then make the inputted doc data the current
            Me.UndoRedo.SetCurrent(Me.DocumentData)
        End If
    End Sub

    'Replace the current document data with the previous 
    'document data in the undo stack. The 
    'current document data has been pushed onto the redo stack
    Public Sub Undo()
        'Undo the curent document data
        Me.DocumentData = UndoRedo.UndoPull()

        ' The grid shows the active element, or else the active section. With no active section
        ' the grid is left as is, but the document is still rebuilt.
        Dim dataSection As Section = AcquireActiveDataSection()
        If Not dataSection Is Nothing Then
            Dim dataElement As Element = dataSection.AcquireActiveDataElement()
            If Not dataElement Is Nothing Then
                DocInterface.LoadElementPropertyGrid(dataElement)
            Else
                DocInterface.LoadElementPropertyGrid(dataSection)
            End If
        End If
        BuildDocument()
    End Sub

    'Replace the current document data with the next 
    'document data in the redo stack. The 
    'current document data has been pushed onto the 
    'undo stack
    Public Sub Redo()
        'Redo curent document data
        Me.DocumentData = Me.UndoRedo.RedoPull()
        Dim dataSection As Section = AcquireActiveDataSection()
        If Not dataSection Is Nothing Then
            Dim dataElement As Element = dataSection.AcquireActiveDataElement()
            If Not dataElement Is Nothing Then
                DocInterface.LoadElementPropertyGrid(dataElement)
            Else
                DocInterface.LoadElementPropertyGrid(dataSection)
            End If
        End If
        BuildDocument()
    End Sub

#End Region

#Region "Methods - Close"

    Public Sub Close()

        ' Dispose of all objects in each section first.. 
        For Each dataSection As Section In DocumentData.Sections
            For Each dataElement As Element In dataSection.DataElements
                dataElement.Dispose()
            Next
        Next

        Me.DocumentPages.Close()
        ' After Close these members are Nothing, so the document cannot be used again.
        Me.DocumentPages = Nothing

        ' Elements were disposed above while still reachable, because this call clears the
        ' sections.
        DocumentData.Close()
        DocumentData = Nothing

        Me.UndoRedo.Close()
        Me.UndoRedo = Nothing

        Me.DocInterface.Dispose()
        Me.DocInterface = Nothing
        If Not m_myGraphics Is Nothing Then m_myGraphics.Dispose()
        If Not MyPrintDocument Is Nothing Then MyPrintDocument.Dispose()
    End Sub

#End Region

End Class
End Namespace
