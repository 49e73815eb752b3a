' Models one measures unit with its name, category, abbreviation, checked flag, decimal value and
' level, and stores it as one XML element. WriteXml and ReadXml must agree on attribute order,
' because ReadXml reads the attributes by position. Level takes part in neither, so after reading
' it keeps whatever the instance already held. Clone gives a copy that shares no mutable state.
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections

Public Class MeasuresUnit
    Implements ICloneable

    Private _name As String
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Private _category As String
    Public Property Category() As String
        Get
            Return _category
        End Get
        Set(ByVal Value As String)
            _category = Value
        End Set
    End Property

    Private _abbreviation As String
    Public Property Abbreviation() As String
        Get
            Return _abbreviation
        End Get
        Set(ByVal Value As String)
            _abbreviation = Value
        End Set
    End Property


    Private _checked As Boolean
    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            _checked = value
        End Set
    End Property

    Private _value As Decimal
    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
        End Set
    End Property

    Private _level As Integer
    Public Property Level() As Integer
        Get
            Return _level
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property

    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        ' A Nothing writer is returned unchanged and nothing is written.
        If Not writer Is Nothing Then
            writer.WriteStartElement("measuresUnit")
            writer.WriteAttributeString("name", Me.Name)
            writer.WriteAttributeString("category", Me.Category)
            writer.WriteAttributeString("abbreviation", Me.Abbreviation)
            writer.WriteAttributeString("checked", Me.Checked)
            ' Value is written with the invariant culture so the stored text does not depend on
            ' the machine's decimal separator.
            writer.WriteAttributeString("value", Me.Value.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Reads name, category, abbreviation, checked and value as the first to fifth
            ' attributes, the order WriteXml uses; checked converts implicitly from its text, and
            ' MoveToParent puts the navigator back on the element.
            iterator.Current.MoveToFirstAttribute()
            Me.Name = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.Category = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.Abbreviation = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.Checked = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.Value = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToParent()
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone is enough here because every field is a String or a value type, so the copy
    ''' shares nothing that can be changed in place.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
