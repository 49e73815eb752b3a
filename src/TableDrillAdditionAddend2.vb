' Holds the Addend 2 options, which are the row-value range and its ordering, with defaults 1 to 9
' in random order. TableDrillAddition reads RangeLow, RangeHigh and Order when it fills the table
' rows. GetProperties adds the three settings to the property grid under the caption the caller
' passes. Both ends of the range are bounded by validator attributes to -999 through 999.
Imports System.ComponentModel
Imports System.Globalization

Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums

<Serializable()> _
Public Class TableDrillAdditionAddend2
    Implements System.ICloneable

    ''' <summary>
    ''' A memberwise copy is enough, because the two Integer fields and the enum field are all value
    ''' types.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim addend2 As TableDrillAdditionAddend2

        addend2 = CType(MemberwiseClone(), TableDrillAdditionAddend2)

        Return addend2
    End Function

#Region "Class Properties"

    'RANGEHIGH *************************************************************************************
    Private _rangeHigh As Integer = 9

    'RANGEHIGH
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    <Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            ' The setters do not check one end against the other; when RangeLow exceeds RangeHigh,
            ' GenerateNewValues lowers the low end to the high end.
            _rangeHigh = value
        End Set
    End Property

    'RANGELOW **************************************************************************************
    Private _rangeLow As Integer = 1

    'RANGELOW
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    'ORDER *****************************************************************************************
    Private _order As OrderEnumeration = OrderEnumeration.Random

    'ORDER
    <PropertyValueDisplayedAs("Random", "Ascending", "Descending")> _
    <Browsable(True)> _
    Public Property Order() As OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As OrderEnumeration)
            _order = value
        End Set
    End Property

#End Region

#Region "Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)"
    'GETPROPERTIES
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim rangeEnum As PropertyEnumerator = Nothing
        Dim rangeProp As PropertyEnumerator = Nothing

        ' The caller's category becomes the parent and the caller's caption the label, for example
        ' "Addend 2 (Row Values)".
        rangeEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

        ' The text shows the same -999 and 999 bounds as the validators, formatted with the
        ' current culture's N0 pattern; changing one set means changing the other.
        Dim rangeString As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", CultureInfo.CurrentCulture)

        rangeProp = propGrid.AppendProperty(rangeEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        rangeProp.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
        rangeProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        rangeProp = propGrid.AppendProperty(rangeEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        rangeProp.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
        rangeProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        rangeProp = propGrid.AppendProperty(rangeEnum, PropertyIdEnumeration.General, "Order", Me, "Order", "")
        ' A "list" feel shows Order as a drop-down whose entries come from the attribute's display
        ' names.
        rangeProp.Property.Feel = propGrid.GetRegisteredFeel("list")
        rangeProp.Property.Comment = "Sets the order of the generated numbers."
        ' The same tag is placed on each of the three properties.
        rangeProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub
#End Region

End Class
