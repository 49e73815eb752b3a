' Provides the shared behaviour for exercises drawn as a keyed set of labels and lines tied to one
' NumberGroup, with subclasses filling the collections and laying them out through
' RefreshStructureFormat. The label keyed "answer" is handled apart from the rest: it keeps its
' colour on font changes, is drawn only for the key, and supplies the answer width. Moves,
' recolouring and drawing all walk both collections, so every label and line stays in step with
' the exercise's base position.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MySystem

Public MustInherit Class LabelLineExercise
    Inherits Exercise

    ''' <summary>
    ''' Set by the second constructor or by AddNumberGroup; it stays Nothing after the parameterless
    ''' constructor until one of those is called.
    ''' </summary>
    Private _numberGroup As NumberGroup
    Private _lines As New XLineCollection
    Private _labels As New XLabelCollection

    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

#Region " Properties "

    Public ReadOnly Property NumberGroup() As NumberGroup
        Get
            Return _numberGroup
        End Get
    End Property

    Public ReadOnly Property Lines() As XLineCollection
        Get
            Return _lines
        End Get
    End Property

    Public ReadOnly Property Labels() As XLabelCollection
        Get
            Return _labels
        End Get
    End Property

#End Region

#Region " Constructors "

    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New()
        _numberGroup = numberGroup
    End Sub

#End Region

    Public Sub AddNumberGroup(ByVal numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' Relies on a label stored under the key "answer".
        Return Labels("answer").Width
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        ' Any NullReferenceException raised while looking up the "answerLine" entry is caught and
        ' ignored, so the call then changes nothing.
        Try
            If Lines.Contains(Lines("answerLine")) Then Lines("answerLine").Visible = visible
        Catch e As NullReferenceException
        End Try
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each label As XLabel In Labels
            ' The answer label keeps its own colour, since it is drawn only with the key.
            If label.Key <> "answer" Then label.Color = newColor
        Next
        For Each line As XLine In Lines
            line.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' The base shift runs first, then each label and both ends of each line move by the same
        ' amount, so the drawing keeps its shape.
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In Labels
            label.Left += leftAdjustment
        Next

        For Each line As XLine In Lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In Labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In Lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        ' Draw order is exercise number, then labels, then visible lines, so lines are painted
        ' over labels where they overlap.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        For Each label As XLabel In Labels
            If label.Key = "answer" Then
                If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next

        For Each line As XLine In Lines
            If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return NumberGroup.Solution.FormattedValue
    End Function

    ''' <summary>
    ''' Expects an instance that already shares this object's references, and gives it its own
    ''' copies of labels, lines, NumberGroup and exercise number, so later edits to the copy do not
    ''' reach this exercise. NumberGroup must be set first.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExercise As LabelLineExercise) As LabelLineExercise
        If clonedExercise Is Nothing Then Throw New ArgumentNullException("clonedExercise")

        clonedExercise._labels = CType(_labels.Clone, XLabelCollection)
        clonedExercise._lines = CType(_lines.Clone, XLineCollection)
        clonedExercise._numberGroup = CType(NumberGroup.Clone, NumberGroup)
        clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return clonedExercise
    End Function

End Class
