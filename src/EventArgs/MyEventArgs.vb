' Defines the argument objects that travel with this program's events, each derived from
' System.EventArgs. Apart from MyEventArgs, which adds nothing, every class takes all its data
' through its constructor and exposes it as read-write properties, so a handler can read or
' replace the values it is given. Some constructors assign through the property and others write
' the backing field directly; the setters do nothing beyond storing, so both give the same state.
' None of the classes validates its input.
Namespace EventArgs
#Region "MyEventArgs"

''' <summary>
''' MyEventArgs carries no data beyond System.EventArgs, so a handler receiving it learns only that
''' the event occurred.
''' </summary>
<CLSCompliant(True)> _
Public Class MyEventArgs
    Inherits System.EventArgs

End Class

#End Region

#Region "Edit event args"

<CLSCompliant(True)> _
Public Class EditEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' Any value passed in is stored unchecked, including an integer that names no member of the
    ''' enumeration.
    ''' </summary>
    Private _propertyId As Enums.PropertyIdEnumeration

    Public Property PropertyId() As Enums.PropertyIdEnumeration
        Get
            Return _propertyId
        End Get
        Set(ByVal Value As Enums.PropertyIdEnumeration)
            _propertyId = Value
        End Set
    End Property

    Public Sub New(ByVal propertyId As Enums.PropertyIdEnumeration)
        Me.PropertyId = propertyId
    End Sub

End Class

#End Region

#Region "Run progress bar args"

<CLSCompliant(True)> _
Public Class RunProgressBarEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' The flag passes from sender to handler unchanged; there is no default other than the
    ''' constructor argument.
    ''' </summary>
    Private _enable As Boolean

    Public Property Enable() As Boolean
        Get
            Return _enable
        End Get
        Set(ByVal Value As Boolean)
            _enable = Value
        End Set
    End Property

    Public Sub New(ByVal enable As Boolean)
        Me.Enable = enable
    End Sub

End Class

#End Region

#Region "Recent doc selected args"

<CLSCompliant(True)> _
Public Class RecentDocSelectedEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' The String.Empty start value is always overwritten by the constructor, so Nothing can still
    ''' reach a handler if the sender passes it.
    ''' </summary>
    Private _filePath As String = String.Empty

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal Value As String)
            _filePath = Value
        End Set
    End Property

    Public Sub New(ByVal filePath As String)
        Me.FilePath = filePath
    End Sub

End Class

#End Region

#Region "Select grid item args"

<CLSCompliant(True)> _
Public Class SelectGridItemEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' As with the file path above, the initial String.Empty is replaced by the constructor
    ''' argument, which may be Nothing.
    ''' </summary>
    Private _name As String = String.Empty

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Public Sub New(ByVal name As String)
        Me._name = name
    End Sub

End Class

#End Region

#Region "Printer change event args"

<CLSCompliant(True)> _
Public Class PrinterChangeEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' PrinterSettings is a class, so this holds the sender's object itself; changes a handler
    ''' makes to it are visible to the sender.
    ''' </summary>
    Private _printerSettings As System.Drawing.Printing.PrinterSettings

    Public Property PrinterSettings() As System.Drawing.Printing.PrinterSettings
        Get
            Return _printerSettings
        End Get
        Set(ByVal Value As System.Drawing.Printing.PrinterSettings)
            _printerSettings = Value
        End Set
    End Property

    Public Sub New(ByVal printerSettings As System.Drawing.Printing.PrinterSettings)
        Me._printerSettings = printerSettings
    End Sub
End Class

#End Region

#Region "Location event args"

''' <summary>
''' Carries the point of a click on the page display, in display pixels.
''' </summary>
<CLSCompliant(True)> _
Public Class LocationEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' No range check is made, so negative or off-display coordinates are carried as given.
    ''' </summary>
    Private _left As Integer
    Private _top As Integer

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
        End Set
    End Property

    Public Sub New(ByVal left As Integer, ByVal top As Integer)
        Me._left = left
        Me._top = top
    End Sub

End Class

#End Region

#Region "Click event args"

''' <summary>
''' Carries the point of a double-click on the page display and whether shift was held.
''' </summary>
<CLSCompliant(True)> _
Public Class ClickEventArgs
    Inherits System.EventArgs

    Private _left As Integer
    Private _top As Integer
    ''' <summary>
    ''' Stored as given; together with Left and Top it lets one handler tell a plain double-click
    ''' from a shift double-click.
    ''' </summary>
    Private _shiftDown As Boolean

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
        End Set
    End Property

    Public Property ShiftDown() As Boolean
        Get
            Return _shiftDown
        End Get
        Set(ByVal Value As Boolean)
            _shiftDown = Value
        End Set
    End Property

    Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal shiftDown As Boolean)
        Me._left = left
        Me._top = top
        Me._shiftDown = shiftDown
    End Sub

End Class

#End Region
End Namespace
