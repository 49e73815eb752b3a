''' <summary>
''' Size, position and state of the main window, kept in ApplicationSettings and saved with the
''' other settings.
''' </summary>
Public Class WindowDimensions

    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer
    Private _windowState As FormWindowState = FormWindowState.Normal

    Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _width = Value
        End Set
    End Property

    Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _height = Value
        End Set
    End Property

    Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
        End Set
    End Property

    Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
        End Set
    End Property

    ''' <summary>
    ''' Saved and loaded as its number, for example 2 for Maximized.
    ''' </summary>
    Property WindowState() As FormWindowState
        Get
            Return _windowState
        End Get
        Set(ByVal Value As FormWindowState)
            _windowState = Value
        End Set
    End Property

End Class
