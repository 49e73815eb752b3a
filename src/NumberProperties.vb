' Holds the settings for optional whole-number parts: a flag and a low-to-high range, defaulting
' to off and 1 to 9. GetProperties exposes them in a property-grid subcategory, each tagged
' ExerciseSetGenerate, while the validator attributes limit each range value to 1 through 99.
Imports VisualHint.SmartPropertyGrid

<Serializable()> _
Public Class NumberProperties
    Implements ICloneable
    Private _useWholeNumbers As Boolean
    Private _rangeHigh As Integer
    Private _rangeLow As Integer

    Public Sub New()
        Me._rangeHigh = 9
        Me._rangeLow = 1
    End Sub


    ''' <summary>
    ''' Every field is a Boolean or Integer, so the memberwise copy is fully independent of the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(Me.MemberwiseClone, NumberProperties)
    End Function


    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim properties As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing


        ' The strings UseWholeNumbers, RangeHigh and RangeLow name the properties below that the
        ' grid binds to on this object, so they must match those property names.
        properties = propGrid.AppendSubCategory(categoryEnum, Enums.PropertyIdEnumeration.General, subcategoryName)

        propEnum = propGrid.AppendProperty(properties, Enums.PropertyIdEnumeration.CheckBox, "Use Whole Numbers", Me, "UseWholeNumbers", "")
        ' The checkbox feel and look make the flag appear as a checkbox rather than a text value.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether whole numbers are used to generate mixed numbers."

        propEnum = propGrid.AppendProperty(properties, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(properties, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

    <PropertyValueDisplayedAs("", "")> <System.ComponentModel.Browsable(True)> _
    Public Property UseWholeNumbers() As Boolean
        Get
            Return Me._useWholeNumbers
        End Get
        Set(ByVal value As Boolean)
            Me._useWholeNumbers = value
        End Set
    End Property

    ''' <summary>
    ''' The 1 to 99 limit comes only from the grid's validator; the setter stores any value and
    ''' never compares RangeLow with RangeHigh.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> <System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal value As Integer)
            Me._rangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> <System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal value As Integer)
            Me._rangeLow = value
        End Set
    End Property

End Class
