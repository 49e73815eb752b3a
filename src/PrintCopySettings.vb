''' <summary>
''' Holds the copy options for a print job: whether to keep them, separate counts for documents and
''' keys, and whether to collate. Each count starts at one and collation starts on. The properties
''' only store their values, so zero or negative counts are kept as given.
''' </summary>
Public Class PrintCopySettings

    Private _saveCopySettings As Boolean

    Property SaveCopySettings() As Boolean
        Get
            Return _saveCopySettings
        End Get
        Set(ByVal Value As Boolean)
            _saveCopySettings = value
        End Set
    End Property

    Private _documents As Integer = 1

    Property Documents() As Integer
        Get
            Return _documents
        End Get
        Set(ByVal Value As Integer)
            _documents = value
        End Set
    End Property

    Private _keys As Integer = 1

    Property Keys() As Integer
        Get
            Return _keys
        End Get
        Set(ByVal Value As Integer)
            _keys = value
        End Set
    End Property

    Private _collate As Boolean = True

    Property Collate() As Boolean
        Get
            Return _collate
        End Get
        Set(ByVal Value As Boolean)
            _collate = Value
        End Set
    End Property

End Class
