' Holds the range, distribution and rounding settings used to generate a divisor, and shows them
' as rows in a property grid. The defaults give two-digit values from 10 to 99. GetProperties
' binds each row to this object by property name, so the grid reads and writes these properties
' directly, and every row carries the ExerciseSetGenerate tag.
Imports ZallaLor.MathResourceStudio.Enums
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel

<Serializable()> Public Class NoRemaindersDivisorProperties

    Implements ICloneable

    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    Private _round As Boolean

    ''' <summary>
    ''' A shallow copy is a full copy here, because every field is a value type (Long, enum,
    ''' Boolean).
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return CType(MyBase.MemberwiseClone, NoRemaindersDivisorProperties)

    End Function

#Region "Accessors"

    ''' <summary>
    ''' The setters store any value and never compare low against high; the ±99,999 limits come only
    ''' from the validator attribute that the property grid applies.
    ''' </summary>
    <Browsable(True)> _
     <PropertyValidator(GetType(PropertyValidatorMinMax), -99999L, 99999L)> _
     Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Long)
            _rangeHigh = Value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99999L, 99999L)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Long)
            _rangeLow = Value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property

#End Region

#Region "Property Grid"

    ''' <summary>
    ''' Adds a subcategory under categoryEnum and appends four rows to it, each bound by a
    ''' property-name string that must match the accessors above. A null grid throws
    ''' ArgumentNullException before anything is added.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, _
                             ByVal subcategoryName As String)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        Else
            Dim subcategoryEnum As PropertyEnumerator = Nothing
            Dim propEnum As PropertyEnumerator = Nothing

            ' Add Subcategory
            subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

            ' Create range high low message
            Dim rangeHighLowMessage As String
            ' Formats the validator limits with group separators in the user's culture, for
            ' example "-99,999 to 99,999" in US English; the numbers must be kept in step with the
            ' attribute limits by hand.
            rangeHighLowMessage = (-99999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (99999).ToString("N0", CultureInfo.CurrentCulture)

            ' RangeHigh
            propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range High", Me, _
                                                            "RangeHigh", "")
            propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeHighLowMessage
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' RangeLow
            propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range Low", Me, _
                                                            "RangeLow", "")
            propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeHighLowMessage
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Distribution
            propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.RadioButton, "Distribution", Me, _
                                                            "Distribution", String.Empty)
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propEnum.Property.Value.Look = New PropertyRadioButtonLook
            ' The row height becomes the number of displayed values, two for Normal and Balanced,
            ' so each radio button gets its own line.
            propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length()
            propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.CheckBox, "Round", Me, _
                                                            "Round", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        End If

    End Sub

#End Region

End Class
