' Models one scientific-notation exercise as a single row of five keyed labels, "number",
' "equals", "coefficient", "multiplier" and "exponent", plus one answer line, all drawn from a
' ScientificNotationValueSet. The value set's Task decides the direction. For NotationToNumber the
' notation is shown and the number is the answer; otherwise the number is shown and the notation
' is the answer. The answer labels take the key color and are drawn only when the key is
' requested. The methods need a set order: CreateStructure, then RefreshStructureFormat to fill
' and measure the labels, then CalculateDimensions, then SetLocationLeft and SetLocationTop,
' before any Draw.
Imports System.Xml

Public Class ScientificNotationExercise
    Inherits Items.Exercise

#Region "Private Member Variables"

    ''' <summary>
    ''' Other methods fetch labels by these string keys, so they only work after CreateStructure has
    ''' added all five.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _lines As New Components.XLineCollection
    ''' <summary>
    ''' Starts as a default instance, but the constructor always replaces it with the value set it
    ''' is given.
    ''' </summary>
    Private _valueSet As New ScientificNotationValueSet

#End Region

#Region "Construction"

    Public Sub New(ByVal valueSet As ScientificNotationValueSet)
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region "Public Properties"

    Friend Property ValueSet() As ScientificNotationValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As ScientificNotationValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Clearing both collections first lets this run again without adding a second label under the
    ''' same key. Every label is right-aligned except the exponent, which is near-aligned so it sits
    ''' against the "10" of the multiplier.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        _labels.Clear()
        _lines.Clear()

        Dim label As New Components.XLabel()
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "number")

        label = New Components.XLabel()
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "equals")

        label = New Components.XLabel()
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "coefficient")

        label = New Components.XLabel()
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "multiplier")

        label = New Components.XLabel()
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "exponent")

        Dim line As New Components.XLine()
        _lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' Fills each label's text and font from the value set, then measures it; the width and layout
    ''' methods depend on those measurements. When font is Nothing, a 12-point sans serif font is
    ''' used. The exponent font is 0.6 of the base size, so 12 gives 7.2. The stored Color is reused
    ''' later by ApplyKeyColorChange.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        If font Is Nothing Then
            font = Utilities.GetFullStyleSansSerifFont(12)
        End If

        Me.Color = color

        Dim exponentFont As Font
        Dim exponentFontSize As Single = font.Size * 0.6

        exponentFont = New Font(font.FontFamily, exponentFontSize, font.Style)

        ' Only the equals label gets its color here; the block after the loop colors the other
        ' four by task.
        For Each label As Components.XLabel In _labels
            Select Case label.Key
                Case "number"
                    label.Text = Me.ValueSet.NumberFormatted
                    label.Font = font
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                Case "coefficient"
                    label.Text = Me.ValueSet.Coefficient
                    label.Font = font
                Case "multiplier"
                    label.Text = My.Resources.SymbolMultiplication & " 10"
                    label.Font = font
                Case "exponent"
                    label.Text = Me.ValueSet.Exponent
                    label.Font = exponentFont
            End Select
            label.CalculateDimensions()
        Next

        ' The answer side takes keyColor: the number for NotationToNumber, and the coefficient,
        ' multiplier and exponent otherwise.
        If Me.ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            Me._labels("number").Color = keyColor
            Me._labels("coefficient").Color = color
            Me._labels("multiplier").Color = color
            Me._labels("exponent").Color = color
        Else
            Me._labels("number").Color = color
            Me._labels("coefficient").Color = keyColor
            Me._labels("multiplier").Color = keyColor
            Me._labels("exponent").Color = keyColor
        End If

        For Each line As Components.XLine In _lines
            line.Color = color
        Next

    End Sub

    ''' <summary>
    ''' Relies on label sizes measured by RefreshStructureFormat, so it gives zero sizes if that has
    ''' not run.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Integer

        ' Adds each label's width plus a 2-pixel gap for all labels except the multiplier, which
        ' butts against the exponent. Widths 40, 10, 20, 25 and 8 give 40+2+10+2+20+2+25+8+2 =
        ' 111.
        For Each label As Components.XLabel In _labels
            width += label.Width
            If label.Key <> "multiplier" Then
                width += 2
            End If
        Next

        Me.InnerWidth = width
        Me.OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        ' The row height is taken from the number label alone, which uses the full-size font,
        ' unlike the smaller exponent.
        Me.InnerHeight = Me._labels("number").Height

    End Sub

    ''' <summary>
    ''' Returns the width of whichever labels form the answer for this task, the number alone or the
    ''' three notation labels added together.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer

        If Me.ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            Return Me._labels("number").Width
        Else
            Return Me._labels("coefficient").Width + Me._labels("multiplier").Width + Me._labels("exponent").Width
        End If

    End Function

    ''' <summary>
    ''' Lays the labels out left to right, starting after the exercise numbering area, with 2-pixel
    ''' gaps and no gap between the multiplier and the exponent. The answer line starts under the
    ''' first answer label.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim positionCursor As Integer

        positionCursor = left + ExerciseNumberingAreaWidth

        If Me.ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            Me._labels("coefficient").Left = positionCursor
            positionCursor += Me._labels("coefficient").Width
            positionCursor += 2
            Me._labels("multiplier").Left = positionCursor
            positionCursor += Me._labels("multiplier").Width
            Me._labels("exponent").Left = positionCursor
            positionCursor += Me._labels("exponent").Width
            positionCursor += 2
            Me._labels("equals").Left = positionCursor
            positionCursor += Me._labels("equals").Width
            positionCursor += 2
            Me._labels("number").Left = positionCursor
            positionCursor += Me._labels("number").Width
            Me._lines("answerLine").X1 = Me._labels("number").Left
            ' In this branch the answer line stops 5 pixels short of the column's right edge; in
            ' the other branch it runs to the edge.
            Me._lines("answerLine").X2 = left + columnWidth - 5
        Else
            Me._labels("number").Left = positionCursor
            positionCursor += Me._labels("number").Width
            positionCursor += 2
            Me._labels("equals").Left = positionCursor
            positionCursor += Me._labels("equals").Width
            positionCursor += 2
            Me._labels("coefficient").Left = positionCursor
            positionCursor += Me._labels("coefficient").Width
            positionCursor += 2

            Me._labels("multiplier").Left = positionCursor
            positionCursor += Me._labels("multiplier").Width
            Me._labels("exponent").Left = positionCursor
            positionCursor += Me._labels("exponent").Width

            Me._lines("answerLine").X1 = Me._labels("coefficient").Left
            Me._lines("answerLine").X2 = left + columnWidth
        End If

    End Sub

    ''' <summary>
    ''' Every label gets the same top, so the smaller exponent lines up with the top of the row. The
    ''' answer line is horizontal at the bottom edge of the coefficient label in both tasks.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each label As Components.XLabel In _labels
            label.Top = Me.Top
        Next

        Me._lines("answerLine").Y1 = Me._labels("coefficient").Top + Me._labels("coefficient").Height
        Me._lines("answerLine").Y2 = Me._labels("coefficient").Top + Me._labels("coefficient").Height
    End Sub

    ''' <summary>
    ''' Matches the task-based coloring in RefreshStructureFormat, using the stored Color for the
    ''' non-answer labels.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        If Me.ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            Me._labels("number").Color = keyColor
            Me._labels("coefficient").Color = Me.Color
            Me._labels("multiplier").Color = Me.Color
            Me._labels("exponent").Color = Me.Color
        Else
            Me._labels("number").Color = Me.Color
            Me._labels("coefficient").Color = keyColor
            Me._labels("multiplier").Color = keyColor
            Me._labels("exponent").Color = keyColor
        End If
    End Sub

    ''' <summary>
    ''' Opens a modal editor preloaded with the current number. It stores the new number and
    ''' recomputes the coefficient and exponent only on OK with non-empty text, and returns True
    ''' then. On any other path the function ends without a Return and gives the default False. The
    ''' text is converted with CDec, which follows the current culture.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Dim editor As New ScientificNotationEditor()
        Dim result As DialogResult

        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = Me.ValueSet.Number
        result = editor.ShowDialog()
        If result = Windows.Forms.DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then

            Me.ValueSet.Number = CDec(editor.TextBox1.Text)
            Me.ValueSet.CalculateSolution()
            Return True

        End If

    End Function

    ''' <summary>
    ''' For NotationToNumber the solution is the formatted number. Otherwise, a coefficient of "2.5"
    ''' and an exponent of "3" give "2.5", a space, the multiplication symbol, and " 10^3".
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String

        If Me.ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            Return Me.ValueSet.NumberFormatted
        End If

        Return Me.ValueSet.Coefficient & " " & My.Resources.SymbolMultiplication & " 10^" & Me.ValueSet.Exponent

    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Me._lines("answerLine").Visible = visible
    End Sub

    ''' <summary>
    ''' Sets every label and line to newColor, including the answer labels, so the key color is no
    ''' longer shown after this call.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        For Each label As Components.XLabel In Me._labels
            label.Color = newColor

        Next
        Me._labels("equals").Color = newColor

        If Me.ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            Me._labels("coefficient").Color = newColor
            Me._labels("multiplier").Color = newColor
            Me._labels("exponent").Color = newColor
        Else
            Me._labels("number").Color = newColor
        End If

        For Each line As Components.XLine In Me._lines
            line.Color = newColor

        Next

    End Sub

    ''' <summary>
    ''' Shifts the whole row by the same offset so that relative spacing stays the same without
    ''' redoing the layout.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As Components.XLabel In Me._labels
            label.Left += leftAdjustment
        Next

        For Each line As Components.XLine In Me._lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub

    ''' <summary>
    ''' Moves labels and both line end points by the same offset, so the answer line stays under the
    ''' coefficient.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As Components.XLabel In Me._labels
            label.Top += topAdjustment
        Next
        For Each line As Components.XLine In Me._lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub

    ''' <summary>
    ''' MemberwiseClone copies references, so the value set, both collections and the exercise
    ''' number label are replaced with the results of their own Clone calls.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim newExercise As ScientificNotationExercise
        newExercise = MyBase.MemberwiseClone


        newExercise.ValueSet = CType(Me.ValueSet.Clone(), ScientificNotationValueSet)
        newExercise._labels = CType(Me._labels.Clone(), Components.XLabelCollection)
        newExercise._lines = CType(Me._lines.Clone(), Components.XLineCollection)
        newExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)

        Return newExercise

    End Function

    ''' <summary>
    ''' The answer labels for the task are drawn only when drawKey is True; the exercise number, the
    ''' other labels and any visible line are always drawn.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        If ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            For Each label As Components.XLabel In Me._labels
                If label.Key = "number" Then
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Next
        Else
            For Each label As Components.XLabel In Me._labels
                If label.Key = "coefficient" Or label.Key = "multiplier" Or label.Key = "exponent" Then
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Next
        End If

        For Each line As Components.XLine In Me._lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes nothing to the writer and returns Nothing instead of the writer.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        Return Nothing

    End Function

#End Region

End Class
