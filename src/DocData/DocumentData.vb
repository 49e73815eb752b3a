' Holds the editable state of one document: its sections, its document properties, the index of
' the active section and the selected object. Clone builds a copy whose sections, properties and
' selected object are separate clones. Close empties the section list and drops the other
' references.
Imports System.ComponentModel

Namespace DocData
Public Class DocumentData
    Implements ICloneable

#Region "Business and Support Objects"
    ''' <summary>
    ''' Position of the active section within Sections; it is stored as given and is not checked
    ''' against the collection's size.
    ''' </summary>
    Private _activeDataSectionIndex As Integer
    Private _selectedObject As DocObject
    Private _sections As SectionCollection
    Private _properties As MyDocumentProperties

#End Region

#Region "Constructs"

    Public Sub New()

        _sections = New SectionCollection
        _properties = New MyDocumentProperties

    End Sub

#End Region

#Region "Properties"

    Public Property ActiveDataSectionIndex() As Integer
        Get
            Return _activeDataSectionIndex
        End Get
        Set(ByVal Value As Integer)
            _activeDataSectionIndex = Value
        End Set
    End Property
    Public Property SelectedObject() As DocObject
        Get
            Return _selectedObject
        End Get
        Set(ByVal Value As DocObject)
            _selectedObject = Value
        End Set
    End Property
    Public ReadOnly Property Sections() As SectionCollection
        Get
            Return Me._sections
        End Get
    End Property
    Public Property Properties() As MyDocumentProperties
        Get
            Return _properties
        End Get
        Set(ByVal value As MyDocumentProperties)
            _properties = value
        End Set
    End Property
#End Region

    Public Function Clone() As Object Implements ICloneable.Clone

        Dim newCopy As DocumentData
        ' MemberwiseClone copies the index by value but leaves every reference field shared with
        ' the original, so the steps below replace them with clones.
        newCopy = CType(Me.MemberwiseClone(), DocumentData)

        If Not Me.SelectedObject Is Nothing Then newCopy.SelectedObject = CType(Me.SelectedObject.Clone, DocObject)

        newCopy.Properties = CType(Me.Properties.Clone(), MyDocumentProperties)

        Dim newSections As New SectionCollection

        ' Each section is cloned into a new collection in the same order, so the copied index
        ' still points at the matching section.
        For Each dataSection As Section In Me.Sections
            newSections.Add(CType(dataSection.Clone(), Section))
        Next
        newCopy._sections = newSections
        'Return a reference to the newDocment
        Return newCopy
    End Function

    ''' <summary>
    ''' Properties is Nothing after this, so Clone, which calls Properties.Clone, must not follow
    ''' Close.
    ''' </summary>
    Public Sub Close()
        Me.Sections.Clear()
        Me.SelectedObject = Nothing
        Me.Properties = Nothing
    End Sub

End Class
End Namespace
