' Stores the dividend range and number order for a division table drill and adds them to the
' property grid under a caller-named sub-category. Every field is a value type, so the
' MemberwiseClone in Clone yields an independent copy.
Imports System.Globalization
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums

''' <summary> Contains the information about the values for the Dividend of a division problem</summary>
<Serializable()> _
Public Class TableDrillDivisionDividend
  Implements ICloneable
  ''' <summary>
  ''' By default, dividends run from 20 to 99 in random order.
  ''' </summary>
  Private _rangeHigh As Integer = 99
  Private _rangeLow As Integer = 20
  Private _order As OrderEnumeration = OrderEnumeration.Random

  ''' <summary> The highest possible value in the range</summary>
  <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), Browsable(True)> _
  Public Property RangeHigh() As Integer
    Get
      Return _rangeHigh
    End Get
    Set(ByVal Value As Integer)
      _rangeHigh = Value
    End Set
  End Property

  ''' <summary> The lowest possible value in the range</summary>
  <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), Browsable(True)> _
  Public Property RangeLow() As Integer
    Get
      Return _rangeLow
    End Get
    Set(ByVal Value As Integer)
      _rangeLow = Value
    End Set
  End Property

  ''' <summary> Sets the order of the generated numbers.</summary>
  <PropertyValueDisplayedAs("Random", "Ascending", "Descending"), Browsable(True)> _
  Public Property Order() As OrderEnumeration
    Get
      Return _order
    End Get
    Set(ByVal Value As OrderEnumeration)
      _order = Value
    End Set
  End Property

  Public Function Clone() As Object Implements System.ICloneable.Clone
    Return DirectCast(Me.MemberwiseClone(), TableDrillDivisionDividend)
  End Function

  Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)

    If (propGrid Is Nothing) Then
      Throw New ArgumentNullException("propGrid")
    End If

    Dim subcategory As PropertyEnumerator = Nothing
    Dim prop As PropertyEnumerator = Nothing
    ' The sub-category is appended under the enumerator the caller passes in, with the caller's
    ' name as its heading.
    subcategory = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)
    ' The grid comment repeats the validator bounds, formatted for the current culture. These
    ' literals must stay in step with the PropertyValidator attributes on RangeHigh and RangeLow.
    Dim validatorRange As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", CultureInfo.CurrentCulture)

    prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
    prop.Property.Comment = "Sets the high end of the value range. Valid values: " & validatorRange
    ' All three properties carry the same ExerciseSetGenerate tag, which code handling grid
    ' changes can read from Property.Tag.
    prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
    prop.Property.Comment = "Sets the low end of the value range. Valid values: " & validatorRange
    prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    prop = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Order", Me, "Order", "")
    ' The registered list feel presents Order as a choice among its values rather than as free
    ' text.
    prop.Property.Feel = propGrid.GetRegisteredFeel("list")
    prop.Property.Comment = "Sets the order of the generated numbers."
    prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

  End Sub

End Class
