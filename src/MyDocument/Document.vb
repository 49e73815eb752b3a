Option Strict On
Option Explicit On

Imports System.Drawing.Printing
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Properties.XmlUtilities

Namespace MyDocument
Partial Public Class Document

#Region " Events "
    Public Event OnDocumentChanged As EventHandler(Of EventArgs.MyEventArgs)

    ''' <summary>
    ''' The event is raised before the flag is set, so handlers still see the previous
    ''' DocumentChanged value.
    ''' </summary>
    Private Sub DoDocumentChanged()
        RaiseEvent OnDocumentChanged(Me, New EventArgs.MyEventArgs())
        DocumentChanged = True
    End Sub
#End Region

    Public Sub New()

    End Sub

#Region " Private Members "
    Private m_isTemplate As Boolean

    Private m_evenOrOddPages As Boolean
    Private m_printPageCount As Integer
    Private m_printKey As Boolean
    Private m_answerKey As Boolean

    Private m_setNumbering() As String

    Private m_myGraphics As Graphics

    'PRINT
    Private WithEvents MyPrintDocument As New PrintDocument

    Private _currentPageIndex As Integer

    Private _openingSavedDocument As Boolean

    Private _blockUndoAdd As Boolean

    Private _documentData As New DocumentData
    Private _documentDisplay As New DocumentDisplay
    Private _undoRedo As New UndoRedo
    Private _documentPages As New DocumentPages


    Private _key As String = String.Empty         'key used by the Command Dictionary in the form
    Private _name As String = String.Empty     'name used to display in the tabs and titles

    Private WithEvents _docInterface As New DocumentUI

    Private _filePath As String = String.Empty

    Private _documentZoom As Decimal = 0.7D

    Private _documentChanged As Boolean
#End Region

#Region " Public Propertes "
    Public Property CurrentPageIndex() As Integer
        Get
            Return _currentPageIndex
        End Get
        Set(ByVal Value As Integer)
            _currentPageIndex = Value
        End Set
    End Property

    Public Property OpeningSavedDocument() As Boolean
        Get
            Return _openingSavedDocument
        End Get
        Set(ByVal Value As Boolean)
            _openingSavedDocument = Value
        End Set
    End Property

    Public Property BlockUndoAdd() As Boolean
        Get
            Return _blockUndoAdd
        End Get
        Set(ByVal Value As Boolean)
            _blockUndoAdd = Value
        End Set
    End Property

    Public Property DocumentData() As DocumentData
        Get
            Return _documentData
        End Get
        Set(ByVal Value As DocumentData)
            _documentData = Value
        End Set
    End Property

    Public Property DocumentDisplay() As DocumentDisplay
        Get
            Return _documentDisplay
        End Get
        Set(ByVal Value As DocumentDisplay)
            _documentDisplay = Value
        End Set
    End Property

    Public Property UndoRedo() As UndoRedo
        Get
            Return _undoRedo
        End Get
        Set(ByVal Value As UndoRedo)
            _undoRedo = Value
        End Set
    End Property

    Public Property DocumentPages() As DocumentPages
        Get
            Return _documentPages
        End Get
        Set(ByVal Value As DocumentPages)
            _documentPages = Value
        End Set
    End Property


    Friend Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal Value As String)
            _key = Value
        End Set
    End Property

    Friend Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = value
        End Set
    End Property


    Public Property DocInterface() As DocumentUI
        Get
            Return _docInterface
        End Get
        Set(ByVal Value As DocumentUI)
            _docInterface = Value
        End Set

    End Property

    Friend Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal Value As String)
            _filePath = Value
        End Set

    End Property


    Friend Property DocumentZoom() As Decimal
        Get
            Return _documentZoom
        End Get
        Set(ByVal Value As Decimal)
            _documentZoom = Value
        End Set
    End Property

    Friend Property DocumentChanged() As Boolean
        Get
            Return _documentChanged
        End Get
        Set(ByVal Value As Boolean)
            _documentChanged = Value
        End Set
    End Property
#End Region

