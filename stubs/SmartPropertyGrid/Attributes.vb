' Working replacement for the VisualHint Smart PropertyGrid library (no registry serves it), written
' from the program's own calls; it is not the original library. See README.md.
' This file: the attributes the program puts on its properties, the validators, feels and looks.
Imports System.Globalization

Namespace VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' Gives a property a validator: its type and the arguments of its constructor, e.g.
    ''' (GetType(PropertyValidatorMinMax), 0, 100) or (GetType(PropertyValidatorMinMax), New Object() {0L, 9999L}).
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class PropertyValidatorAttribute
        Inherits Attribute

        Private ReadOnly _validatorType As Type
        Private ReadOnly _arguments As Object()

        Public Sub New(ByVal validatorType As Type, ByVal ParamArray arguments As Object())
            _validatorType = validatorType
            _arguments = arguments
        End Sub

        Friend Function CreateValidator() As PropertyValidatorBase
            Return CType(Activator.CreateInstance(_validatorType, _arguments), PropertyValidatorBase)
        End Function

    End Class

    ''' <summary>
    ''' The strings shown for a property's choices, in order: one per enum field (per flag of a Flags
    ''' enum), True then False for a Boolean, or the allowed values of a String. With a child name,
    ''' or with a first string that names one, they apply to that child row of a Font property.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=True)>
    Public Class PropertyValueDisplayedAsAttribute
        Inherits Attribute

        Private ReadOnly _childName As String
        Private ReadOnly _displayedValues As String()

        Public Sub New(ByVal ParamArray displayedValues As String())
            _displayedValues = displayedValues
        End Sub

        Public Sub New(ByVal childPropertyName As String, ByVal displayedValues As String())
            _childName = childPropertyName
            _displayedValues = displayedValues
        End Sub

        Friend ReadOnly Property ChildName() As String
            Get
                Return _childName
            End Get
        End Property

        Friend ReadOnly Property DisplayedValues() As String()
            Get
                Return _displayedValues
            End Get
        End Property

        ''' <summary>
        ''' Unique per instance, so TypeDescriptor keeps every one of them on a property.
        ''' </summary>
        Public Overrides ReadOnly Property TypeId() As Object
            Get
                Return Me
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The feel (see PropertyGrid.GetRegisteredFeel) of a child row of a Font property.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=True)>
    Public Class PropertyFeelAttribute
        Inherits Attribute

        Private ReadOnly _childName As String
        Private ReadOnly _feelName As String

        Public Sub New(ByVal childPropertyName As String, ByVal feelName As String)
            _childName = childPropertyName
            _feelName = feelName
        End Sub

        Friend ReadOnly Property ChildName() As String
            Get
                Return _childName
            End Get
        End Property

        Friend ReadOnly Property FeelName() As String
            Get
                Return _feelName
            End Get
        End Property

        Public Overrides ReadOnly Property TypeId() As Object
            Get
                Return Me
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The look (a PropertyLook type) of a child row of a Font property.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=True)>
    Public Class PropertyLookAttribute
        Inherits Attribute

        Private ReadOnly _childName As String
        Private ReadOnly _lookType As Type

        Public Sub New(ByVal childPropertyName As String, ByVal lookType As Type)
            _childName = childPropertyName
            _lookType = lookType
        End Sub

        Friend ReadOnly Property ChildName() As String
            Get
                Return _childName
            End Get
        End Property

        Friend ReadOnly Property LookType() As Type
            Get
                Return _lookType
            End Get
        End Property

        Public Overrides ReadOnly Property TypeId() As Object
            Get
                Return Me
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Passed to AppendProperty for a Font property: leaves out the child row of that name.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=True)>
    Public Class PropertyHideAttribute
        Inherits Attribute

        Private ReadOnly _childName As String

        Public Sub New(ByVal childPropertyName As String)
            _childName = childPropertyName
        End Sub

        Friend ReadOnly Property ChildName() As String
            Get
                Return _childName
            End Get
        End Property

        Public Overrides ReadOnly Property TypeId() As Object
            Get
                Return Me
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Marks a property whose EditorAttribute is to be used even where the grid has a feel of its
    ''' own for the type (Color). This grid always uses the property's editor, so it only marks.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class ForceEditorAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Checks a value before the grid sets it.
    ''' </summary>
    Public MustInherit Class PropertyValidatorBase

        Public MustOverride Function Check(ByVal value As Object) As Boolean

    End Class

    ''' <summary>
    ''' Accepts numbers from min to max, both included. min and max may be Integer, Long or Decimal.
    ''' </summary>
    Public Class PropertyValidatorMinMax
        Inherits PropertyValidatorBase

        Private ReadOnly _min As Object
        Private ReadOnly _max As Object

        Public Sub New(ByVal min As Object, ByVal max As Object)
            _min = min
            _max = max
        End Sub

        Public Overrides Function Check(ByVal value As Object) As Boolean
            Dim number As Decimal = Convert.ToDecimal(value, CultureInfo.InvariantCulture)
            Return number >= Convert.ToDecimal(_min, CultureInfo.InvariantCulture) AndAlso number <= Convert.ToDecimal(_max, CultureInfo.InvariantCulture)
        End Function

    End Class

    ''' <summary>
    ''' Names the in-place control of a row: "checkbox", "radiobutton", "editupdown", "list",
    ''' "editlist" or "editbutton". Any other name gives a text box.
    ''' </summary>
    Public Class PropertyFeel

        Private ReadOnly _name As String

        Friend Sub New(ByVal name As String)
            _name = name
        End Sub

        Friend ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

    End Class

    ''' <summary>
    ''' How a value is drawn while its row is not being edited.
    ''' </summary>
    Public Class PropertyLook
    End Class

    ''' <summary>
    ''' One check box per displayed value (a single one for a Boolean).
    ''' </summary>
    Public Class PropertyCheckboxLook
        Inherits PropertyLook
    End Class

    ''' <summary>
    ''' One radio button per displayed value.
    ''' </summary>
    Public Class PropertyRadioButtonLook
        Inherits PropertyLook
    End Class

    ''' <summary>
    ''' A font name drawn in that font.
    ''' </summary>
    Public Class PropertyFontNameLook
        Inherits PropertyLook
    End Class

End Namespace
