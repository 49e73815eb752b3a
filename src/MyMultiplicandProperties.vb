' Holds the settings for generating the first number of an exercise (value range, distribution,
' decimals and rounding) and publishes them as editable rows in a property grid. GetProperties
' adds one subcategory under the given category and binds each row to a property of this object by
' name, so edits in the grid are written straight into the fields. Clone returns a member-wise
' copy, which is complete here because every field is a value type or a string.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Represents properties affecting how the first number of the exercise is generated.
''' </summary>
<Serializable()> Public Class MyMultiplicandProperties
    Implements ICloneable

#Region "Class Variables"

    ''' <summary>
    ''' The defaults produce two-digit numbers from 10 to 99.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As Enums.DistributionEnumeration = Enums.DistributionEnumeration.Normal
    ''' <summary>
    ''' Decimals is held as text; the integer literal 0 is converted to its text form, so the
    ''' default is "0".
    ''' </summary>
    Private _decimals As String = 0I
    Private _round As Boolean

#End Region

#Region "ICloneable"

    Public Function Clone() As Object Implements ICloneable.Clone

        Return Me.MemberwiseClone

    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' The setter accepts any Long; the only bounds come from the validator attribute, which uses
    ''' the same limits that GetProperties lists in the row comments.
    ''' </summary>
    <Browsable(True), _
        PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -9999999999999, 9999999999999)> _
    Public Property RangeHigh() As Long

        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Long)
            _rangeHigh = Value
        End Set

    End Property

    <Browsable(True), _
        PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -9999999999999, 9999999999999)> _
    Public Property RangeLow() As Long

        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Long)
            _rangeLow = Value
        End Set

    End Property

    ''' <summary>
    ''' The grid shows the two distribution values under the labels Normal and Balanced as radio
    ''' buttons.
    ''' </summary>
    <Browsable(True), _
        PropertyValueDisplayedAsAttribute("Normal", "Balanced")> _
    Public Property Distribution() As Enums.DistributionEnumeration

        Get
            Return _distribution
        End Get
        Set(ByVal Value As Enums.DistributionEnumeration)
            _distribution = Value
        End Set

    End Property

    ''' <summary>
    ''' Editing goes through the custom converter and decimals editor named here, not plain text
    ''' entry.
    ''' </summary>
    <Browsable(True), _
        TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
        Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String

        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set

    End Property

    ''' <summary>
    ''' Both display strings are empty, so the checkbox shows no text beside it.
    ''' </summary>
    <Browsable(True), _
        PropertyValueDisplayedAsAttribute("", "")> _
    Public Property Round() As Boolean

        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set

    End Property

#End Region

#Region "Create Properties"

    ''' <summary>
    ''' Throws ArgumentNullException when propGrid is Nothing. When isCurrency is True, the Decimals
    ''' row is still added but disabled.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, _
                             ByVal categoryEnum As PropertyEnumerator, _
                             ByVal subcategoryName As String, _
                             ByVal isCurrency As Boolean)

        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If

        Dim subCategory As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' Add category for exercise
        subCategory = propGrid.AppendSubCategory(categoryEnum, Enums.PropertyIdEnumeration.General, subcategoryName)

        'Create a property label with the valid range
        Dim sLabel As String
        ' Formatted with the current culture's group separator, so in en-US the label reads
        ' "-9,999,999,999,999 to 9,999,999,999,999".
        sLabel = (-9999999999999).ToString("N0", _
            System.Globalization.CultureInfo.CurrentCulture()) & _
            " to " & (9999999999999).ToString("N0", _
            System.Globalization.CultureInfo.CurrentCulture())

        'Add properties 
        propEnum = propGrid.AppendProperty(subCategory, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & sLabel
        ' The range, distribution and decimals rows are tagged ExerciseSetGenerate while Round is
        ' tagged ExerciseSetUpdate, so code reading the tag can tell them apart.
        propEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategory, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & sLabel
        propEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategory, Enums.PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        'Specifies that the property should be displayed as high as the number of
        'displayed values. In this case, 2.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced " & _
            "distribution of values across the selected range."
        propEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategory, 8001, "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."
        If isCurrency = True Then
            propGrid.EnableProperty(propEnum, False)
        End If

        propEnum = propGrid.AppendProperty(subCategory, Enums.PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub


#End Region

End Class
