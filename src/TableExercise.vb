' Supplies the shared base for exercises laid out as a FlexTable with an optional Hints
' collection, placing the table to the right of the exercise-numbering area. Size comes from the
' table itself, and moves, colour changes and drawing pass through to the table after the base
' class has done its part. There is no single answer label or computed solution, so those members
' return defaults.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MySystem

Public MustInherit Class TableExercise
    Inherits Exercise

    Private _myValuesTable As New ValuesTable
    Private _myFlexTable As New FlexTable
    ''' <summary>
    ''' Stays Nothing until ApplyHints or the property setter assigns it.
    ''' </summary>
    Private _hintsCollection As Hints
    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)

#Region " Properties "

    Public Property MyValuesTable() As ValuesTable
        Get
            Return _myValuesTable
        End Get
        Set(ByVal Value As ValuesTable)
            _myValuesTable = Value
        End Set
    End Property

    Public Property MyFlexTable() As FlexTable
        Get
            Return _myFlexTable
        End Get
        Set(ByVal Value As FlexTable)
            _myFlexTable = Value
        End Set
    End Property

    Public Property MyHintsCollection() As Hints
        Get
            Return _hintsCollection
        End Get
        Set(ByVal Value As Hints)
            _hintsCollection = Value
        End Set
    End Property

#End Region

#Region " Constructors "

    Protected Sub New()
        MyBase.New()
    End Sub

#End Region

    ''' <summary>
    ''' With no Return, this yields 0.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
    End Sub

    Public Overrides Sub CalculateSolution()
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' For example, a table 200 wide with a numbering area of 30 gives an InnerWidth of 200 and
        ' an OuterWidth of 230.
        InnerHeight = MyFlexTable.Height
        InnerWidth = MyFlexTable.Width
        OuterWidth = MyFlexTable.Width + ExerciseNumberingAreaWidth
    End Sub

    Public Sub ApplyHints(ByVal hintsCollection As Hints)
        ' Keeps the hints for later reuse; a Name of "CountingTable" selects the table's
        ' counting-hint routine instead of the general one.
        MyHintsCollection = hintsCollection
        If Name = "CountingTable" Then
            MyFlexTable.ApplyCountingHints(hintsCollection)
        Else
            MyFlexTable.ApplyHints(hintsCollection)
        End If
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        MyFlexTable.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The table starts after the numbering area, so it sits to the right of the exercise
        ' number.
        MyFlexTable.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' Reads Me.Top after the base call, so the table takes the top the base class just set.
        MyFlexTable.SetLocationTop(Me.Top)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        MyFlexTable.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        MyFlexTable.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        MyFlexTable.ApplyFontColorChange(newColor)
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        MyFlexTable.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function

End Class
