''' <summary>
''' Holds one Boolean flag for each topic group of math folders shown in a tree view. The groups run
''' from basic and advanced number operations through fractions, geometry, measurement and graphing
''' to money, fifteen flags in all. Only the basic number operations flag starts as True; every
''' other flag starts as False, the default for a Boolean field. Each property is a plain get and
''' set over its own backing field, with no checks and no change notification. Setting one flag
''' therefore never affects another, and any combination is accepted, including all True or all
''' False. A caller that needs to react when a flag changes must compare old and new values itself,
''' because this class raises no event.
''' </summary>
Public Class TreeViewFolders

    Private _algebra As Boolean

    Public Property Algebra() As Boolean
        Get
            Return _algebra
        End Get
        Set(ByVal Value As Boolean)
            _algebra = value
        End Set
    End Property

    Private _advancedNumberOperations As Boolean

    Public Property AdvancedNumberOperations() As Boolean
        Get
            Return _advancedNumberOperations
        End Get
        Set(ByVal Value As Boolean)
            _advancedNumberOperations = value
        End Set
    End Property

    Private _basicNumberOperations As Boolean = True

    Public Property BasicNumberOperations() As Boolean
        Get
            Return _basicNumberOperations
        End Get
        Set(ByVal Value As Boolean)
            _basicNumberOperations = value
        End Set
    End Property

    Private _tablesAndDrills As Boolean

    Public Property TablesAndDrills() As Boolean
        Get
            Return _tablesAndDrills
        End Get
        Set(ByVal Value As Boolean)
            _tablesAndDrills = value
        End Set
    End Property

    Private _fractions As Boolean

    Public Property Fractions() As Boolean
        Get
            Return _fractions
        End Get
        Set(ByVal Value As Boolean)
            _fractions = value
        End Set
    End Property

    Private _numberConcepts As Boolean

    Public Property NumberConcepts() As Boolean
        Get
            Return _numberConcepts
        End Get
        Set(ByVal Value As Boolean)
            _numberConcepts = value
        End Set
    End Property

    Private _numeration As Boolean

    Public Property Numeration() As Boolean
        Get
            Return _numeration
        End Get
        Set(ByVal Value As Boolean)
            _numeration = value
        End Set
    End Property

    Private _ratioPercent As Boolean

    Public Property RatioPercent() As Boolean
        Get
            Return _ratioPercent
        End Get
        Set(ByVal Value As Boolean)
            _ratioPercent = value
        End Set
    End Property

    Private _time As Boolean

    Public Property Time() As Boolean
        Get
            Return _time
        End Get
        Set(ByVal Value As Boolean)
            _time = value
        End Set
    End Property

    Private _geometry As Boolean

    Public Property Geometry() As Boolean
        Get
            Return _geometry
        End Get
        Set(ByVal Value As Boolean)
            _geometry = value
        End Set
    End Property

    Private _puzzles As Boolean

    Public Property Puzzles() As Boolean
        Get
            Return _puzzles
        End Get
        Set(ByVal Value As Boolean)
            _puzzles = value
        End Set
    End Property

    Private _measurement As Boolean

    Public Property Measurement() As Boolean
        Get
            Return _measurement
        End Get
        Set(ByVal Value As Boolean)
            _measurement = value
        End Set
    End Property

    Private _graphing As Boolean

    Public Property Graphing() As Boolean
        Get
            Return _graphing
        End Get
        Set(ByVal Value As Boolean)
            _graphing = value
        End Set
    End Property

    Private _coordinates As Boolean

    Public Property Coordinates() As Boolean
        Get
            Return _coordinates
        End Get
        Set(ByVal Value As Boolean)
            _coordinates = value
        End Set
    End Property

    Private _money As Boolean

    Public Property Money() As Boolean
        Get
            Return _money
        End Get
        Set(ByVal Value As Boolean)
            _money = value
        End Set
    End Property

End Class
