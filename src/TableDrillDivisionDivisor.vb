' Holds the value range and ordering used to generate divisor values for a division table drill,
' and adds them to a SmartPropertyGrid. The grid binds to RangeHigh, RangeLow and Order by their
' property names, the validator attributes limit both ends to -99 through 99, and the display
' attribute names the three order choices. GetProperties needs a category already created by the
' caller, and adds its own subcategory under it.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

<Serializable()> _
Public Class TableDrillDivisionDivisor
    Implements ICloneable

    ''' <summary>
    ''' New objects default to the range 1 to 9 in random order; nothing here keeps RangeLow at or
    ''' below RangeHigh.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _order As Enums.OrderEnumeration = Enums.OrderEnumeration.Random

    ''' <summary>
    ''' A shallow MemberwiseClone is a full copy here because every field is an Integer or an enum
    ''' value.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(MemberwiseClone(), TableDrillDivisionDivisor)
    End Function

    ''' <summary>
    ''' These bounds are set apart from the -99 and 99 written into the help text in GetProperties,
    ''' so a change to one needs the same change in the other, or users see a range the grid does
    ''' not enforce.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99), Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99), Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <PropertyValueDisplayedAs("Random", "Ascending", "Descending"), Browsable(True)> _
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

        ' Both bounds use N0 in the current culture, so under en-US the message reads "-99 to 99";
        ' wider bounds would gain group separators.
        Dim intMin As String = (-99).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim msgInBetween As String = " to "
        Dim intMax As String = (99).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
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
        ' The registered "list" feel shows Order as a drop-down of the three names given by
        ' PropertyValueDisplayedAs.
        localPropertyEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        localPropertyEnum.Property.Comment = "Sets the order of the generated numbers."
        localPropertyEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

End Class
