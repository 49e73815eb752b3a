' Exposes the second addend's high end, low end and distribution as grid-editable properties, and
' GetProperties appends them as rows under a subcategory the caller names. The grid reads and
' writes each row by property name on this instance, so renaming RangeHigh, RangeLow or
' Distribution breaks its row. Clone copies the three fields, all of value types, memberwise.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml.Serialization
Imports System.Globalization
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio.Enums
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Grid settings for the second addend's random range and distribution. The defaults give values
''' from 1 to 9.
''' </summary>
<Serializable()> Public Class BasicAdditionAddend2
    Implements ICloneable

#Region " Properties "

    Private _rangeHigh As Long = 9
    ''' <summary>
    ''' The validator's 0 to 9999 bounds must match the "Valid values" text GetProperties builds for
    ''' both range rows.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0L, 9999L})> <Browsable(True)> Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long = 1
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0L, 9999L})> <Browsable(True)> Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' The two labels stand for the enum's values and also set the Distribution row's height
    ''' through GetDisplayedValues.
    ''' </summary>
    <Browsable(True)> <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

#End Region

#Region " Clone "

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The copy shares no state with this instance, since every field is a Long or an enum.
        Return CType(Me.MemberwiseClone, BasicAdditionAddend2)

    End Function

#End Region

#Region " GetProperties "
    ''' <summary>
    ''' propGrid must not be Nothing; the rows go under a new subcategory of categoryEnum, in the
    ''' order High, Low, Distribution.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subCategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        'Append a sub category to the category
        subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

        'Build the valid range text
        Dim rangeHigh As String = 0.ToString("N0", CultureInfo.CurrentCulture) & " to " & _
            9999.ToString("N0", CultureInfo.CurrentCulture)

        'Add properties to subcategory
        propEnum = propGrid.AppendProperty(subCategoryEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        ' The local named rangeHigh holds the range text for both rows, such as "0 to 9,999" under
        ' a culture that groups with commas.
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeHigh
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategoryEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeHigh
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategoryEnum, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Two displayed values give a multiplier of 2, so each radio button gets its own line.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub
#End Region

End Class
