' Lays out and draws one money exercise that pairs an amount in figures with the same amount in
' words. The value set decides which of the two is the hidden answer, called the key.
' CreateStructure builds two labels keyed "number" and "expanded" plus one answer line, and every
' other method looks them up by those keys, so it must run first. RefreshStructureFormat then sets
' text, font and colours and measures the labels. After that, CalculateDimensions fixes the words
' width and builds the writing lines, and SetLocationLeft and SetLocationTop place everything.
Imports ZallaLor.MathResourceStudio.Components

Namespace Money
Public Class MoneyInWordsExercise
    Inherits Items.Exercise

#Region " Constructor "
    Public Sub New(ByVal valueSet As MoneyInWordsValueSet)
        Me.ValueSet = valueSet
    End Sub
#End Region

#Region " Fields "
    ''' <summary>
    ''' Labels are stored under the keys "number" and "expanded". Draw and ApplyFontColorChange
    ''' compare label.Key against these keys to pick out the key label.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    ''' <summary>
    ''' Writing lines under the words area. CreateExpandedLines rebuilds them, and it only fills
    ''' them when the answer is in words.
    ''' </summary>
    Private _expandedLines As New XLineCollection
    Private _valueSet As New MoneyInWordsValueSet
    ''' <summary>
    ''' SetLocationLeft uses this width, rather than the figures label's measured width, both to
    ''' offset the words label and to size the answer line.
    ''' </summary>
    Private _numberLabelWidth As Integer
#End Region

#Region " Properties "
    Friend Property ValueSet() As MoneyInWordsValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As MoneyInWordsValueSet)
            _valueSet = value
        End Set
    End Property
    Public Property NumberLabelWidth() As Integer
        Get
            Return _numberLabelWidth
        End Get
        Set(ByVal value As Integer)
            _numberLabelWidth = value
        End Set
    End Property
#End Region

#Region " Methods (Structure) "
    Public Overrides Sub CreateStructure()
        ' Clearing first means repeated calls rebuild the two keyed labels and the line instead of
        ' adding to them.
        _labels.Clear()
        _lines.Clear()

        'Number and expanded labels
        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "number")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "expanded")

        'Number line
        Dim numberLine As New XLine
        _lines.Add(numberLine, "numberLine")
    End Sub
    Public Sub RefreshStructureFormat(ByVal _
        font As Font, ByVal color As Color, ByVal keyColor As Color)

        ' A Nothing font falls back to a 12-point sans-serif font.
        If font Is Nothing Then
            font = Utilities.GetFullStyleSansSerifFont(12)
        End If


        Me.Color = color

        'Apply text and locations
        _labels("number").Text = ValueSet.Standard
        _labels("expanded").Text = ValueSet.Words

        'Labels
        For Each label In _labels
            label.Font = font
            label.CalculateDimensions()
            label.Color = color
        Next

        'Key
        If ValueSet.SolutionIsNumber = True Then
            _labels("number").Color = keyColor
            _lines("numberLine").Active = True
        Else
            _labels("expanded").Color = keyColor
            _lines("numberLine").Active = False
        End If

        For Each numberLine In _lines
            numberLine.Color = color
        Next
    End Sub
    Public Function CalculateNumberOfLines() As Integer
        ' Integer division by the figures label's height plus one pixel. For example, a words
        ' label 60 high and a figures label 19 high give 60 \ 20 = 3 lines.
        Dim lineHeight As Integer = _labels("number").Height + 1
        Return _labels("expanded").Height \ lineHeight
    End Function
    Public Sub CalculateDimensions(ByVal expandedWidth As Integer, ByVal numberOfLines As Integer)

        'Inflate.
        _labels("expanded").Width = expandedWidth
        _labels("expanded").CalculateHeight()

        ' The lines are recreated here without positions, so SetLocationLeft and SetLocationTop
        ' must be called afterwards.
        CreateExpandedLines(numberOfLines)

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    Private Sub CreateExpandedLines(ByVal numberOfLines As Integer)
        _expandedLines.Clear()
        If ValueSet.SolutionIsNumber = False Then
            Dim xline As XLine
            ' The loop runs 0 To numberOfLines, so it makes numberOfLines + 1 lines; for example,
            ' 3 gives 4. Nothing is made when the answer is the figures.
            For i As Integer = 0 To numberOfLines
                xline = New XLine
                xline.Color = Color
                _expandedLines.Add(xline)
            Next
        End If
    End Sub
    Private Sub CalculateInnerWidthHorizontal()
        Dim innerWidth As Integer
        For Each label As XLabel In _labels
            innerWidth += label.Width
            ' Each label adds 2 pixels of spacing, so labels 50 and 200 wide give an inner width
            ' of 254.
            innerWidth += 2 'Inter-label widths
        Next

        Me.InnerWidth = innerWidth
        Me.OuterWidth = innerWidth + ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = _labels("expanded").Height
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        If ValueSet.SolutionIsNumber = True Then
            Return _labels("number").Width
        Else
            Return _labels("expanded").Width
        End If
    End Function
    Public Function AcquireNumberLabelWidth() As Integer
        Return _labels("number").Width
    End Function
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' For example, left 10, a numbering width of 30 and NumberLabelWidth 50 put the figures at
        ' 40 and the words at 40 + 50 + 4 = 94.
        Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth

        _labels("number").Left = currentLeft
        currentLeft += NumberLabelWidth + 4
        _labels("expanded").Left = currentLeft

        _lines("numberLine").X1 = _labels("number").Left
        _lines("numberLine").X2 = _labels("number").Left + NumberLabelWidth

        For Each xline In _expandedLines
            xline.X1 = _labels("expanded").Left
            ' Writing lines run from the words label's left edge to the right edge of the column,
            ' not to the label's own right edge.
            xline.X2 = left + columnWidth
        Next
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        'Labels
        For Each label In _labels
            label.Top = Me.Top
        Next

        ' The answer line sits on the bottom edge of the figures label.
        _lines("numberLine").Y1 = _labels("number").Top + _labels("number").Height
        _lines("numberLine").Y2 = _labels("number").Top + _labels("number").Height


        'Expanded lines
        Dim heightSmidge As Integer = CInt(_labels("number").Height * 0.95)
        Dim currentTop As Integer = top + heightSmidge
        For Each line In _expandedLines
            line.Y1 = currentTop
            line.Y2 = currentTop
            currentTop += heightSmidge
        Next
    End Sub
    ''' <summary>
    ''' Only the key label is recoloured; the other label keeps its colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        If ValueSet.SolutionIsNumber = True Then
            _labels("number").Color = keyColor
        Else
            _labels("expanded").Color = keyColor
        End If
    End Sub
#End Region

#Region " Methods (Public) "
    Public Overrides Function Edit() As Boolean
        Using dialog As New MoneyInWordsEditor
        dialog.GroupBox1.Text = ExerciseNumber.Text
        dialog.TextBox1.Text = ValueSet.Number
        ' Returns True only when OK closes the dialog with non-empty text, which the editor has
        ' already validated on closing. Any other close leaves the Using block and returns the
        ' Boolean default, False.
        Select Case dialog.ShowDialog
            Case Windows.Forms.DialogResult.OK
                If dialog.TextBox1.Text <> String.Empty Then
                    ValueSet.Number = dialog.TextBox1.Text
                    'Calculate the solution
                    ValueSet.CalculateSolution()
                    Return True
                End If
        End Select
        End Using
    End Function
    Public Overrides Function AcquireFormattedSolution() As String
        If ValueSet.SolutionIsNumber Then
            Return ValueSet.Standard
        Else
            Return ValueSet.Words
        End If
    End Function
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        For Each xline In _lines
            xline.Visible = visible
        Next
        For Each xline In _expandedLines
            xline.Visible = visible
        Next
    End Sub
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        ' The key label is skipped so it keeps its key colour, while the other label and all lines
        ' take the new font colour.
        Dim keyLabel As String = If(ValueSet.SolutionIsNumber, "number", "expanded")

        For Each label In _labels
            If label.Key <> keyLabel Then label.Color = newColor
        Next
        For Each line In _lines
            line.Color = newColor
        Next
        For Each eline In _expandedLines
            eline.Color = newColor
        Next
    End Sub
    'Adjust location methods required for text editing within the WYSWYG
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Every label and line moves by the same amount as the base exercise, so the layout stays
        ' relative without being recalculated.
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label In _labels
            label.Left += leftAdjustment
        Next
        For Each line In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
        For Each line In _expandedLines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label In _labels
            label.Top += topAdjustment
        Next
        For Each line In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
        For Each line In _expandedLines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub
    Public Overrides Function Clone() As Object
        ' MemberwiseClone only copies references. The value set, the three collections and the
        ' exercise number are therefore replaced by their own Clone results.
        Dim temp As MoneyInWordsExercise = MemberwiseClone()
        temp.ValueSet = ValueSet.Clone
        temp._labels = _labels.Clone
        temp._lines = _lines.Clone
        temp._expandedLines = _expandedLines.Clone
        temp.ExerciseNumber = ExerciseNumber.Clone
        Return temp
    End Function
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
        ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
        ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        ' Only the key label depends on drawKey; the other label always draws.
        Dim key As String = String.Empty
        If ValueSet.SolutionIsNumber = True Then
            key = "number"
        Else
            key = "expanded"
        End If

        For Each label In _labels
            If label.Key = key Then
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
            
        Next

        For Each line In _lines
            ' The figures answer line needs both Visible and Active. Writing lines only need
            ' Visible, since they exist only when the answer is in words.
            If line.Visible = True And line.Active = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
        For Each line In _expandedLines
            If line.Visible = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region
End Class
End Namespace
