Imports ZallaLor.MathResourceStudio.Properties.Common

''' <summary>
''' Layout record for one element of the data. DataSectionIndex and DataElementIndex point back to
''' the source element, and Rows holds its laid-out rows.
''' </summary>
Public Class DisplayElement

#Region "Member Variables"
    Private _dataSectionIndex As Integer
    Private _dataElementIndex As Integer
    ''' <summary>
    ''' The rows collection is created with the element, so Rows is never Nothing and starts empty;
    ''' layout code adds rows to this same instance.
    ''' </summary>
    Private _rows As New MyCollections.TCollection(Of DisplayRow)
    Private _width As Integer
    Private _height As Integer
    ''' <summary>
    ''' Padding starts with a default instance, while the answer bank fields below get no default.
    ''' </summary>
    Private _padding As New PaddingProperties
    Private _backgroundColor As Drawing.Color = Color.White
    ''' <summary>
    ''' Border and Padding start with default instances, but AnswerBankBorder and AnswerBankPadding
    ''' start as Nothing until assigned, so check them before use.
    ''' </summary>
    Private _border As BorderProperties = New BorderProperties
    ''' <summary>
    ''' The answer bank has its own background color, which also starts white and is independent of
    ''' BackgroundColor, so changing one leaves the other as it was.
    ''' </summary>
    Private _answerBankBackgroundColor As Drawing.Color = Drawing.Color.White
    Private _answerBankBorder As BorderProperties
    Private _answerBankPadding As PaddingProperties
    Private _forceToNextPage As Boolean
    Private _okToPrintForEvaluation As Boolean
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' DataSectionIndex and DataElementIndex are stored as given, with no range check against the
    ''' data they refer to, so callers must keep them valid.
    ''' </summary>
    Public Property DataSectionIndex() As Integer
        Get
            Return _dataSectionIndex
        End Get
        Set(ByVal value As Integer)
            _dataSectionIndex = value
        End Set
    End Property

    Public Property DataElementIndex() As Integer
        Get
            Return _dataElementIndex
        End Get
        Set(ByVal value As Integer)
            _dataElementIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Rows is read-only only as a reference: callers can add, remove or clear rows, but can't swap
    ''' in another collection.
    ''' </summary>
    Public ReadOnly Property Rows() As MyCollections.TCollection(Of DisplayRow)
        Get
            Return _rows
        End Get
    End Property

    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Public Property Padding() As PaddingProperties
        Get
            Return _padding
        End Get
        Set(ByVal value As PaddingProperties)
            _padding = value
        End Set
    End Property

    Public Property BackgroundColor() As Drawing.Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal value As Drawing.Color)
            _backgroundColor = value
        End Set
    End Property

    Public Property Border() As BorderProperties
        Get
            Return _border
        End Get
        Set(ByVal value As BorderProperties)
            _border = value
        End Set
    End Property

    Public Property AnswerBankBackgroundColor() As Drawing.Color
        Get
            Return _answerBankBackgroundColor
        End Get
        Set(ByVal value As Drawing.Color)
            _answerBankBackgroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' No default is created here, so reading AnswerBankBorder before assigning it returns Nothing.
    ''' </summary>
    Public Property AnswerBankBorder() As BorderProperties
        Get
            Return _answerBankBorder
        End Get
        Set(ByVal value As BorderProperties)
            _answerBankBorder = value
        End Set
    End Property

    Public Property AnswerBankPadding() As PaddingProperties
        Get
            Return _answerBankPadding
        End Get
        Set(ByVal value As PaddingProperties)
            _answerBankPadding = value
        End Set
    End Property

    ''' <summary>
    ''' ForceToNextPage is only stored here and starts False; this class doesn't act on it, so any
    ''' page break it implies must come from the code that reads it.
    ''' </summary>
    Public Property ForceToNextPage() As Boolean
        Get
            Return _forceToNextPage
        End Get
        Set(ByVal value As Boolean)
            _forceToNextPage = value
        End Set
    End Property

    ''' <summary>
    ''' Like ForceToNextPage, this flag starts False and has no effect inside this class.
    ''' </summary>
    Public Property OkToPrintForEvaluation() As Boolean
        Get
            Return _okToPrintForEvaluation
        End Get
        Set(ByVal value As Boolean)
            _okToPrintForEvaluation = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Disposes each row. Setting the loop variable to Nothing doesn't clear the collection; the
    ''' rows stay in Rows.
    ''' </summary>
    Public Sub Dispose()
        ' Only the rows are disposed; Border, Padding and the answer bank properties are left as
        ' they are, and because the rows stay in Rows, a second call disposes each of them again.
        For Each row As DisplayRow In Me.Rows
            row.Dispose()
            row = Nothing
        Next
    End Sub
#End Region

End Class
