' Working replacement for the VisualHint Smart PropertyGrid library (no registry serves it), written
' from the program's own calls; it is not the original library. See README.md.
' This file: the arguments of the grid's Protected Overridable On... methods.

Namespace VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' Base of the grid's event arguments: the row concerned.
    ''' </summary>
    Public Class PropertyEventArgs
        Inherits System.EventArgs

        Private ReadOnly _propertyEnum As PropertyEnumerator

        Public Sub New(ByVal propertyEnum As PropertyEnumerator)
            _propertyEnum = propertyEnum
        End Sub

        Public ReadOnly Property PropertyEnum() As PropertyEnumerator
            Get
                Return _propertyEnum
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A value was set on the bound object from the grid.
    ''' </summary>
    Public Class PropertyChangedEventArgs
        Inherits PropertyEventArgs

        Public Sub New(ByVal propertyEnum As PropertyEnumerator)
            MyBase.New(propertyEnum)
        End Sub

    End Class

    ''' <summary>
    ''' The button of an "editbutton" row was clicked.
    ''' </summary>
    Public Class PropertyButtonClickedEventArgs
        Inherits PropertyEventArgs

        Public Sub New(ByVal propertyEnum As PropertyEnumerator)
            MyBase.New(propertyEnum)
        End Sub

    End Class

    Public Class PropertySelectedEventArgs
        Inherits PropertyEventArgs

        Public Sub New(ByVal propertyEnum As PropertyEnumerator)
            MyBase.New(propertyEnum)
        End Sub

    End Class

    ''' <summary>
    ''' A row was expanded or collapsed.
    ''' </summary>
    Public Class PropertyExpandedEventArgs
        Inherits PropertyEventArgs

        Public Sub New(ByVal propertyEnum As PropertyEnumerator)
            MyBase.New(propertyEnum)
        End Sub

    End Class

    ''' <summary>
    ''' The in-place control of the selected row is being shown: a PropInPlaceCheckbox, a
    ''' PropInPlaceRadioButton, or the text/list editor.
    ''' </summary>
    Public Class InPlaceCtrlVisibleEventArgs
        Inherits PropertyEventArgs

        Private ReadOnly _inPlaceCtrl As Control

        Public Sub New(ByVal propertyEnum As PropertyEnumerator, ByVal inPlaceCtrl As Control)
            MyBase.New(propertyEnum)
            _inPlaceCtrl = inPlaceCtrl
        End Sub

        Public ReadOnly Property InPlaceCtrl() As Control
            Get
                Return _inPlaceCtrl
            End Get
        End Property

    End Class

    ''' <summary>
    ''' An up or down button of an "editupdown" row was pressed. Value holds the current text; the
    ''' handler may replace it with the new text. Left unchanged, a number steps by one.
    ''' </summary>
    Public Class PropertyUpDownEventArgs
        Inherits PropertyEventArgs

        Public Enum UpDownButtons
            Up
            Down
        End Enum

        Private ReadOnly _buttonPressed As UpDownButtons
        Private _value As String

        Public Sub New(ByVal propertyEnum As PropertyEnumerator, ByVal buttonPressed As UpDownButtons, ByVal value As String)
            MyBase.New(propertyEnum)
            _buttonPressed = buttonPressed
            _value = value
        End Sub

        Public ReadOnly Property ButtonPressed() As UpDownButtons
            Get
                Return _buttonPressed
            End Get
        End Property

        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property

    End Class

End Namespace
