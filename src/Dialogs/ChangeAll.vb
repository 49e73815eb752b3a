Namespace Dialogs
''' <summary>
''' Holds one word replacement. BadWord and NewWord start as empty strings.
''' </summary>
Public Class ChangeAll
    ''' <summary>
    ''' Index has no initializer, so it reads 0 until set, and the setter stores any Integer,
    ''' negatives included, without a check.
    ''' </summary>
    Private _intIndex As Integer
    Public Property Index() As Integer
        Get
            Return Me._intIndex
        End Get
        Set(ByVal value As Integer)
            Me._intIndex = value
        End Set
    End Property
    Private _strBadWord As String = String.Empty
    ''' <summary>
    ''' The setter stores whatever it is given, so BadWord can become Nothing after starting empty.
    ''' </summary>
    Public Property BadWord() As String
        Get
            Return Me._strBadWord
        End Get
        Set(ByVal value As String)
            Me._strBadWord = value
        End Set
    End Property
    Private _strNewWord As String = String.Empty
    ''' <summary>
    ''' NewWord is stored the same way, and no code links it to BadWord or Index.
    ''' </summary>
    Public Property NewWord() As String
        Get
            Return Me._strNewWord
        End Get
        Set(ByVal value As String)
            Me._strNewWord = value
        End Set
    End Property
End Class
End Namespace
