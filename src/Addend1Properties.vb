' Holds the value range, distribution and rounding settings for one number of an exercise, and
' shows them in a SmartPropertyGrid. GetProperties adds a subcategory and binds four grid rows to
' this instance's properties by name, so edits made in the grid are written back to these fields.
' The class is serializable and cloneable, so a set of settings can be stored or duplicated on its
' own.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

<Serializable()> _
Public Class Addend1Properties
    Implements ICloneable

    ''' <summary>
    ''' Defaults give a two-digit range of 10 to 99.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As Enums.DistributionEnumeration = Enums.DistributionEnumeration.Normal
    Private _round As Boolean

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, but every field is a Long, enum or Boolean value type,
    ''' so the clone shares no state with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MyBase.MemberwiseClone()
    End Function

    ''' <summary>
    ''' The validator attribute gives the grid its minimum and maximum. These are the same bounds
    ''' that GetProperties prints in the row's help text, so change both together.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999999L, 9999999999999999L}), Browsable(True)> Public Property RangeHigh() As Long
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal Value As Long)
            Me._rangeHigh = Value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999999L, 9999999999999999L})> _
    Public Property RangeLow() As Long
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal Value As Long)
            Me._rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' The two display strings label the radio buttons, and GetProperties sizes the row by their
    ''' count.
    ''' </summary>
    <PropertyValueDisplayedAsAttribute(New String() {"Normal", "Balanced"}), Browsable(True)> Public Property Distribution() As Enums.DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal Value As Enums.DistributionEnumeration)
            Me._distribution = Value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAsAttribute(New String() {"", ""})> Public Property Round() As Boolean
        Get
            Return Me._round
        End Get
        Set(ByVal Value As Boolean)
            Me._round = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends a subcategory under categoryEnum, then one row per property. Strings such as
    ''' "RangeHigh" are property names the grid binds to on Me, so renaming a property without
    ''' updating its string breaks that row.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim SubCategory As PropertyEnumerator = Nothing
        Dim pEnum As PropertyEnumerator = Nothing

        SubCategory = propGrid.AppendSubCategory(categoryEnum, Enums.PropertyIdEnumeration.General, subcategoryName)
        ' Formats the validator bounds with group separators in the current culture, giving for
        ' example "-9,999,999,999,999,999 to 9,999,999,999,999,999" under English (United States).
        Dim highRange As String = (-9999999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        pEnum = propGrid.AppendProperty(SubCategory, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        pEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & highRange
        pEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum = propGrid.AppendProperty(SubCategory, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        pEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & highRange
        pEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum = propGrid.AppendProperty(SubCategory, Enums.PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Row height scales with the number of displayed values, so the two Distribution choices
        ' each get a line.
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues().Length
        pEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum = propGrid.AppendProperty(SubCategory, Enums.PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pEnum.Property.Value.Look = New PropertyCheckboxLook
        pEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        ' Round is tagged ExerciseSetUpdate, while the range and distribution rows use
        ' ExerciseSetGenerate, so code reading Tag can tell them apart.
        pEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

End Class
