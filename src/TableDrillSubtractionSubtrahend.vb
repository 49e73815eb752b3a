' Holds the settings for the subtrahend of a subtraction table drill: a value range and an
' ordering, which default to 1 through 9 in random order. GetProperties exposes the three settings
' in a SmartPropertyGrid PropertyGrid under a new subcategory. The grid binds each row to a
' property of this instance by name, with a comment and an ExerciseSetGenerate tag. Clone returns
' a member-wise copy.
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums

<Serializable()> _
Public Class TableDrillSubtractionSubtrahend
    Implements ICloneable

#Region " Fields "

#End Region

#Region " Constructors "

    'Sets default values
    '-------------------
    Public Sub New()

        ' Defaults for a new instance: 1 to 9, random order.
        RangeHigh = 9
        RangeLow = 1
        Order = OrderEnumeration.Random

    End Sub

#End Region

#Region " Methods "

    'Creates a copy of this instance.
    '--------------------------------
    Public Function Clone() As Object Implements ICloneable.Clone

        Dim instance As TableDrillSubtractionSubtrahend

        ' A member-wise copy is enough because every property is an Integer or an enumeration
        ' value.
        instance = CType(MemberwiseClone(), TableDrillSubtractionSubtrahend)

        Return instance

    End Function 'Clone

#End Region

#Region " Properties "

    ''' <summary>
    ''' The grid restricts both range ends to -999 through 999, the same limits spelled out in the
    ''' hint text that GetProperties builds.
    ''' </summary>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
        <ComponentModel.Browsable(True)> _
        Public Property RangeHigh() As Integer

    <ComponentModel.Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
    Public Property RangeLow() As Integer

    ''' <summary>
    ''' Shows the Order values in the grid under these three labels.
    ''' </summary>
    <PropertyValueDisplayedAsAttribute("Random", "Ascending", "Descending")> _
        <ComponentModel.Browsable(True)> _
        Public Property Order() As OrderEnumeration

#End Region

#Region " Public Methods "

    'Adds properties to the property grid
    '------------------------------------
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, _
                             ByVal categoryEnum As PropertyEnumerator, _
                             ByVal subcategoryName As String)

        ' Validate parameters.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing
        Dim validationHint As String

        ' All three rows below are added under this subcategory of the caller's category.
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

        ' Formatted with the current culture, for example "-999 to 999" under en-US.
        validationHint = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", CultureInfo.CurrentCulture)

        ' The grid binds to the property named in the string, so renaming RangeHigh, RangeLow or
        ' Order means updating these strings as well.
        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validationHint
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validationHint
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Order", Me, "Order", "")
        ' Order is edited with the grid's registered "list" feel, using the labels from
        ' PropertyValueDisplayedAsAttribute.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnum.Property.Comment = "Sets the order of the generated numbers."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

#End Region

End Class
