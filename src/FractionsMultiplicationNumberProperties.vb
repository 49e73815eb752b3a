' Settings for generating multiplication exercises: whether whole numbers are used and a low and
' high value range, shown in a property grid. GetProperties adds a subcategory under the given
' category and binds each grid entry by property name to this instance. All three entries are
' tagged ExerciseSetGenerate. Clone is a memberwise copy, which copies every field by value
' because all three are value types.
Imports System
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio.Enums

<Serializable()> _
Public Class FractionsMultiplicationNumberProperties
    Implements ICloneable

    Private _useWholeNumbers As Boolean
    ''' <summary>
    ''' The default range runs from 1 to 9.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function
    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property UseWholeNumbers() As Boolean
        Get
            Return _useWholeNumbers
        End Get
        Set(ByVal value As Boolean)
            _useWholeNumbers = value
        End Set
    End Property
    ''' <summary>
    ''' The grid checks each bound on its own against 1 to 99. The low and high values are not
    ''' compared with each other here.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    <Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    <Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, _
                             ByVal categoryEnum As PropertyEnumerator, _
                             ByVal subcategoryName As String)
        ' A null grid throws before anything is appended.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim ioEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing
        ioEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)
        ' The entry is bound through the string "UseWholeNumbers", so renaming the property would
        ' break the binding. The same holds for RangeHigh and RangeLow below.
        propEnum = propGrid.AppendProperty(ioEnum, PropertyIdEnumeration.CheckBox, "Use Whole Numbers", Me, "UseWholeNumbers", "")
        ' The registered checkbox feel and the checkbox look make this entry show and toggle as a
        ' checkbox instead of a text field.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether whole numbers are used to generate mixed numbers."
        propEnum = propGrid.AppendProperty(ioEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum = propGrid.AppendProperty(ioEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
End Class
