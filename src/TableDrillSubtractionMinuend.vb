' Holds the low and high limits and the ordering used to generate the minuend values, which
' TableDrillSubtraction places along the table's header row, and exposes them in the property
' grid. GetProperties adds a subcategory under the caller's category with three entries bound by
' name to RangeHigh, RangeLow and Order, so grid edits go straight into this object's fields. The
' owning activity clones this object with itself and passes it to the XML property readers and
' writers under the name Minuend.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid


<Serializable()> _
Public Class TableDrillSubtractionMinuend

    Implements ICloneable


#Region "Private Variables"

    Private _rangeHigh As Integer
    Private _rangeLow As Integer
    Private _order As Enums.OrderEnumeration

#End Region


#Region "Constructor"

    ''' <summary>
    ''' Defaults give minuends 10 to 18 in random order. A low above the high is not rejected here;
    ''' GenerateNewValues lowers the low to the high before generating.
    ''' </summary>
    Public Sub New()
        Me._rangeHigh = 18
        Me._rangeLow = 10
        Me._order = Enums.OrderEnumeration.Random
    End Sub

#End Region


#Region "Cloneable Interface"

    'Return a deep copy of the object implementing this method.
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone is enough for an independent copy because every field is a value type.
        Dim copy As TableDrillSubtractionMinuend
        copy = DirectCast(MemberwiseClone(), TableDrillSubtractionMinuend)
        Return copy
    End Function

#End Region


#Region "Public Properties"

    ''' <summary>
    ''' The grid's validator limits entries to -999 through 999, the same bounds that the range text
    ''' in GetProperties states.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    <Browsable(True)> _
    Public Property RangeHigh() As Integer
        Set(ByVal value As Integer)
            Me._rangeHigh = value
        End Set
        Get
            Return Me._rangeHigh
        End Get
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    <Browsable(True)> _
    Public Property RangeLow() As Integer
        Set(ByVal value As Integer)
            Me._rangeLow = value
        End Set
        Get
            Return Me._rangeLow
        End Get
    End Property

    ''' <summary>
    ''' Display names for the three order values, shown in the list feel set in GetProperties.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Random", "Ascending", "Descending")> _
    Public Property Order() As Enums.OrderEnumeration
        Set(ByVal value As Enums.OrderEnumeration)
            Me._order = value
        End Set
        Get
            Return Me._order
        End Get
    End Property

#End Region


#Region "Public Methods"

    ''' <summary>
    ''' The property names passed to AppendProperty must match the public properties exactly, since
    ''' the grid binds to them by name on this instance.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)

        'Validate arguments.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'Local variables.
        Dim propEnumMain As PropertyEnumerator = Nothing
        Dim propEnumNew As PropertyEnumerator = Nothing
        Dim range As String

        'Create subcategory.
        propEnumMain = propGrid.AppendSubCategory(categoryEnum, Enums.PropertyIdEnumeration.General, subcategoryName)

        'Create range string.
        range = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", CultureInfo.CurrentCulture)

        'Add range high property.
        propEnumNew = propGrid.AppendProperty(propEnumMain, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propEnumNew.Property.Comment = "Sets the high end of the value range. Valid values: " & range & ". To avoid negative answers, the range for the minuend must be higher than the range for the subtrahend."
        propEnumNew.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'Add range low property.
        propEnumNew = propGrid.AppendProperty(propEnumMain, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnumNew.Property.Comment = "Sets the low end of the value range. Valid values: " & range & ". To avoid negative answers, the range for the minuend must be higher than the range for the subtrahend."
        propEnumNew.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'Add order property.
        propEnumNew = propGrid.AppendProperty(propEnumMain, Enums.PropertyIdEnumeration.General, "Order", Me, "Order", "")
        ' The registered list feel shows Order as a drop-down of the display names declared on the
        ' property.
        propEnumNew.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnumNew.Property.Comment = "Sets the order of the generated numbers."
        propEnumNew.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

#End Region

End Class
