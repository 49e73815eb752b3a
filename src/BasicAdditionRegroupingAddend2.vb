' Holds the second addend's settings for a regrouping addition exercise and lists them in a
' SmartPropertyGrid, mirroring the first addend's class with the same 100 to 999 range, Normal
' distribution and 0 to 9999 validation. Its grid rows differ only in their help text, which warns
' that the regrouping settings may override these values. Each row is bound to this instance by
' property name. Clone returns a shallow copy that shares no state, since all fields are value
' types.
Imports VisualHint.SmartPropertyGrid, System.ComponentModel
Imports VisualHint
Imports ZallaLor.MathResourceStudio.Enums
#Region "Basic Addition Regrouping Option Classes"
<Serializable()> _
Public Class BasicAdditionRegroupingAddend2
    Implements ICloneable

#Region "Members"
    Private _rangeHigh As Long = 999
    Private _rangeLow As Long = 100
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal

#End Region

#Region "Constructors"

#End Region

#Region "Privates"

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The cast only narrows the static type; callers through ICloneable still receive an
        ' Object.
        Return CType(MyBase.MemberwiseClone(), BasicAdditionRegroupingAddend2)
    End Function

#End Region

#Region "Properties"
    ''' <summary>
    ''' The grid applies these limits when a value is entered there; assigning the property from
    ''' code skips the check.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), CType(0, Long), CType(9999, Long)), Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return Me._rangeHigh
        End Get

        Set(ByVal value As Long)
            Me._rangeHigh = value
        End Set
    End Property
    <PropertyValidator(GetType(PropertyValidatorMinMax), CType(0, Long), CType(9999, Long)), Browsable(True)> _
    Public Property RangeLow() As Long
        Get
            Return Me._rangeLow
        End Get

        Set(ByVal Value As Long)
            Me._rangeLow = Value
        End Set
    End Property
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
        Public Property Distribution() As DistributionEnumeration
        Get
            Return Me._distribution
        End Get

        Set(ByVal value As DistributionEnumeration)
            Me._distribution = value
        End Set
    End Property

#End Region

#Region "Methods"
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)


        ' Checked before the subcategory is created, so a null grid adds no partial rows.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'We'll use these variables for the properties we create
        Dim subcategory As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing


        'We'll create a Subcategory named "Subcategory" and put all the properties in it
        subcategory = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

        ' Repeats the attribute bounds 0 and 9999 as culture-formatted text, such as "0 to 9,999",
        ' for the row help strings; keep it matched to the validators above.
        Dim rangeString As String = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'We'll add some properties
        prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh")
        prop.Property.Comment = "Sets the high end of the value range. Values may be overridden by regrouping settings. Valid values: " & rangeString
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow")
        prop.Property.Comment = "Sets the low end of the value range. Values may be overridden by regrouping settings. Valid values: " & rangeString
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' Two displayed labels, Normal and Balanced, give a row two lines high, so each radio
        ' button has room.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range. Values may be overridden by regrouping settings."
        ' All three rows added here carry the same ExerciseSetGenerate tag.
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
#End Region

End Class

#End Region
