''' <summary>
''' Holds one clip-art entry as plain data: a file name, a file path and an integer image index, all
''' settable without checks. Both strings start as empty strings instead of Nothing, so readers need
''' not test them for null.
''' </summary>
Public Class ClipartItem
    Private _fileName As String = String.Empty
    Private _filePath As String = String.Empty
    Private _imageIndex As Integer

    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal Value As String)
            _fileName = Value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal Value As String)
            _filePath = Value
        End Set
    End Property

    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
        Set(ByVal Value As Integer)
            _imageIndex = Value
        End Set
    End Property

End Class
