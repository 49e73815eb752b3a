' Serves as the abstract base for serializable document objects, giving each an index, a key, an
' object type and a collection recording which property-grid entries are expanded. Subclasses must
' supply Clone and may override GetProperties and the four XML read and write hooks. The base
' versions of those hooks only write or read the expansion collection under the PropertyExpansion
' element. CloneBase lets a subclass's Clone give its copy a separate expansion collection, and
' disposal follows the standard dispose pattern but only records that it happened.
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties

Namespace DocData
<Serializable()>
Public MustInherit Class DocObject
    Implements ICloneable, IDisposable

#Region "Member Variables"
    ''' <summary>
    ''' Excluded from serialization, so after deserialization this field is Nothing rather than a
    ''' new collection; CloneBase checks for that case.
    ''' </summary>
    <NonSerialized()>
    Private _propertyExpansionInfo As New TCollection(Of Grid.PropertyExpansionInfoItem)
    Private _index As Integer
    Private _key As String = String.Empty
    Private _objectType As ObjectTypeEnumeration
#End Region

#Region "Public Properties"
    Public ReadOnly Property PropertyExpansionInfo() As TCollection(Of Grid.PropertyExpansionInfoItem)
        Get
            Return _propertyExpansionInfo
        End Get
    End Property

    Public Overridable Sub GetProperties(ByVal propGrid As PropertyGrid)

    End Sub

    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    Public Property ObjectType() As ObjectTypeEnumeration
        Get
            Return _objectType
        End Get
        Set(ByVal value As ObjectTypeEnumeration)
            _objectType = value
        End Set
    End Property
#End Region

#Region "Constructor"
    Protected Sub New()

    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Replaces the collection reference with the caller's object instead of copying its items, so
    ''' later changes through either reference show up in both.
    ''' </summary>
    Public Sub AddPropertyExpansionInfo(ByVal collection As TCollection(Of Grid.PropertyExpansionInfoItem))
        _propertyExpansionInfo = collection
    End Sub
#End Region

#Region "Abstract Methods"
    Public MustOverride Function Clone() As Object Implements ICloneable.Clone
#End Region

#Region "Virtual Methods"
    ''' <summary>
    ''' Returns the same writer it was given so calls can be chained; overrides that add their own
    ''' output can call this base to keep the expansion data.
    ''' </summary>
    Public Overridable Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        'Save the PropertyExpansionInfo
        properties.XmlUtilities.WritePropertyExpansionInfo(writer, Me.PropertyExpansionInfo, "PropertyExpansion")
        Return writer
    End Function

    Public Overridable Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        'Save the PropertyExpansionInfo
        properties.XmlUtilities.WritePropertyExpansionInfo(writer, Me.PropertyExpansionInfo, "PropertyExpansion")
        Return writer
    End Function

    ''' <summary>
    ''' Reads the properties for the object in the data file
    ''' </summary>
    Public Overridable Sub ReadElement(ByVal iterator As XPathNodeIterator)
        'Populate the PropertyExpansionInfo collection here
        properties.XmlUtilities.ReadPropertyExpansionInfo(iterator, Me.PropertyExpansionInfo, "PropertyExpansion", "PropertyGridItemCollection")
    End Sub

    Public Overridable Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        'Populate the PropertyExpansionInfo collection here
        properties.XmlUtilities.ReadPropertyExpansionInfo(iterator, Me.PropertyExpansionInfo, "PropertyExpansion", "PropertyGridItemCollection")
    End Sub

#End Region

#Region "Shared Methods"
    ''' <summary>
    ''' Works on a copy that already exists. It gives the copy the result of the expansion
    ''' collection's Clone in place of whatever reference the copy holds, then returns the copy
    ''' typed as Object.
    ''' </summary>
    Public Function CloneBase(ByVal clonedDocObject As DocObject) As Object
        If Me._propertyExpansionInfo IsNot Nothing Then
            clonedDocObject._propertyExpansionInfo = Me._propertyExpansionInfo.Clone()
        End If
        Return clonedDocObject
    End Function
#End Region

#Region " IDisposable Support "
    Private _disposed As Boolean

    Public Property Disposed() As Boolean
        Get
            Return _disposed
        End Get
        Set(ByVal value As Boolean)
            _disposed = value
        End Set
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        'Don't do anything for now
        If Not Me.Disposed Then
        End If
        ' Disposed becomes True on every call, repeat calls included, and its public setter lets
        ' outside code change it as well.
        Me.Disposed = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
End Namespace
