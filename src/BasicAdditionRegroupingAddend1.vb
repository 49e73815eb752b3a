' Holds the first addend's settings for a regrouping addition exercise and shows them in a
' SmartPropertyGrid. The settings are a value range, defaulting to 100 through 999, and a Normal
' or Balanced distribution. GetProperties adds one row per property, each bound to this instance
' by property name, so edits made in the grid land in the fields below. Clone gives a shallow
' copy, which is fully independent because every field is a Long or an enum value.
Imports VisualHint.SmartPropertyGrid, System.ComponentModel
Imports VisualHint
Imports ZallaLor.MathResourceStudio.Enums
#Region "Basic Addition Regrouping Option Classes"
<Serializable()> _
Public Class BasicAdditionRegroupingAddend1
    Implements ICloneable

#Region "Members"
    Private _rangeHigh As Long = 999
    Private _rangeLow As Long = 100
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
#End Region

#Region "Privates"

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the three value-type fields, so changing the copy never touches
        ' this instance.
        Return CType(MyBase.MemberwiseClone(), BasicAdditionRegroupingAddend1)
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' The grid checks entries against 0 to 9999 through this validator; the setter itself stores
    ''' any Long, so code that assigns RangeHigh directly is not held to that limit.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), CType(0, Long), CType(9999, Long))> _
        Public Property RangeHigh() As Long
        Get
            Return Me._rangeHigh
        End Get

        Set(ByVal Value As Long)
            Me._rangeHigh = Value
        End Set
    End Property
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), CType(0, Long), CType(9999, Long))> _
        Public Property RangeLow() As Long
        Get
            Return Me._rangeLow
        End Get

        Set(ByVal value As Long)
            Me._rangeLow = value
        End Set
    End Property
    ''' <summary>
    ''' These two labels are shown in place of the enum's values and also set how many radio buttons
    ''' the Distribution row draws.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
        Public Property Distribution() As DistributionEnumeration
        Get
            Return Me._distribution
        End Get

        Set(ByVal Value As DistributionEnumeration)
            Me._distribution = Value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)


        ' Fails before any row is appended, so a null grid leaves no partly built subcategory.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")


        'We'll use these variables for the properties we create
        Dim subcategory As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing


        'We'll create a Subcategory named "Subcategory" and put all the properties in it
        subcategory = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

        ' Formats the validator bounds in the current culture, giving for example "0 to 9,999"
        ' under en-US; the numbers are written twice, here and in the attributes, so both must
        ' change together.
        Dim rangeString As String = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'We'll add some properties
        prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the row as tall as the number of displayed values, two lines for Normal and
        ' Balanced, so every radio button gets its own line.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
#End Region

End Class

#End Region
