''' <summary>
''' One entry of the recent documents list: the full path and the file name shown for it.
''' </summary>
Public Class RecentDocument

    Private _filePath As String = String.Empty
    Private _fileName As String = String.Empty

    Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal Value As String)
            _filePath = Value
        End Set
    End Property

    Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal Value As String)
            _fileName = Value
        End Set
    End Property

End Class
