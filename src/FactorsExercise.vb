' Lays out and draws one factors exercise as a single row: the number, an equivalence symbol, and
' the answer text (the key) with an underline beneath it. CreateStructure builds the keyed labels
' and the line, and RefreshStructureFormat fills in their text, fonts and colors and measures each
' label. CalculateDimensions then sums those measurements, and SetLocationLeft and SetLocationTop
' position everything. This order matters because each step reads sizes or positions set by the
' one before. The value set holds the number and its factor string, and Edit changes it through a
' dialog.
#Region " Imports "

Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items

#End Region

Public Class FactorsExercise
    Inherits Exercise

#Region " Local Variables "

    ''' <summary>
    ''' Labels are looked up by key ("number", "equals", "answer") and also iterated in insertion
    ''' order, which sets their left-to-right order on the page.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private _valueSet As New FactorsValueSet

#End Region

#Region " Constructor(s) "

    ''' <summary>
    ''' Creates an exercise based on a value set
    ''' </summary>
    ''' <param name="valueSet"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal valueSet As FactorsValueSet)
        _valueSet = valueSet
    End Sub

#End Region

#Region " Functions - Calculations "

    Public Overrides Sub CreateStructure()

        ' clear out any existing data
        _labels.Clear()
        _lines.Clear()

        ' establish labels, in order
        Dim lblNumber As New XLabel
        lblNumber.Alignment = StringAlignment.Far
        _labels.Add(lblNumber, "number")

        Dim lblEquals As New XLabel
        lblEquals.Alignment = StringAlignment.Center
        _labels.Add(lblEquals, "equals")

        Dim lblAnswer As New XLabel
        lblAnswer.Alignment = StringAlignment.Near
        _labels.Add(lblAnswer, "answer")

        Dim lineAnswer As New XLine
        ' A single underline keyed "answerLine"; SetLocationLeft and SetLocationTop set its
        ' coordinates and the Adjust methods shift them.
        _lines.Add(lineAnswer, "answerLine")

    End Sub

    ''' <summary>
    ''' Only touches labels already present, so CreateStructure must run first; the answer alone
    ''' gets keyColor so the key can be colored apart from the question.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        For Each label As XLabel In _labels
            Select Case label.Key
                Case "number"
                    ' "n0" gives group separators and no decimals in the current culture, e.g.
                    ' 1234 shows as "1,234" under en-US.
                    label.Text = _valueSet.NumericValue.ToString("n0", CultureInfo.CurrentCulture)
                    label.Font = font
                    label.Color = color
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                Case "answer"
                    label.Text = _valueSet.Solution
                    label.Font = font
                    label.Color = keyColor
            End Select
            ' Measuring here is what gives CalculateInnerWidthHorizontal and SetLocationLeft the
            ' widths they use.
            label.CalculateDimensions()
        Next
        For Each line As XLine In _lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim innerWidth As Integer = 0
        ' Each label adds its width plus 2 units of spacing; widths 30, 10 and 50 give 90 + 3×2 =
        ' 96.
        For i = 0 To _labels.Count - 1
            innerWidth += _labels(i).Width
            innerWidth += 2
        Next

        ' Set the width (and complete the other areas)
        Me.InnerWidth = innerWidth
        ' Outer width adds the numbering area that sits to the left of the row.
        Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Row height is taken from the answer label alone.
        Me.InnerHeight = _labels.Item("answer").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Labels
        Dim nextLeft As Integer = left + Me.ExerciseNumberingAreaWidth + 4
        For Each label As XLabel In _labels
            label.Left = nextLeft
            nextLeft += label.Width
        Next
        ' The underline runs from the answer's left edge to the column's right edge, so its length
        ' depends on the column width rather than the answer width.
        _lines.Item("answerLine").X1 = _labels.Item("answer").Left
        _lines.Item("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each label As XLabel In _labels
            ' Every label shares the exercise's top, keeping them on one row.
            label.Top = Me.Top
        Next
        ' The underline sits on the answer label's bottom edge and is horizontal because both ends
        ' use the same y.
        _lines.Item("answerLine").Y1 = _labels.Item("answer").Top + _labels.Item("answer").Height
        _lines.Item("answerLine").Y2 = _labels.Item("answer").Top + _labels.Item("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels.Item("answer").Color = keyColor
    End Sub

#End Region

#Region " Functions - General "

    Public Overrides Function Edit() As Boolean
        ' The dialog is seeded with the current number; only OK with a non-empty box updates the
        ' value set, recomputes the solution and returns True, while any other outcome leaves the
        ' Using block and returns the Boolean default False.
        Using form As New FactorsEditor
        form.GroupBox1.Text = Me.ExerciseNumber.Text
        form.TextBox1.Text = _valueSet.NumericValue
        Dim result As DialogResult = form.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            If form.TextBox1.Text <> String.Empty Then
                _valueSet.NumericValue = CInt(form.TextBox1.Text)
                _valueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines.Item("answerLine").Visible = visible
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        For Each label As XLabel In _labels
            label.Color = newColor
        Next
        For Each line As XLine In _lines
            line.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next
        For Each line As XLine In _lines
            ' Both endpoints shift by the same amount, so the line keeps its length.
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next
        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so the owned objects are then replaced with their own
        ' clones to keep changes to the copy from reaching the original.
        Dim e As FactorsExercise = DirectCast(MemberwiseClone, FactorsExercise)
        e._valueSet = DirectCast(_valueSet.Clone, FactorsValueSet)
        e._labels = DirectCast(_labels.Clone, XLabelCollection)
        e._lines = DirectCast(_lines.Clone, XLineCollection)
        e.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
        Return e
    End Function

#End Region

#Region " Functions - Drawing "

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        For Each label As XLabel In _labels
            ' The answer label is drawn only when drawKey is set, which gives a
            ' blank-with-underline form without the key.
            If label.Key = "answer" Then
                If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next
        For Each line As XLine In _lines
            ' Hidden lines are skipped; SetAnswerLineVisibility controls this flag.
            If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

#End Region

#Region " Functions - XML (Implementation) "

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
