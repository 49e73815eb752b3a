' Holds the whole-number settings of a fraction exercise set: whether mixed numbers get whole
' parts, and the low and high bounds those parts are drawn from. GetProperties publishes the three
' values on a property grid bound by property name, so grid edits write straight into this object.
' Each grid entry is tagged ExerciseSetGenerate. The class is marked serializable and implements
' ICloneable.
#Region " Imports "


Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums

#End Region


<Serializable()> Public Class FractionsDivisionNumberProperties
    Implements ICloneable


#Region " Declarations "


    Private _useWholeNumbers As Boolean
    ''' <summary>
    ''' By default whole numbers are off, and when turned on they range from 1 to 9.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1


#End Region


#Region " Constructors "


    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    Public Sub New()
    End Sub


#End Region


#Region " Public Methods "


    ''' <summary>
    ''' Clone the object.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' Every field is a Boolean or an Integer, so the member copy shares nothing with the
        ' original.
        Return CType(Me.MemberwiseClone(), FractionsDivisionNumberProperties)

    End Function


#End Region


#Region " Properties "


    <PropertyValueDisplayedAs(New String() {"", ""}), Browsable(True)> Public Property UseWholeNumbers() As Boolean
        Get
            Return _useWholeNumbers
        End Get
        Set(ByVal value As Boolean)
            _useWholeNumbers = value
        End Set
    End Property

    ''' <summary>
    ''' The 1 to 99 limit comes from the grid validator, and the setters store any integer given.
    ''' The multiplication generator passes the low and high pair through CheckMinValue before
    ''' drawing values.
    ''' </summary>
    <PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {1, 99}), Browsable(True)> Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {1, 99}), Browsable(True)> Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property


#End Region


#Region " Public Methods "


    ''' <summary>
    ''' A null grid is rejected. categoryEnum is the parent under which a new subcategory titled
    ''' subcategoryName is added, and all three properties go under that subcategory.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)

        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If

        Dim subCatEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subCatEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)
        ' The property name strings must match the property names exactly, because the grid binds
        ' to them by name through this instance.
        propEnum = propGrid.AppendProperty(subCatEnum, PropertyIdEnumeration.CheckBox, "Use Whole Numbers", Me, "UseWholeNumbers", String.Empty)
        ' The checkbox row gets both the registered checkbox feel for editing and a checkbox look
        ' for display.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Specifies whether whole numbers are used to generate mixed numbers."

        propEnum = propGrid.AppendProperty(subCatEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", String.Empty)
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCatEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", String.Empty)
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub


#End Region


 
End Class