#Region " SETUP - AddHandlers, SetupDocumentAfterOpen "
    ''' <summary>
    ''' Each call adds another subscription, so call this once per document. Only
    ''' AccessViolationException is caught; any other error from the property grid goes to the
    ''' caller.
    ''' </summary>
    Private Sub AddHandlers()
        Try
            AddHandler Me.DocInterface.ElementPropertyGrid.OnDocumentRefresh, AddressOf OnDocumentRefresh
            AddHandler Me.DocInterface.ElementPropertyGrid.OnExerciseSetGenerate, AddressOf OnExerciseSetGenerate
            AddHandler Me.DocInterface.ElementPropertyGrid.OnExerciseSetUpdate, AddressOf OnExerciseSetUpdate
            AddHandler Me.DocInterface.ElementPropertyGrid.OnExerciseSetUpdateSecondary, AddressOf OnExerciseSetUpdateSecondary
            AddHandler Me.DocInterface.ElementPropertyGrid.OnEdit, AddressOf OnEdit
        Catch e As AccessViolationException
        End Try
    End Sub

    ''' <summary>
    ''' SetupNewDocument ignores the load results. A missing or unreadable settings, header or
    ''' footer file leaves the current property values in place.
    ''' </summary>
    Friend Sub SetupNewDocument()
        Me.DocInterface.PicBoxDisplay.Hide()

        LoadDocumentProperties()
        LoadDefaultHeaderProperties()
        LoadDefaultFooterProperties()

        LoadCurrentPrintProperties()

        AddHandlers()
        GetPrintSettings()

        ' Header and footer are built only after the default header and footer files have been
        ' read into Properties. The first page is added only after both are built.
        Me.DocumentPages.ConstructHeader(Me.DocumentData.Properties.Header)
        Me.DocumentPages.ConstructFooter(Me.DocumentData.Properties.Footer)
        Me.DocumentPages.AddNewPage()

        ' The undo baseline is taken last, so it already holds the loaded defaults and the first
        ' page.
        Me.UndoRedo.SetCurrent(Me.DocumentData)

    End Sub

    Private Function LoadDocumentProperties() As Boolean
        Dim msg As String = String.Empty
        Dim fs As System.IO.FileStream = Nothing
        Dim iterator As XPathNodeIterator
        Dim nav As XPathNavigator

        Dim msgOpen As String
        Dim xmlDoc As New XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities.
        xmlDoc.XmlResolver = Nothing

        ' SaveSettings writes this same file. Tag names and the namespace string must match on
        ' both sides, but SelectDescendants finds them at any depth.
        msg = AcquireApplicationDataPath() & "\docsettings.xml"

        If Not System.IO.File.Exists(msg) Then
            Return False
        End If

        ' Check to see if file exists.
        msgOpen = Utilities.OpenFileStreamReadOnly(fs, msg)
        ' An empty message means the stream opened; any text is an error message.
        If Not msgOpen = String.Empty Then
            Return False
        End If

        Try
            ' Load XML file.
            xmlDoc.Load(fs)
        Catch ex As Xml.XmlException
            Return False
        End Try

        nav = xmlDoc.CreateNavigator()


        ' Select ‘info’ node.
        iterator = nav.SelectDescendants("Info", "http://www.zallalor.com", True)

        ' No need for error checking since schema loads default value. Can step 
        ' through its children of the element.
        iterator.MoveNext()

        ' Select children of ‘info’.
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' Make sure there are children before attempting to read them.
        If iterator.Count > 0 Then
            ReadApplicationInfo(iterator)
        End If

        ' Select ‘Properties’ node.
        iterator = nav.SelectDescendants("Properties", "http://www.zallalor.com", True)

        ' No need for error checking since schema loads default value. Can step 
        ' through its children of the element.
        iterator.MoveNext()

        ' Select children of ‘Properties’.
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' Make sure there are children before attempting to read them.
        If iterator.Count > 0 Then
            ReadDocumentProperties(iterator)
        End If

        ' Close file stream.
        fs.Close()


    End Function

    Private Function LoadDefaultHeaderProperties() As Boolean
        Dim msg As String = String.Empty
        Dim fs As System.IO.FileStream = Nothing
        Dim iterator As XPathNodeIterator
        Dim nav As XPathNavigator

        Dim msgOpen As String
        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing

        msg = AcquireApplicationDataPath() & "\header.xml"

        If Not System.IO.File.Exists(msg) Then
            Return False
        End If

        ' Check to see if file exists.
        msgOpen = Utilities.OpenFileStreamReadOnly(fs, msg)
        If Not msgOpen = String.Empty Then
            Return False
        End If

        Try
            ' Load XML file.
            xmlDoc.Load(fs)
        Catch ex As Xml.XmlException
            Return False
        End Try

        nav = xmlDoc.CreateNavigator()

        ' Select ‘info’ node.
        iterator = nav.SelectDescendants("Info", "http://www.zallalor.com", True)

        ' No need for error checking since schema loads default value. Can step 
        ' through its children of the element.
        iterator.MoveNext()

        ' Select children of ‘info’.
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' Make sure there are children before attempting to read them.
        If iterator.Count > 0 Then
            ReadApplicationInfo(iterator)
        End If

        ' Select ‘Properties’ node.
        iterator = nav.SelectDescendants("Properties", "http://www.zallalor.com", True)

        ' No need for error checking since schema loads default value. Can step 
        ' through its children of the element.
        iterator.MoveNext()

        ' Select children of ‘Properties’.
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' Make sure there are children before attempting to read them.
        If iterator.Count > 0 Then
            ' Only the Properties children go to the header reader. Info children pass through
            ' ReadApplicationInfo, which ignores their values.
            Me.DocumentData.Properties.ReadHeaderProperties(iterator)
        End If

        ' Close file stream.
        fs.Close()


    End Function

    Private Function LoadDefaultFooterProperties() As Boolean
        Dim msg As String = String.Empty
        Dim fs As System.IO.FileStream = Nothing
        Dim iterator As XPathNodeIterator
        Dim nav As XPathNavigator

        Dim msgOpen As String
        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing

        msg = AcquireApplicationDataPath() & "\footer.xml"

        If Not System.IO.File.Exists(msg) Then
            Return False
        End If

        ' Check to see if file exists.
        msgOpen = Utilities.OpenFileStreamReadOnly(fs, msg)
        If Not msgOpen = String.Empty Then
            Return False
        End If

        Try
            ' Load XML file.
            xmlDoc.Load(fs)
        Catch ex As Xml.XmlException
            Return False
        End Try

        nav = xmlDoc.CreateNavigator()

        ' Select ‘info’ node.
        iterator = nav.SelectDescendants("Info", "http://www.zallalor.com", True)

        ' No need for error checking since schema loads default value. Can step 
        ' through its children of the element.
        iterator.MoveNext()

        ' Select children of ‘info’.
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' Make sure there are children before attempting to read them.
        If iterator.Count > 0 Then
            ReadApplicationInfo(iterator)
        End If

        ' Select ‘Properties’ node.
        iterator = nav.SelectDescendants("Properties", "http://www.zallalor.com", True)

        ' No need for error checking since schema loads default value. Can step 
        ' through its children of the element.
        iterator.MoveNext()

        ' Select children of ‘Properties’.
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' Make sure there are children before attempting to read them.
        If iterator.Count > 0 Then
            ' Only the Properties children go to the footer reader. Info children pass through
            ' ReadApplicationInfo, which ignores their values.
            Me.DocumentData.Properties.ReadFooterProperties(iterator)
        End If

        ' Close file stream.
        fs.Close()
    End Function

    Private Sub LoadCurrentPrintProperties()
        ' The direction of the copy depends on the flag. While it is False, this document's print
        ' settings overwrite the global ones, and this branch leaves the flag unchanged. While it
        ' is True, the global settings replace the document's.
        If Not Workspace.GlobalPrintSettingsActive Then
            ' The same twelve fields are copied in both branches. A new print setting field has to
            ' be added to both lists.
            GlobalSettings.PrintSettings.PrinterName = Me.DocumentPages.PrintSettings.PrinterName
            GlobalSettings.PrintSettings.PaperName = Me.DocumentPages.PrintSettings.PaperName
            GlobalSettings.PrintSettings.PaperSourceName = Me.DocumentPages.PrintSettings.PaperSourceName
            GlobalSettings.PrintSettings.PaperWidth = Me.DocumentPages.PrintSettings.PaperWidth
            GlobalSettings.PrintSettings.PaperHeight = Me.DocumentPages.PrintSettings.PaperHeight
            GlobalSettings.PrintSettings.BoundsWidth = Me.DocumentPages.PrintSettings.BoundsWidth
            GlobalSettings.PrintSettings.BoundsHeight = Me.DocumentPages.PrintSettings.BoundsHeight
            GlobalSettings.PrintSettings.Landscape = Me.DocumentPages.PrintSettings.Landscape
            GlobalSettings.PrintSettings.MarginsLeft = Me.DocumentPages.PrintSettings.MarginsLeft
            GlobalSettings.PrintSettings.MarginsTop = Me.DocumentPages.PrintSettings.MarginsTop
            GlobalSettings.PrintSettings.MarginsRight = Me.DocumentPages.PrintSettings.MarginsRight
            GlobalSettings.PrintSettings.MarginsBottom = Me.DocumentPages.PrintSettings.MarginsBottom
        Else
            Me.DocumentPages.PrintSettings.PrinterName = GlobalSettings.PrintSettings.PrinterName
            Me.DocumentPages.PrintSettings.PaperName = GlobalSettings.PrintSettings.PaperName
            Me.DocumentPages.PrintSettings.PaperSourceName = GlobalSettings.PrintSettings.PaperSourceName
            Me.DocumentPages.PrintSettings.PaperWidth = GlobalSettings.PrintSettings.PaperWidth
            Me.DocumentPages.PrintSettings.PaperHeight = GlobalSettings.PrintSettings.PaperHeight
            Me.DocumentPages.PrintSettings.BoundsWidth = GlobalSettings.PrintSettings.BoundsWidth
            Me.DocumentPages.PrintSettings.BoundsHeight = GlobalSettings.PrintSettings.BoundsHeight
            Me.DocumentPages.PrintSettings.Landscape = GlobalSettings.PrintSettings.Landscape
            Me.DocumentPages.PrintSettings.MarginsLeft = GlobalSettings.PrintSettings.MarginsLeft
            Me.DocumentPages.PrintSettings.MarginsTop = GlobalSettings.PrintSettings.MarginsTop
            Me.DocumentPages.PrintSettings.MarginsRight = GlobalSettings.PrintSettings.MarginsRight
            Me.DocumentPages.PrintSettings.MarginsBottom = GlobalSettings.PrintSettings.MarginsBottom
            Workspace.GlobalPrintSettingsActive = True
        End If
    End Sub
#End Region

#Region " SaveDocument "
    Friend Function SaveSettings() As Boolean
        Dim outStream As System.IO.FileStream

        ' Get a stream where we can output the file.
        Try
            ' File.Create truncates an existing file, so the previous settings are lost as soon as
            ' this succeeds.
            outStream = System.IO.File.Create(AcquireApplicationDataPath() & "\docsettings.xml")
        Catch e As ArgumentNullException
            Return False
        Catch e As ArgumentException
            Return False
        Catch e As UnauthorizedAccessException
            Return False
        Catch e As NotSupportedException
            Return False
        Catch e As System.IO.DirectoryNotFoundException
            Return False
        Catch e As System.IO.PathTooLongException
            Return False
        Catch e As System.IO.FileNotFoundException
            Return False
        Catch e As System.IO.IOException
            Return False
        End Try

        ' XmlTextWriter is the easinest way to save 
        ' the data in XML format.
        Dim textWriter As New XmlTextWriter(outStream, System.Text.Encoding.Unicode)
        ' The document is written as UTF-16 with four-space indentation.
        textWriter.Formatting = Formatting.Indented
        textWriter.Indentation = 4

        ' The Save method is implemented as a set of “WriteXXX”
        ' methods to save each object to the XML file.
        textWriter.WriteStartDocument()
        ' The first node will be written by hand as a comment.
        textWriter.WriteComment(My.Resources.TextCompanyWebsite)
        textWriter.WriteComment(My.Resources.TextCompanyEmail)
        textWriter.WriteComment(My.Resources.MessageXMLWarning)
        ' The rest of the data is written by the called methods.

        textWriter.WriteStartElement("Document", "http://www.zallalor.com")

        ' Writing continues on the writer that WriteApplicationInfo returns.
        textWriter = WriteApplicationInfo(textWriter)

        textWriter.WriteStartElement("Properties", "http://www.zallalor.com")

        DocumentData.Properties.WriteGeneralProperties(textWriter)
        DocumentData.Properties.WritePropertyExpansionProperties(textWriter)

        ' The tag name must match the "PrintSettings" name that ReadDocumentProperties reads.
        WriteProperties(textWriter, Me.DocumentPages.PrintSettings, "PrintSettings")

        ' This closes Properties; the next WriteEndElement closes Document.
        textWriter.WriteEndElement()


        ' Close the XML file.
        textWriter.WriteEndElement()
        ' WriteEndDocument closes any elements still open before the stream is flushed and closed.
        textWriter.WriteEndDocument()
        textWriter.Flush()
        outStream.Close()

        Return True

    End Function

#End Region

#Region " Open Document "
    Friend Sub SetupAfterOpenFromFile()
        Dim dataElement As Element
        Dim s As Section

        IncrementProgressBar(2)

        Me.DocInterface.PicBoxDisplay.Hide()

        GetPrintSettings()

        AddHandlers()

        'Add Element Keys 
        For Each s In Me.DocumentData.Sections
            For Each dataElement In s.DataElements
                ' Keys are not taken from the file. Each element gets one from its Name here,
                ' before SetupAfterOpen uses the page inside width.
                dataElement.Key = GetElementKey(dataElement.Name)
                dataElement.SetupAfterOpen(Me.DocumentPages.PageInsideWidth)
            Next
        Next

        'Set TemplateEditor and select first control
        If Me.DocumentData.Sections.Count > 0 Then
            ' This resets the active section that ReadSections left on the last one read, so the
            ' first section and its first element start out selected.
            Me.DocumentData.ActiveDataSectionIndex = 0

            Dim aSection As Section = Me.AcquireActiveDataSection()

            If aSection.DataElements.Count > 0 Then
                aSection.ActiveDataElementIndex = 0

                Dim aElement As Element = aSection.AcquireActiveDataElement()

                Me.DocumentData.SelectedObject = aElement

                Me.DocInterface.LoadElementPropertyGrid(aElement)
            Else
                ' A section with no elements is selected itself. With no sections at all,
                ' SelectedObject keeps its previous value.
                Me.DocumentData.SelectedObject = aSection
            End If
        End If

        Me.RefreshAllElementsAndBuild()

        ' The flag is cleared last, so whatever the setup steps above set, a freshly opened
        ' document starts out unchanged.
        DocumentChanged = False
    End Sub

    'Assumes file validity was verified and file exists
    Public Function Open(ByVal filePath As String, ByVal isTemplate As Boolean) As Boolean
        Dim msg As String = String.Empty
        Dim fs As System.IO.FileStream = Nothing
        Dim iterator As XPathNodeIterator
        Dim nav As XPathNavigator

        ' This must be set before ReadSections runs, because ReadElements passes it to every
        ' CustomTextElement it creates.
        m_isTemplate = isTemplate

        ' Check to see if file exists.
        msg = OpenFileStreamReadWrite(fs, filePath)
        ' If read-write opening fails, the file is tried again read-only. This lets read-only or
        ' shared files still open.
        If Not msg = String.Empty Then
            msg = Utilities.OpenFileStreamReadOnly(fs, filePath)
            If Not msg = String.Empty Then
                ' Unable to read file.
                ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened + " " + msg)
                Return False
            End If
        End If

        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing
        Try
            ' Load XML file.
            xmlDoc.Load(fs)
        Catch xmlEx As XmlException
            ' Attempt to open the file failed.
            ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened + " " & _
                xmlEx.Message + " " + xmlEx.StackTrace)
            ' Close file stream.
            fs.Close()
            ' The stream is closed before returning, so the file is not left open after a parse
            ' failure.
            Return False
        End Try

        Me.IncrementProgressBar(2)

        nav = xmlDoc.CreateNavigator()

        ' Select ‘info’ node.
        iterator = nav.SelectDescendants("Info", "http://www.zallalor.com", True)

        ' No need for error checking since schema loads default value. Can step 
        ' through its children of the element.
        iterator.MoveNext()

        ' Select children of ‘info’.
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' Make sure there are children before attempting to read them.
        If iterator.Count > 0 Then
            If Not ReadApplicationInfo(iterator) Then
                fs.Close()
                HideProgressBar()
                Return False
            End If
        End If

        ' Select ‘Properties’ node.
        iterator = nav.SelectDescendants("Properties", "http://www.zallalor.com", True)

        ' Make sure there are children before attempting to read them.
        iterator.MoveNext()

        ' Select children of ‘Properties’.
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' Make sure there are children before attempting to read them.
        If iterator.Count > 0 Then
            ReadDocumentProperties(iterator)
        End If


        ' Select ‘Sections’ node.
        iterator = nav.SelectDescendants("Sections", "http://www.zallalor.com", True)

        ' Make sure there are children before attempting to read them.
        iterator.MoveNext()

        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        ' Make sure there are children before attempting to read them.
        If iterator.Count > 0 Then
            ReadSections(iterator)
        End If

        ' Need to check if it loaded.
        fs.Close()

        Return True

    End Function


    ' File Info
    Private Shared Function ReadApplicationInfo( _
        ByVal iterator As XPathNodeIterator) As Boolean
        ' The loop only steps past the version and application entries; none of their values are
        ' stored.
        While iterator.MoveNext()
            Dim name As String = iterator.Current.Name
            Select Case name
                Case "application"
                    ' No nothing
                Case "versionMajor"
                ' Do nothing versionMajor Is constant in this version of the program, but the document file will include it.
                Case "versionMinor"
                ' Do nothing versionMinor is constant in this version of the program, but the document file will include it.
                Case "versionBuild"
                ' Do nothing versionBuild is constant in this version of the program, but the document file will include it.
                Case "versionRevision"
                ' Do nothing versionRevision is constant in this version of the program, but the document file will include it.
            End Select

        End While

        Return True

    End Function

    ' Properties
    Private Function ReadDocumentProperties(ByVal iterator As XPathNodeIterator) As Boolean

        DocumentData.Properties.ReadProperties(iterator)
        ' Print settings are read from the same Properties child iterator under the
        ' "PrintSettings" name that SaveSettings writes.
        ReadProperties(iterator, Me.DocumentPages.PrintSettings, "PrintSettings")

    End Function

    ' Sections
    Friend Sub ReadSections(ByVal iterator As XPathNodeIterator)
        ' Builds one section for each child of Sections, fills it with its elements and adds it to
        ' DocumentData.
        Dim val As String = String.Empty
        Dim it2 As XPathNodeIterator
        Dim newSection As Section
        newSection = Nothing

        ' Sections are appended to the existing list and nothing is cleared here. Each one becomes
        ' active as it is added, so the last one read ends up active.
        While iterator.MoveNext()
            it2 = iterator.Current.SelectChildren(XPathNodeType.Element)
            ' SelectChildren leaves the new iterator on the section node itself until MoveNext is
            ' called, so Current.Name here is the tag of the section being read.
            val = it2.Current.Name

            Select Case val
                ' Both the current and the older tag names map to the same class. Any unknown tag
                ' falls back to a one-column section instead of failing.
                Case "SectionOneColumn", "OneColumn"
                    newSection = New OneColumnSection
                Case "SectionTwoColumn", "TwoColumn"
                    newSection = New TwoColumnSection
                Case "SectionAutoFlow", "AutoColumn"
                    newSection = New AutoColumnSection
                Case Else
                    newSection = New OneColumnSection
            End Select

            ' The section gets the unmoved child iterator, so it reads its own children from the
            ' start.
            newSection.ReadElement(it2)

            ' Check if there are any textblocks, exercise sets or images to add
            ' to this section.
            Dim it3 As XPathNodeIterator = it2.Current.SelectDescendants("Elements", "http://www.zallalor.com", True)
            ' No need for error checking since schema loads default value.
            it3.MoveNext()
            ' The section's Elements node is found among all its descendants, so its nesting depth
            ' inside the section does not matter.
            it3 = it3.Current.SelectChildren(XPathNodeType.Element)
            If it3.Count > 0 Then
                ReadElements(it3, newSection)
            End If
            DocumentData.Sections.Add(newSection)
            DocumentData.ActiveDataSectionIndex = newSection.Index
        End While

    End Sub

    ' Elements
    Friend Sub ReadElements(ByVal iterator As XPathNodeIterator, ByVal newSection As Section)

        Dim newElement As Element = Nothing
        Dim val As String = String.Empty

        While iterator.MoveNext()
            Dim it3 As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            ' As in ReadSections, Current is still the element node before any MoveNext, so val is
            ' that element's tag name and decides which class is built.
            val = it3.Current.Name
            Select Case val
                Case "LineElement"
                    newElement = New LineElement
                Case "TextBlockElement"
                    newElement = New TextElement
                Case "TitleElement"
                    newElement = New TitleElement
                Case "ImageElement"
                    newElement = New ImageElement
                ' Older files use QuoteElement and LineSpace; they load as the current classes.
                Case "QuoteElement", "CustomTextElement"
                    newElement = New CustomTextElement(m_isTemplate)
                Case "LineSpace", "LineSpaceElement"
                    newElement = New LineSpaceElement
                Case "NumberLineElement"
                    newElement = New NumberLineElement
                Case "FractionLineElement"
                    newElement = New FractionLineElement
                Case Else
                    ' Every tag not listed above is treated as an exercise set class name and is
                    ' created by reflection.
                    newElement = GetExerciseSet(val)
            End Select

            ' Tags that give no instance are dropped without a message, and the rest of the
            ' section still loads.
            If newElement IsNot Nothing Then
                newElement.ReadElement(it3)
                newSection.DataElements.Add(newElement)
            End If

        End While


    End Sub

    ''' <summary>
    ''' Turns a tag name into an exercise set instance by its full class name.
    ''' </summary>
    Private Shared Function GetExerciseSet(ByVal className As String) As Element
        ' Example: a tag "MultipleOperations" becomes
        ' "ZallaLor.MathResourceStudio.MultipleOperations", and HandleClassNameChanges then maps
        ' it to "ZallaLor.MathResourceStudio.AdvancedOps.MultipleOperations".
        Dim classPathName As String = "ZallaLor.MathResourceStudio." + className
        'HandleClassNameChanges allows for class names to change between different versions of the application
        'This way old files can still be opened
        classPathName = HandleClassNameChanges(classPathName)

        ' CType throws InvalidCastException if the created object is not an Element. A Nothing
        ' result stays Nothing, and ReadElements then skips that element.
        Return CType(CreateInstance(classPathName), Element)
    End Function

    'Every time the name of an ExerciseSet class changes this function must updated
    Private Shared Function HandleClassNameChanges(ByVal className As String) As String

        ' Keys are full class names, including the namespace prefix added in GetExerciseSet. Each
        ' renamed class needs its old full name mapped to its new one here, or older files stop
        ' loading that element.
        Select Case className
            Case "ZallaLor.MathResourceStudio.MultipleOperations"
                Return "ZallaLor.MathResourceStudio.AdvancedOps.MultipleOperations"
            Case Else
                'If no class name changes then just return the class name
                Return className
        End Select
    End Function
#End Region

End Class
End Namespace
