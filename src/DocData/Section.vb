' Holds the state shared by every kind of document section: its type and column label, page start,
' the active segment, column and data element, background color, padding, border, column layout
' values and the ordered collection of data elements. The protected constructor zeroes padding and
' border width before a derived constructor fills in the type. ProcessNewElement and
' PasteNewElement insert an element relative to the active one, stamp it with this section's index
' and the active column, and make it the new active element. The Clone overload finishes a derived
' class's MemberwiseClone by replacing the element collection, border and padding that the copy
' would otherwise share.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.Properties.Common
Imports ZallaLor.MathResourceStudio.Enums
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports VisualHint.SmartPropertyGrid

Namespace DocData
Public MustInherit Class Section
    Inherits DocObject

#Region " Attributes "

    Private _sectionType As SectionTypeEnumeration
    Private _columnType As String = String.Empty
    Private _pageStart As Integer
    Private _activeSegmentIndex As Integer
    ''' <summary>
    ''' Copied onto each inserted element as its AssignedColumnIndex.
    ''' </summary>
    Private _activeSegmentColumnIndex As Integer
    Private _backgroundColor As Color = Color.White
    Private _padding As New PaddingProperties
    Private _border As New BorderProperties
    Private _dataElements As New ElementCollection
    ''' <summary>
    ''' Used as a position in _dataElements; both insertion methods reset it to the inserted
    ''' element's Index.
    ''' </summary>
    Private _activeDataElementIndex As Integer
    Private _columnSpacing As Integer = 16
    Private _columnWidth As Integer = 50

#End Region ' Attributes

#Region " Properties "

    Public Property SectionType() As SectionTypeEnumeration
        Get
            Return _sectionType
        End Get
        Set(ByVal Value As SectionTypeEnumeration)
            _sectionType = Value
        End Set
    End Property

    Public Property ColumnType() As String
        Get
            Return _columnType
        End Get
        Set(ByVal Value As String)
            _columnType = Value
        End Set
    End Property

    Public Property PageStart() As Integer
        Get
            Return _pageStart
        End Get
        Set(ByVal Value As Integer)
            _pageStart = Value
        End Set
    End Property

    Public Property ActiveSegmentIndex() As Integer
        Get
            Return _activeSegmentIndex
        End Get
        Set(ByVal Value As Integer)
            _activeSegmentIndex = Value
        End Set
    End Property

    Public Property ActiveSegmentColumnIndex() As Integer
        Get
            Return _activeSegmentColumnIndex
        End Get
        Set(ByVal Value As Integer)
            _activeSegmentColumnIndex = Value
        End Set
    End Property

    <Browsable(True), ForceEditor(), Editor(GetType(EditorColor), GetType(UITypeEditor))> Public Property BackgroundColor() As Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal Value As Color)
            _backgroundColor = Value
        End Set
    End Property

    Public Property Padding() As PaddingProperties
        Get
            Return _padding
        End Get
        Set(ByVal Value As PaddingProperties)
            _padding = Value
        End Set
    End Property

    Public Property Border() As BorderProperties
        Get
            Return _border
        End Get
        Set(ByVal Value As BorderProperties)
            _border = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so callers cannot replace the collection; only the Clone overload swaps the
    ''' backing field directly.
    ''' </summary>
    Public ReadOnly Property DataElements() As ElementCollection
        Get
            Return _dataElements
        End Get
    End Property

    Public Property ActiveDataElementIndex() As Integer
        Get
            Return _activeDataElementIndex
        End Get
        Set(ByVal Value As Integer)
            _activeDataElementIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' The 0 to 100 range lives only in the validator attribute read by the property grid; the
    ''' setter stores any value, so code that assigns directly has to keep within that range itself.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 100}), Browsable(True)> Public Property ColumnSpacing() As Integer
        Get
            Return _columnSpacing
        End Get
        Set(ByVal Value As Integer)
            _columnSpacing = Value
        End Set
    End Property

    ''' <summary>
    ''' As with ColumnSpacing, the 20 to 80 range comes from the grid's validator, not from the
    ''' setter.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {20, 80})> Public Property ColumnWidth() As Integer
        Get
            Return _columnWidth
        End Get
        Set(ByVal Value As Integer)
            _columnWidth = Value
        End Set
    End Property

#End Region ' Properties

#Region " Methods "

    Protected Sub New()
        ObjectType = ObjectTypeEnumeration.Section

        ' The base constructor runs before a derived one, so these zero values are in place before
        ' SectionType and ColumnType are set.
        Padding.Left = 0
        Padding.Right = 0
        Padding.Top = 0
        Padding.Bottom = 0
        Border.LineWidth = 0
    End Sub

    Public Function AcquireActiveDataElement() As Element

        ' An empty collection yields Nothing; otherwise ActiveDataElementIndex is used as a
        ' position without a range check, so it must point at an existing element.
        If DataElements.Count < 1 Then Return Nothing

        Return DataElements.Item(ActiveDataElementIndex)

    End Function

    Public Sub ProcessNewElement(ByVal newElement As Element)

        If newElement Is Nothing Then Throw New ArgumentNullException("newElement")

        ' The active element's own Index, not ActiveDataElementIndex, picks the insertion point,
        ' and with no element the new one is appended. Example: with elements at 0, 1 and 2 and
        ' element 1 active, the new element goes to position 2.
        Dim currentElement As Element = AcquireActiveDataElement()

        If currentElement Is Nothing Then
            DataElements.Add(newElement)
        Else
            DataElements.InsertAfter(currentElement.Index, newElement)
        End If
        newElement.SectionIndex = Index
        newElement.AssignedColumnIndex = ActiveSegmentColumnIndex

        ' newElement.Index is read after insertion, so this relies on the collection having given
        ' the element its new position.
        ActiveDataElementIndex = newElement.Index

    End Sub

    Public Sub PasteNewElement(ByVal newElement As Element, ByVal position As PastePositionEnumeration)

        If newElement Is Nothing Then Throw New ArgumentNullException("newElement")

        ' Pasting uses ActiveDataElementIndex directly and can place the element on either side of
        ' it; any position value other than PasteAfter inserts before.
        If DataElements.Count > 0 Then
            If position = PastePositionEnumeration.PasteAfter Then
                DataElements.InsertAfter(ActiveDataElementIndex, newElement)
            Else
                DataElements.InsertBefore(ActiveDataElementIndex, newElement)
            End If
        Else
            DataElements.Add(newElement)
        End If

        newElement.SectionIndex = Index
        newElement.AssignedColumnIndex = ActiveSegmentColumnIndex

        ActiveDataElementIndex = newElement.Index

    End Sub

    Public Overloads Function Clone(ByVal clonedSection As Section) As Section

        ' Expects a MemberwiseClone of Me, whose fields still point at this section's collection,
        ' border and padding.
        If clonedSection Is Nothing Then Throw New ArgumentNullException("clonedSection")

        Dim elements As New ElementCollection
        Dim wElem As Element
        ' Each element's Clone goes into a new collection, so adding or removing elements on the
        ' copy leaves this section's list untouched.
        For Each wElem In Me.DataElements
            elements.Add(CType(wElem.Clone, Element))
        Next
        ' The field is assigned directly because DataElements has no setter.
        clonedSection._dataElements = elements

        ' Clone Properties
        clonedSection.Border = CType(Me.Border.Clone, Properties.Common.BorderProperties)
        clonedSection.Padding = CType(Me.Padding.Clone, Properties.Common.PaddingProperties)

        Return clonedSection

    End Function

#End Region ' Methods

End Class
End Namespace
