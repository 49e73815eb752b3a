#Region " Imports "

Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties

Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization


#End Region

''' <summary>
''' The MultiplierProperties class defines the multiplier properties
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class MultiplierProperties
    Implements ICloneable

#Region " Constructors "

  ''' <summary>
  ''' Default constructor
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    ' Defaults match the multiplicand: 10 to 99, normal distribution and decimals "0".
    Me._rangeHigh = 99
    Me._rangeLow = 10
    Me._distribution = DistributionEnumeration.Normal
    Me._decimals = CType(0, String)
  End Sub
  '----------------------------------------------------------------------------

#End Region

#Region " Methods "

  ''' <summary>
    ''' Creates a duplicate of the requested object.
  ''' </summary>
  ''' <returns>A duplicate of the requested object.</returns>
  ''' <remarks>
  ''' This method performs a shallow copy of the current <see cref="Object"></see>.
  ''' A shallow copy of an object copies only the top-level object, not objects referenced
  ''' by the original object.
  ''' </remarks>
    Public Function Clone() As Object Implements ICloneable.Clone

        ' All fields are value types or String, so this shallow copy is fully independent of the
        ' original.
        Return DirectCast(Me.MemberwiseClone(), MultiplierProperties)

    End Function
  '----------------------------------------------------------------------------

#End Region

#Region " Properties "

  ''' <summary>
  ''' Gets/sets the multiplier high value range
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {-99999L, 99999L})> _
  Public Property RangeHigh() As Long
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal Value As Long)
            Me._rangeHigh = Value
        End Set
    End Property
  Private _rangeHigh As Long
  '----------------------------------------------------------------------------

  ''' <summary>
  ''' Gets/sets the multiplier low value range
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {-99999L, 99999L})> _
  Public Property RangeLow() As Long
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal Value As Long)
            Me._rangeLow = Value
        End Set
    End Property
  Private _rangeLow As Long
  '----------------------------------------------------------------------------

  ''' <summary>
  ''' Determines whether the values should be drawn based on a normal or balanced set of values across the high and low range.
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Normal", "Balanced"})> _
  Public Property Distribution() As DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            Me._distribution = value
        End Set
    End Property
  Private _distribution As DistributionEnumeration
  '----------------------------------------------------------------------------

  ''' <summary>
  ''' Determines the number of decimals to place in each number as well as round down to the highest value.
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <TypeConverter(GetType(TypeConverters.ConverterGeneric)), _
  Editor(GetType(Editors.EditorDecimals), GetType(UITypeEditor))> _
  Public Property Decimals() As String
        Get
            Return Me._decimals
        End Get
        Set(ByVal value As String)
            Me._decimals = value
        End Set
    End Property
      Private _decimals As String
  '----------------------------------------------------------------------------

  ''' <summary>
  ''' Determines whether the values should be rouned down to the highest place value or not. (Ex: 289 to 200)
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
  Public Property Round() As Boolean
    Get
      Return Me._round
    End Get
    Set(ByVal value As Boolean)
      Me._round = value
    End Set
  End Property
    Private _round As Boolean
  '----------------------------------------------------------------------------

  ''' <summary>
  ''' Define and draw all selectable exercise properties
  ''' </summary>
  '''<param name="propGrid">PropertyGrid object</param>
  ''' <param name="categoryEnum">Category PropertyEnumerator</param>
  ''' <param name="subcategoryName">Subcategory name</param>
  ''' <remarks></remarks>
  Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
    If (propGrid Is Nothing) Then
      Throw New ArgumentNullException("propGrid")
    End If

        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
    Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
    Dim minMaxRangeString As String

    subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)

    ' In an en-US culture this reads "-99,999 to 99,999". Keep it in step with the validator
    ' attributes.
    minMaxRangeString = (-99999).ToString("N0", CultureInfo.CurrentCulture) & " to " & 99999.ToString("N0", CultureInfo.CurrentCulture)

    propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
    propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & minMaxRangeString
    propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
    propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & minMaxRangeString
    propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
    propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
    ' The height multiplier equals the number of displayed choices, so Normal and Balanced each
    ' get a row.
    propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
    propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
    propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    'Decimals added. Selecting any amount will create a number followed by the selected decimals.
    propEnum = propGrid.AppendProperty(subcategoryEnum, 8001, "Decimals", Me, "Decimals", "")
    propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    propEnum.Property.Comment = "Sets the number of decimal places in each number."

    propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
    propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
    propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
    propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
  End Sub
  '----------------------------------------------------------------------------

#End Region

End Class
