' Holds generation settings for the minuend and the subtrahend of a subtraction exercise in two
' classes with identical members. Each class keeps a value range, a distribution choice and a
' rounding flag, and can add them to a SmartPropertyGrid subcategory. The grid binds each entry to
' the instance by property name, so edits write straight into these fields. Range and distribution
' entries carry the ExerciseSetGenerate tag, while Round carries ExerciseSetUpdate, so grid
' handlers can tell the two kinds of change apart.
Option Explicit On
Option Strict On

Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Enums
Imports System.Globalization

''' <summary>
''' Serializable, so these settings can be saved along with whatever owns them.
''' </summary>
<System.Serializable()> _
Public Class MinuendProperties
   Implements ICloneable

   ''' <summary>
   ''' A shallow copy is enough to make the clone independent, because every field is a Long, an
   ''' enum or a Boolean.
   ''' </summary>
   Public Function Clone() As Object Implements System.ICloneable.Clone
      Return CType(Me.MemberwiseClone(), MinuendProperties)
   End Function

   ''' <summary>
   ''' The defaults give a two-digit range, 10 to 99. Round starts False.
   ''' </summary>
   Private _rangeHigh As Long = 99
   Private _rangeLow As Long = 10
   Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
   Private _round As Boolean

   ''' <summary>
   ''' The min/max validator limits grid edits to ±9999999999999999. The setter itself stores any
   ''' Long, so code that sets the value directly skips that check.
   ''' </summary>
   <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999999L, 9999999999999999L}), System.ComponentModel.Browsable(True)> _
   Public Property RangeHigh() As Long
      Get
         Return Me._rangeHigh
      End Get
      Set(ByVal value As Long)
         Me._rangeHigh = value
      End Set
   End Property

   <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999999L, 9999999999999999L}), System.ComponentModel.Browsable(True)> _
   Public Property RangeLow() As Long
      Get
         Return Me._rangeLow
      End Get
      Set(ByVal value As Long)
         Me._rangeLow = value
      End Set
   End Property

   ''' <summary>
   ''' These are the texts the grid shows for the two distribution choices.
   ''' </summary>
   <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}), System.ComponentModel.Browsable(True)> _
   Public Property Distribution() As DistributionEnumeration
      Get
         Return Me._distribution
      End Get
      Set(ByVal value As DistributionEnumeration)
         Me._distribution = value
      End Set
   End Property

   ''' <summary>
   ''' Both display strings are empty, so the checkbox is shown without a True or False caption.
   ''' </summary>
   <PropertyValueDisplayedAs(New String() {"", ""}), System.ComponentModel.Browsable(True)> _
   Public Property Round() As Boolean
      Get
         Return Me._round
      End Get
      Set(ByVal value As Boolean)
         Me._round = value
      End Set
   End Property

   ''' <summary>
   ''' Adds a subcategory under categoryEnum and then the four settings beneath it, in the order
   ''' they appear. The property names passed as strings must match the property declarations
   ''' exactly, or the binding to this instance fails.
   ''' </summary>
   Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
      If propGrid Is Nothing Then
         Throw New ArgumentNullException("propGrid")
      End If

      Dim subcategory As PropertyEnumerator = Nothing
      Dim pEnum As PropertyEnumerator = Nothing
      Dim rangeText As String

      subcategory = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)
      ' The bounds are formatted with digit grouping in the current culture, for example
      ' "-9,999,999,999,999,999 to 9,999,999,999,999,999" in English, and must be kept equal to
      ' the validator bounds on the range properties.
      rangeText = (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999999L).ToString("N0", CultureInfo.CurrentCulture)

      pEnum = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
      pEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
      pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      pEnum = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
      pEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
      pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      pEnum = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
      pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      pEnum.Property.Value.Look = New PropertyRadioButtonLook
      ' Sizes the row to the number of displayed values, two here, so each radio button gets its
      ' own line.
      pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
      pEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
      pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      pEnum = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
      pEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      pEnum.Property.Value.Look = New PropertyCheckboxLook
      pEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
      ' Round is tagged differently from the range and distribution entries.
      pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

   End Sub
End Class

''' <summary>
''' Mirrors MinuendProperties member for member, with the same defaults, bounds and grid layout; a
''' change to one class is not carried into the other.
''' </summary>
<System.Serializable()> _
Public Class SubtrahendProperties
   Implements ICloneable

   Public Function Clone() As Object Implements System.ICloneable.Clone
      Return CType(Me.MemberwiseClone(), SubtrahendProperties)
   End Function

   Private _rangeHigh As Long = 99
   Private _rangeLow As Long = 10
   Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
   Private _round As Boolean

   <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999999L, 9999999999999999L})> _
   Public Property RangeHigh() As Long
      Get
         Return Me._rangeHigh
      End Get
      Set(ByVal value As Long)
         Me._rangeHigh = value
      End Set
   End Property

   <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999999L, 9999999999999999L}), System.ComponentModel.Browsable(True)> _
   Public Property RangeLow() As Long
      Get
         Return Me._rangeLow
      End Get
      Set(ByVal value As Long)
         Me._rangeLow = value
      End Set
   End Property

   <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
   Public Property Distribution() As DistributionEnumeration
      Get
         Return Me._distribution
      End Get
      Set(ByVal value As DistributionEnumeration)
         Me._distribution = value
      End Set
   End Property

   <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
   Public Property Round() As Boolean
      Get
         Return Me._round
      End Get
      Set(ByVal value As Boolean)
         Me._round = value
      End Set
   End Property

   ''' <summary>
   ''' Builds the same grid entries as MinuendProperties.GetProperties, bound to this instance, and
   ''' throws when no grid is given.
   ''' </summary>
   Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
      If propGrid Is Nothing Then
         Throw New ArgumentNullException("propGrid")
      End If

      Dim subcategory As PropertyEnumerator = Nothing
      Dim pEnum As PropertyEnumerator = Nothing
      Dim rangeText As String

      subcategory = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)
      rangeText = (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999999L).ToString("N0", CultureInfo.CurrentCulture)

      pEnum = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
      pEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
      pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      pEnum = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
      pEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
      pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      pEnum = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
      pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      pEnum.Property.Value.Look = New PropertyRadioButtonLook
      pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
      pEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
      pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      pEnum = propGrid.AppendProperty(subcategory, PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
      pEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      pEnum.Property.Value.Look = New PropertyCheckboxLook
      pEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
      pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

   End Sub
End Class
