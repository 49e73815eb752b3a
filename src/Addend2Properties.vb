' Holds the settings for one operand (a high and low bound, a distribution choice and a rounding
' flag) and shows them on a property grid. GetProperties appends a named subcategory under a
' category the caller supplies. It then binds four rows to this instance's properties by name,
' giving each row a help comment and a tag. The range and distribution rows are tagged
' ExerciseSetGenerate, while the Round row is tagged ExerciseSetUpdate. Clone gives an independent
' copy because every field is a value type.
Imports ZallaLor.MathResourceStudio.Enums
Imports System.ComponentModel
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid

<Serializable()> _
Public Class Addend2Properties
    Implements ICloneable

    ''' <summary>
    ''' The defaults give a two-digit range of 10 to 99; neither setter checks that the high bound
    ''' stays above the low bound.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As DistributionEnumeration = _
        DistributionEnumeration.Normal
    ''' <summary>
    ''' Defaults to False, so rounding is off until it is turned on.
    ''' </summary>
    Private _round As Boolean

    ''' <summary>
    ''' MemberwiseClone is enough because all four fields are value types; DirectCast only fixes the
    ''' static type before it is returned as Object.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return DirectCast(Me.MemberwiseClone, Addend2Properties)
    End Function

    ''' <summary>
    ''' These validator bounds (sixteen nines, either sign) are the same literals that GetProperties
    ''' formats into the help text, so change both together.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999, 9999999999999999), _
     Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Long)
            _rangeHigh = Value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), _
            -9999999999999999, 9999999999999999)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Long)
            _rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' The grid shows these labels for the choices, and GetProperties uses their count as the row
    ''' height.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, _
                            ByVal subcategoryName As String)
        ' Only the grid is checked; the category and subcategory name are passed on unchecked.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subCatEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subCatEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)
        ' "N0" formats in the current culture with group separators and no decimals, for example
        ' 9,999,999,999,999,999 under a US culture.
        Dim minString As String = (-9999999999999999).ToString("N0", _
                                    CultureInfo.CurrentCulture)
        Dim maxString As String = (9999999999999999).ToString("N0", _
                                    CultureInfo.CurrentCulture)
        Dim rangeString As String = minString & " to " & maxString

        propEnum = propGrid.AppendProperty(subCatEnum, PropertyIdEnumeration.General, "Range High", _
            Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. " & _
            "Valid values: " & rangeString
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCatEnum, PropertyIdEnumeration.General, "Range Low", _
            Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. " & _
            "Valid values: " & rangeString
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCatEnum, PropertyIdEnumeration.RadioButton, "Distribution", _
            Me, "Distribution", "")

        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' The displayed values are the two labels from the Distribution attribute, so the row is
        ' two lines tall, one for each radio button.
        propEnum.Property.HeightMultiplier = _
            propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal " & _
            "or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCatEnum, PropertyIdEnumeration.CheckBox, "Round", _
            Me, "Round", "")

        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = "Determines whether numbers are rounded " & _
            "down to highest value. Example: 289 becomes 200."
        ' This tag differs from the ExerciseSetGenerate tag on the other three rows.
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub
End Class
