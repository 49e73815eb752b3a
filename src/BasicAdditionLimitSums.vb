Option Strict On
Option Explicit On
Option Infer Off

Imports System.Globalization
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio.Enums
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Grid settings that keep each sum of a Basic Addition exercise between MinimumSum and
''' MaximumSum. The limit is off by default, and the default bounds 0 to 18 cover every sum of the
''' default addends 1 to 9.
''' </summary>
<Serializable()> Public Class BasicAdditionLimitSums
    Implements ICloneable

#Region " Properties "

    Private _limit As Boolean
    <PropertyValueDisplayedAs(New String() {"", ""}), Browsable(True)> Public Property Limit() As Boolean
        Get
            Return _limit
        End Get
        Set(ByVal value As Boolean)
            _limit = value
        End Set
    End Property

    Private _minimumSum As Integer
    ''' <summary>
    ''' The validator bounds of 0 to 19998, the largest sum of two addends, must match the valid
    ''' range text built in GetProperties.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 19998})> <Browsable(True)> Public Property MinimumSum() As Integer
        Get
            Return _minimumSum
        End Get
        Set(ByVal value As Integer)
            _minimumSum = value
        End Set
    End Property

    Private _maximumSum As Integer = 18
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 19998})> <Browsable(True)> Public Property MaximumSum() As Integer
        Get
            Return _maximumSum
        End Get
        Set(ByVal value As Integer)
            _maximumSum = value
        End Set
    End Property

#End Region

#Region " Clone "

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' All fields are value types, so a memberwise copy shares no state with the original.
        Return CType(Me.MemberwiseClone, BasicAdditionLimitSums)
    End Function

#End Region

#Region " GetProperties "
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subCategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        'Append a sub category to the category
        subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

        'Build the valid range text
        Dim validValues As String = 0.ToString("N0", CultureInfo.CurrentCulture) & " to " & _
            19998.ToString("N0", CultureInfo.CurrentCulture)

        'Add properties to subcategory
        propEnum = propGrid.AppendProperty(subCategoryEnum, PropertyIdEnumeration.CheckBox, "Limit", Me, "Limit", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = "Determines whether the sum of each exercise is kept between the minimum and maximum sum."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategoryEnum, PropertyIdEnumeration.General, "Maximum Sum", Me, "MaximumSum", "")
        propEnum.Property.Comment = "Sets the largest sum allowed when sums are limited. Valid values: " & validValues
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategoryEnum, PropertyIdEnumeration.General, "Minimum Sum", Me, "MinimumSum", "")
        propEnum.Property.Comment = "Sets the smallest sum allowed when sums are limited. Valid values: " & validValues
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub
#End Region

End Class
