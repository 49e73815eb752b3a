Imports System.Xml
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items


Namespace Algebra
Public Class NumberProblemsExercise
    Inherits Exercise
    'Components
    Private _labels As New XLabelCollection
    Private _answerLine As New XLine

    'State values
    Private _valueSet As New NumberProblemsValueSet

    Public Sub New(ByVal valueSet As NumberProblemsValueSet)
        MyBase.New()
        _valueSet = valueSet
    End Sub

    'Calculate the component structure from nothing.
    'This has no formatting or dimensioning - just build the required structure of components.
    Public Overrides Sub CreateStructure()
        ' Both labels are fetched by these keys everywhere else, so this must run before any
        ' formatting, sizing or placing.
        _labels.Clear()
        Dim newLabel As XLabel = New XLabel
        newLabel.Alignment = StringAlignment.Near
        _labels.Add(newLabel, "solution")

        newLabel = New XLabel
        newLabel.Alignment = StringAlignment.Near
        _labels.Add(newLabel, "problem")
    End Sub


    'Refresh the format and text - assume line structures already exist.
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal _
    color As Color, ByVal keyColor As Color)
        ' A missing font falls back to a 12-point sans-serif font.
        If font Is Nothing Then
            font = Utilities.GetFullStyleSansSerifFont(12)
        End If

        Me.Color = color

        ' Text is set before CalculateDimensions below, so label sizes match the new text.
        _labels("solution").Text = _valueSet.ProblemSolution
        _labels("problem").Text = _valueSet.ProblemText

        Dim currentLabel As XLabel
        For Each currentLabel In _labels
            currentLabel.Font = font
            currentLabel.CalculateDimensions()
            currentLabel.Color = color
        Next

        ' The loop gives every label the font colour, so the key colour must be applied
        ' afterwards.
        _labels("solution").Color = keyColor
        _answerLine.Color = color
    End Sub


    Public Function CalculateNumberOfLines() As Integer
        ' Integer division floors the count: a solution height of 19 makes oneLineHeight 20, and a
        ' problem height of 65 gives 65 \ 20 = 3 lines.
        Dim oneLineHeight As Integer = _labels("solution").Height + 1 '+1 for now to tighten things up with the underline spacing - - oneLineHeight gets used throughout.
        Return _labels("problem").Height \ oneLineHeight
    End Function


    ''' <summary>
    ''' Shadows rather than overriding, so calls through an Exercise reference do not reach this
    ''' version.
    ''' </summary>
    Public Shadows Sub CalculateDimensions(ByVal expandedWidth As Integer)
        ' The width is fixed first because the height is calculated from the text wrapped to this
        ' width.
        _labels("problem").Width = expandedWidth
        _labels("problem").CalculateHeight()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub


    Private Sub CalculateInnerWidthHorizontal()
        'The InnerWidth of this exercise is equal to sum of label widths + a little bit of space.
        Dim newInnerWidth As Integer
        Dim currentLabel As XLabel
        For Each currentLabel In _labels
            newInnerWidth += currentLabel.Width
            ' Each label adds 2 pixels of spacing: widths of 40 and 200 give an InnerWidth of 244.
            newInnerWidth += 2
        Next
        InnerWidth = newInnerWidth

        'The OuterWidth of this exercise is equal to the InnerWidth + the width of the numbering area.
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth

    End Sub


    Private Sub CalculateInnerHeightHorizontal()
        '=========================================================================================================
        'The InnerHeight of this exercise is equal to the height of the problem label.
        '=========================================================================================================
        InnerHeight = _labels("problem").Height
    End Sub


    'Returns the width of the answer label so that the Exercise Group can figure out what the various answers 
    'are going to be.
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function


    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal _
    columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The solution sits over the answer line and the problem starts 4 pixels past the line's
        ' end. For example, left 100 with a numbering width of 30 puts the solution at 130, and a
        ' line width of 60 puts the problem at 194.
        Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth
        _labels("solution").Left = currentLeft
        currentLeft += AnswerLineWidth + 4
        _labels("problem").Left = currentLeft
        _answerLine.X1 = _labels("solution").Left
        _answerLine.X2 = _labels("solution").Left + AnswerLineWidth
    End Sub


    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Dim currentLabel As XLabel
        For Each currentLabel In _labels
            currentLabel.Top = Me.Top
        Next
        ' The line runs along the bottom edge of the solution label, so the label's height must
        ' already be calculated.
        _answerLine.Y1 = _labels("solution").Top + _labels("solution").Height
        _answerLine.Y2 = _labels("solution").Top + _labels("solution").Height
    End Sub


    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the solution label takes the key colour, and the answer line keeps the font colour.
        _labels("solution").Color = keyColor
    End Sub


    Public Overrides Function Edit() As Boolean
        'Currently no editor for this exercise.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        Return False
    End Function


    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.ProblemSolution
    End Function


    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _answerLine.Visible = visible
    End Sub


    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each currentlabel As XLabel In _labels
            currentlabel.Color = newColor
        Next
        _answerLine.Color = newColor
    End Sub


    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        'Adjust the labels and lines in this exercise to the right due to merging columns to the left
        For Each currentlabel As XLabel In _labels
            ' Every part moves by the same amount, and both line ends shift, so the layout and
            ' line length stay the same.
            currentlabel.Left += leftAdjustment
        Next
        _answerLine.X1 += leftAdjustment
        _answerLine.X2 += leftAdjustment
    End Sub


    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        'Adjust the labels and lines in this exercise vertically
        For Each currentlabel As XLabel In _labels
            currentlabel.Top += topAdjustment
        Next
        _answerLine.Y1 += topAdjustment
        _answerLine.Y2 += topAdjustment
    End Sub


    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the references, so each component is cloned. This lets the copy
        ' move or recolour without changing the original.
        Dim newExercise As NumberProblemsExercise = CType(MyBase.MemberwiseClone, NumberProblemsExercise)
        newExercise._valueSet = CType(_valueSet.Clone, NumberProblemsValueSet)
        newExercise._labels = CType(_labels.Clone, XLabelCollection)
        newExercise._answerLine = CType(_answerLine.Clone, XLine)
        newExercise.ExerciseNumber = CType((ExerciseNumber.Clone), XLabel)
        Return newExercise
    End Function


    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        For Each currentlabel As XLabel In _labels
            'Draw the label that is a part of the key
            If currentlabel.Key = "solution" Then
                If drawKey Then
                    currentlabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                'Draw every other label
                currentlabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next
        ' The answer line does not depend on drawKey, so a sheet drawn without the key still shows
        ' the blank line.
        If _answerLine.Visible Then
            _answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        Return Nothing
    End Function

End Class
End Namespace
