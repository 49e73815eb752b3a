' Holds four regrouping choices, one each for the ones, tens, hundreds and thousands columns, and
' registers them as radio-button rows on a SmartPropertyGrid. Every choice starts at No. Each row
' is bound to this instance by property name, so picking a button in the grid sets the matching
' field. The rows are built the same way and tagged ExerciseSetGenerate. Their help text says
' these choices may override the addend range settings. Clone yields a shallow copy, which is
' independent because the fields are enum values.
Imports VisualHint.SmartPropertyGrid, System.ComponentModel
Imports VisualHint
Imports ZallaLor.MathResourceStudio.Enums

#Region "Basic Addition Regrouping Option Classes"
<Serializable()> _
Public Class BasicAdditionRegroupingProperties
    Implements ICloneable

#Region "Members"
    ''' <summary>
    ''' Each field holds the setting for one place value, named by that column's value: 1, 10, 100
    ''' or 1000.
    ''' </summary>
    Private _regrouping1 As RegroupingEnumeration = RegroupingEnumeration.No
    Private _regrouping10 As RegroupingEnumeration = RegroupingEnumeration.No
    Private _regrouping100 As RegroupingEnumeration = RegroupingEnumeration.No
    Private _regrouping1000 As RegroupingEnumeration = RegroupingEnumeration.No
#End Region

#Region "Constructors"

#End Region

#Region "Privates"

    ''' <summary>
    ''' Copying the four enum fields is enough for a full copy, since no field refers to a shared
    ''' object.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(MyBase.MemberwiseClone(), BasicAdditionRegroupingProperties)
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' Unlike the addends' Distribution, no PropertyValueDisplayedAs attribute is applied to these
    ''' properties, so the radio labels are whatever the grid shows for RegroupingEnumeration's
    ''' values.
    ''' </summary>
    <Browsable(True)> _
    Public Property Regrouping1() As RegroupingEnumeration
        Get
            Return Me._regrouping1
        End Get

        Set(ByVal Value As RegroupingEnumeration)
            Me._regrouping1 = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property Regrouping10() As RegroupingEnumeration
        Get
            Return Me._regrouping10
        End Get

        Set(ByVal Value As RegroupingEnumeration)
            Me._regrouping10 = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property Regrouping100() As RegroupingEnumeration
        Get
            Return Me._regrouping100
        End Get

        Set(ByVal Value As RegroupingEnumeration)
            Me._regrouping100 = Value
        End Set
    End Property
    <Browsable(True)> _
        Public Property Regrouping1000() As RegroupingEnumeration
        Get
            Return Me._regrouping1000
        End Get

        Set(ByVal Value As RegroupingEnumeration)
            Me._regrouping1000 = Value
        End Set
    End Property

#End Region

#Region "Methods"
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)


        ' Checked before anything is appended, so a null grid adds no rows.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'We'll use these variables for the properties we create
        Dim subcategory As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        'We'll create a Subcategory named "Subcategory" and put all the properties in it
        subcategory = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

        ' Every place value goes through the same steps: a RadioButton id, the registered
        ' "radiobutton" feel, a radio look, a height, help text and a tag. A new column would need
        ' all of these steps to look and behave like the others.
        prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.RadioButton, "Regrouping on 1s", Me, "Regrouping1")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' The row height equals the count of displayed enum values, giving each radio button its
        ' own line.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Specifies regrouping for the ones column where regrouping is possible. May override range settings for addends."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.RadioButton, "Regrouping on 10s", Me, "Regrouping10")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Specifies regrouping for the tens column where regrouping is possible. May override range settings for addends."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.RadioButton, "Regrouping on 100s", Me, "Regrouping100")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Specifies regrouping for the hundreds column where regrouping is possible. May override range settings for addends."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' The thousands row is appended last, so the rows appear from ones up to thousands in the
        ' grid.
        prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.RadioButton, "Regrouping on 1000s", Me, "Regrouping1000")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Specifies regrouping for the thousands column where regrouping is possible. May override range settings for addends."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
#End Region

End Class

#End Region
