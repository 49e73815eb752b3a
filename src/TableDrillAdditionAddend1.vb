' Holds the Addend 1 options, which are the column-value range and its ordering, with defaults 1
' to 9 in random order. TableDrillAddition reads RangeLow, RangeHigh and Order when it fills the
' table columns. GetProperties puts all three into the property grid under a caption chosen by the
' caller. The validator attributes bound both range ends to -999 through 999.
Imports System.ComponentModel
Imports System.Globalization

Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums

<Serializable()> _
Public Class TableDrillAdditionAddend1
    Implements System.ICloneable


    ''' <summary>
    ''' MemberwiseClone gives an independent copy, because every field is an Integer or an enum
    ''' value.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim addend1 As TableDrillAdditionAddend1

        addend1 = CType(MemberwiseClone(), TableDrillAdditionAddend1)

        Return addend1
    End Function

#Region "Class Properties"

    'RANGEHIGH *************************************************************************************
    Private _rangeHigh As Integer = 9

    'RANGEHIGH
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            ' Nothing here compares the two ends; a low end above the high end is accepted and is
            ' clamped only when values are generated.
            _rangeHigh = value
        End Set
    End Property

    'RANGELOW **************************************************************************************
    Private _rangeLow As Integer = 1

    'RANGELOW
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    <Browsable(True)> _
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
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Random", "Ascending", "Descending")> _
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

        ' The subcategory is appended under the caller's category with the caller's caption, for
        ' example "Addend 1 (Column Values)".
        rangeEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

        ' Formats the validator bounds with the current culture's N0 pattern, which gives "-999 to
        ' 999" in en-US; these literals must match the PropertyValidator attributes.
        Dim rangeString As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", CultureInfo.CurrentCulture)

        rangeProp = propGrid.AppendProperty(rangeEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        rangeProp.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
        ' All three properties carry this same tag.
        rangeProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        rangeProp = propGrid.AppendProperty(rangeEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        rangeProp.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
        rangeProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        rangeProp = propGrid.AppendProperty(rangeEnum, PropertyIdEnumeration.General, "Order", Me, "Order", "")
        ' The "list" feel shows a drop-down, and its entries come from the
        ' PropertyValueDisplayedAs names on Order.
        rangeProp.Property.Feel = propGrid.GetRegisteredFeel("list")
        rangeProp.Property.Comment = "Sets the order of the generated numbers."
        rangeProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub
#End Region

End Class
