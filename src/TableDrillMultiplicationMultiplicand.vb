' Holds the multiplicand range and ordering that TableDrillMultiplication uses for column
' operands, and registers them with a SmartPropertyGrid under a subcategory the caller names. The
' grid binds to the three properties by name, and the validator attributes restrict both ends to
' -999 through 999. Nothing here stops RangeLow from exceeding RangeHigh; GenerateNewValues clamps
' that case.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

<Serializable()> _
Public Class TableDrillMultiplicationMultiplicand
    Implements ICloneable

    ''' <summary>
    ''' A new multiplicand defaults to 1 through 9 in random order.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _order As Enums.OrderEnumeration = Enums.OrderEnumeration.Random

    ''' <summary>
    ''' Every field is a value type, so the shallow MemberwiseClone copy is independent of the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(MemberwiseClone(), TableDrillMultiplicationMultiplicand)
    End Function

    ''' <summary>
    ''' These bounds are set apart from the -999 and 999 in the help text built by GetProperties, so
    ''' a change to one needs the same change in the other.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Random", "Ascending", "Descending")> _
    Public Property Order() As Enums.OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As Enums.OrderEnumeration)
            _order = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        ' Local variables
        Dim localSubCategoryEnum As PropertyEnumerator = Nothing
        Dim localPropertyEnum As PropertyEnumerator = Nothing

        localSubCategoryEnum = propGrid.AppendSubCategory(categoryEnum, Enums.PropertyIdEnumeration.General, subcategoryName)

        ' Formatted with N0 in the current culture, so under en-US the message reads "-999 to
        ' 999"; wider bounds would gain group separators.
        Dim intMin As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim msgInBetween As String = " to "
        Dim intMax As String = (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim rangeMessage As String = intMin & msgInBetween & intMax

        'RangeHigh
        localPropertyEnum = propGrid.AppendProperty(localSubCategoryEnum, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        localPropertyEnum.Property.Comment = "Sets the high end of the value range. " & "Valid values: " & rangeMessage
        localPropertyEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'RangeLow
        localPropertyEnum = propGrid.AppendProperty(localSubCategoryEnum, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        localPropertyEnum.Property.Comment = "Sets the low end of the value range. " & "Valid values: " & rangeMessage
        localPropertyEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'Order
        localPropertyEnum = propGrid.AppendProperty(localSubCategoryEnum, Enums.PropertyIdEnumeration.General, "Order", Me, "Order", "")
        ' The "list" feel turns Order into a drop-down whose entries are the three display names
        ' on the property.
        localPropertyEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        localPropertyEnum.Property.Comment = "Sets the order of the generated numbers."
        localPropertyEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate


    End Sub

End Class
