' Holds a serializable, cloneable group of number settings for fraction subtraction exercises:
' whether whole numbers are used, and the low and high ends of their range. GetProperties places
' these settings in a property grid under a caller-named subcategory.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums

<System.Serializable()> _
Public Class FractionsSubtractionNumberProperties
    Implements ICloneable

#Region "Properties"
    Private _useWholeNumbers As Boolean
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1

    ''' <summary>
    ''' MemberwiseClone is enough here because every field is a Boolean or Integer value, so the
    ''' copy shares no state with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Return CType(Me.MemberwiseClone(), FractionsSubtractionNumberProperties)

    End Function

    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property UseWholeNumbers() As Boolean
        Get
            Return _useWholeNumbers
        End Get
        Set(ByVal value As Boolean)
            _useWholeNumbers = value
        End Set
    End Property

    ''' <summary>
    ''' The validator keeps both range bounds within 1 to 99.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property
#End Region

#Region "Functions"
    ''' <summary>
    ''' Appends a subcategory named subcategoryName under categoryEnum and adds the three settings
    ''' to it, each tagged ExerciseSetGenerate. Throws when propGrid is Nothing, before anything is
    ''' added.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.CheckBox, "Use Whole Numbers", Me, "UseWholeNumbers", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether whole numbers are used to generate mixed numbers."

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

#End Region

End Class
