' Lays out and draws a match-up exercise: a left column of questions and a right column of
' answers, one of each built from every entry of the value set, inside a rectangular border beside
' the exercise number. Callers run CreateStructure, then RefreshStructureFormat,
' CalculateDimensions, SetLocationLeft and SetLocationTop, because each step uses sizes or
' positions that the earlier ones set. Questions and answers share list positions, so index x in
' both lists comes from the same OperationValues. Each answer is placed level with the question
' chosen by its MatchIndex, and on the key a line joins question x to answer x. The two Adjust
' methods only shift a layout that is already placed.
Imports Microsoft.VisualBasic
Imports System
Imports System.Convert
Imports System.Drawing
Imports System.Math
Imports ZallaLor.MathResourceStudio.Math

Namespace BasicNumberOperations
Public Class MatchUpExercise
    Inherits Items.Exercise

    Private _valueSet As New MatchUpValueSet
    ''' <summary>
    ''' Filled in value-set order by CreateStructure, and the answer list below uses the same order;
    ''' SetLocationTop and DrawLines rely on that pairing by position.
    ''' </summary>
    Private _matchQuestions As New MyCollections.TCollection(Of MatchQuestion)
    Private _matchAnswers As New MyCollections.TCollection(Of MatchAnswer)
    ''' <summary>
    ''' Total width given to the exercise, set by RefreshStructureFormat and used as both the inner
    ''' and the outer width.
    ''' </summary>
    Private _matchUpWidth As Integer
    Private _matchingOptions As MatchingEnumeration
    ''' <summary>
    ''' Frame drawn around both columns; CalculateDimensions sizes it, and SetLocationLeft and
    ''' SetLocationTop position it.
    ''' </summary>
    Private _border As Rectangle
    ''' <summary>
    ''' Gap in pixels between the border and the columns inside it.
    ''' </summary>
    Private _padding As Integer = 4

#Region "Constructors"
    Public Sub New(ByVal valueSet As MatchUpValueSet)
        _valueSet = valueSet
    End Sub
#End Region

    Public Overrides Sub CreateStructure()
        ' Both lists are cleared first, so a second call rebuilds them instead of appending
        ' duplicates.
        _matchQuestions.Clear()
        For Each ov As OperationValues In _valueSet.OperationValuesCollection
            Dim question As New MatchQuestion(ov)
            question.CreateStructure()
            _matchQuestions.Add(question)
        Next

        _matchAnswers.Clear()
        For Each ov As OperationValues In _valueSet.OperationValuesCollection
            Dim answer As New MatchAnswer(ov)
            answer.CreateStructure()
            _matchAnswers.Add(answer)
        Next
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, _
        ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color, _
        ByVal matchUpWidth As Integer, ByVal matchingOptions As MatchingEnumeration)

        ' Stored on the exercise as well because DrawLines draws the key lines in this color.
        Me.KeyColor = keyColor
        _matchUpWidth = matchUpWidth
        _matchingOptions = matchingOptions

        For Each q As MatchQuestion In _matchQuestions
            q.MatchingOptions = matchingOptions
            q.RefreshStructureFormat(font, color, keyColor)
        Next

        For Each a As MatchAnswer In _matchAnswers
            a.MatchingOptions = matchingOptions
            a.RefreshStructureFormat(font, color)
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        For Each q As MatchQuestion In _matchQuestions
            q.CalculateDimensions()
        Next

        For Each a As MatchAnswer In _matchAnswers
            a.CalculateDimensions()
        Next

        ' The width comes from the stored match-up width, so RefreshStructureFormat must run
        ' first; the height needs the child heights measured just above.
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        InnerWidth = _matchUpWidth
        OuterWidth = _matchUpWidth

        ' The border leaves out the numbering area plus a 4-pixel gap; with a width of 400 and a
        ' numbering area of 30 it is 366 wide.
        _border.Width = _matchUpWidth - (ExerciseNumberingAreaWidth + 4)
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim totalHeight As Integer
        For Each mc As MatchQuestion In _matchQuestions
            ' Each question adds its height plus an 8-pixel gap: heights 20, 20 and 30 give 28 +
            ' 28 + 38 = 94, and the border is 94 + 2 × 4 = 102 tall.
            totalHeight += (mc.Height + 8)
        Next

        _border.Height = totalHeight + (_padding * 2)

        InnerHeight = totalHeight
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The border starts after the numbering area and gap, so its right edge, X plus the border
        ' width, lands at left plus the match-up width.
        _border.X = left + ExerciseNumberingAreaWidth + 4

        Dim columnLeft As Integer = left + ExerciseNumberingAreaWidth + 4 + _padding

        Dim maxMatchCellWidth As Integer
        For Each mc As MatchQuestion In _matchQuestions
            If mc.Width > maxMatchCellWidth Then maxMatchCellWidth = mc.Width
        Next
        
        ' Every question gets the same column bounds, set by the widest one; with left 10 and a
        ' numbering area of 30, the column starts at 48.
        Dim columnRight As Integer = columnLeft + maxMatchCellWidth
        For Each mc As MatchQuestion In _matchQuestions
            mc.SetLocationLeft(columnLeft, columnRight)
        Next
        
        Dim maxAnswerCellWidth As Integer
        For Each ac As MatchAnswer In _matchAnswers
        	If ac.Width > maxAnswerCellWidth Then maxAnswerCellWidth = ac.Width
        Next
        ' Answers are right-aligned as a block: with left 10, width 400 and a widest answer of 60,
        ' the column starts at 346, so the widest answer ends 4 pixels inside the border's right
        ' edge.
        columnLeft = left + _matchUpWidth - maxAnswerCellWidth - _padding

        columnRight = left + _matchUpWidth - _padding
        For Each ac As MatchAnswer In _matchAnswers
            ac.SetLocationLeft(columnLeft)
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        _border.Y = top

        ' Questions are stacked with the same 8-pixel gap that CalculateInnerHeightHorizontal
        ' counted, so together they fill the inner height.
        Dim workingTop As Integer = top + _padding
        For Each mc As MatchQuestion In _matchQuestions
            mc.SetLocationTop(workingTop)
            workingTop += (mc.Height + 8)
        Next

        workingTop = top + _padding
        ' This runs after the question loop because each answer copies the Top of the question
        ' picked by its MatchIndex, which must be a valid position in the question list; if entry
        ' 0 has MatchIndex 2, answer 0 sits level with the third question.
        For x As Integer = 0 To _matchAnswers.Count - 1
            Dim questionIndex As Integer = _valueSet.OperationValuesCollection(x).MatchIndex
            _matchAnswers(x).SetLocationTop(_matchQuestions(questionIndex).Top)
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.KeyColor = keyColor

        'Code to refresh the key color.
        For Each mc As MatchQuestion In _matchQuestions
            mc.RefreshKeyColor(keyColor)
        Next

        For Each ac As MatchAnswer In _matchAnswers
            ac.RefreshKeyColor(keyColor)
        Next
    End Sub

    Public Overrides Function Edit() As Boolean
        ' Only tells the user that no editor exists; no return value is assigned, so the function
        ' returns False.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, _
            MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
            Utilities.GetMessageBoxOptions())
    End Function

    ''' <summary>
    ''' Code to apply the text color selection to ALL text in the exercise.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        For Each mc As MatchQuestion In _matchQuestions
            mc.ApplyFontColorChange(newColor)
        Next
        
		For Each ac As MatchAnswer In _matchAnswers
        	ac.ApplyFontColorChange(newColor)
        Next
    End Sub
    
    ''' <summary>
    ''' Moves the layout horizontally.
    ''' </summary>
    ''' <remarks>Only use this to MOVE the layout.</remarks>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' The base layout, every child and the border move by the same amount, so the relative
        ' positions set by SetLocationLeft stay intact.
        MyBase.AdjustLocationLeft(leftAdjustment)
        
        For Each mc As MatchQuestion In _matchQuestions
            mc.AdjustLocationLeft(leftAdjustment)
        Next
        
        For Each ac As MatchAnswer In _matchAnswers
            ac.AdjustLocationLeft(leftAdjustment)
        Next
        
		_border.X += leftAdjustment
    End Sub
    
    ''' <summary>
    ''' Moves the layout vertically.
    ''' </summary>
    ''' <remarks>Only use this to MOVE the layout.</remarks>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
    
        For Each mc As MatchQuestion In _matchQuestions
            mc.AdjustLocationTop(topAdjustment)
        Next
        
        For Each ac As MatchAnswer In _matchAnswers
            ac.AdjustLocationTop(topAdjustment)
        Next
        
		_border.Y += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the border rectangle by value but shares the reference fields, so
        ' the value set, both child lists and the number label are replaced with clones to keep
        ' the copy independent.
        Dim tempthing As MatchUpExercise = CType(MyBase.MemberwiseClone(), MatchUpExercise)

        tempthing._valueSet = CType(_valueSet.Clone, MatchUpValueSet)

        Dim thematchQuestions As New MyCollections.TCollection(Of MatchQuestion)
        For Each dp As MatchQuestion In _matchQuestions
            thematchQuestions.Add(CType(dp.Clone, MatchQuestion))
        Next
        tempthing._matchQuestions = thematchQuestions

        Dim thematchAnswers As New MyCollections.TCollection(Of MatchAnswer)
        For Each dp As MatchAnswer In _matchAnswers
            thematchAnswers.Add(CType(dp.Clone, MatchAnswer))
        Next
        tempthing._matchAnswers = thematchAnswers

        tempthing.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)

        Return tempthing
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
        ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

        'Draw the exercise number.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        'Draw the Match Question Set.
        For Each mc As MatchQuestion In _matchQuestions
            mc.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Next

        'Draw the Match Answer Set.
        For Each mc As MatchAnswer In _matchAnswers
            mc.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Next

        ' Connecting lines appear only on the key, and not when matching uses letters.
        If drawKey = True And _matchingOptions <> MatchingEnumeration.Letters Then
            DrawLines(graphics, offsetLeft, offsetTop, zoom)
        End If

        ' Drawn last, so the frame lies over anything painted beneath its edges.
        DrawBorder(graphics, offsetLeft, offsetTop, zoom)


    End Sub

    Private Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' Pen width and every coordinate scale with zoom, and the offsets are subtracted after
        ' scaling, so the border shares the zoomed, scrolled space of the children.
        Dim pen As New Pen(Color.Black, 1 * zoom)

        Dim x As Integer = CInt(_border.X * zoom - offsetLeft)
        Dim y As Integer = CInt(_border.Y * zoom - offsetTop)
        Dim width As Integer = CInt(_border.Width * zoom)
        Dim height As Integer = CInt(_border.Height * zoom)

        graphics.DrawRectangle(pen, x, y, width, height)

        pen.Dispose()
    End Sub

    Private Sub DrawLines(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim pen As New Pen(KeyColor, 1 * zoom)

        ' Joins question x to answer x, which come from the same OperationValues, so each line
        ' leads to the question's own answer wherever SetLocationTop placed it; CreateStructure
        ' builds both lists with equal length.
        For x As Integer = 0 To _matchQuestions.Count - 1
            Dim x1 As Integer = CInt(_matchQuestions(x).ConnectionPoint.X * zoom) - offsetLeft
            Dim y1 As Integer = CInt(_matchQuestions(x).ConnectionPoint.Y * zoom) - offsetTop

            Dim x2 As Integer = CInt(_matchAnswers(x).ConnectionPoint.X * zoom) - offsetLeft
            Dim y2 As Integer = CInt(_matchAnswers(x).ConnectionPoint.Y * zoom) - offsetTop

            graphics.DrawLine(pen, x1, y1, x2, y2)
        Next

        pen.Dispose()

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
End Namespace
