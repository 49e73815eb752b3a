' Lays out and draws one exponent exercise: the base, a smaller raised exponent, an equals sign,
' then the answer as a fraction above an answer line. An ExponentsValueSet holds the numbers, and
' SetSolutionValues copies its solution strings into the XFraction. Callers build the parts with
' CreateStructure, style them with RefreshStructureFormat, measure them with CalculateDimensions,
' then place them with SetLocationLeft and SetLocationTop. The adjust methods shift parts that are
' already placed. Labels and the line are found by the string keys given in CreateStructure.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math

Public Class ExponentsExercise
    Inherits Items.Exercise
    ''' <summary>
    ''' Holds the labels keyed "number", "exponent" and "equals"; layout walks them in enumeration
    ''' order and places each one after the previous.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    ''' <summary>
    ''' The constructor replaces this with its argument, so the exercise reads and edits the
    ''' caller's value set.
    ''' </summary>
    Private _valueSet As New ExponentsValueSet
    Private _solution As New XFraction 'Displays the answer as a Fraction

#Region "Instantiation"

    Public Sub New(ByVal valueSet As ExponentsValueSet)
        MyBase.New()
        _valueSet = valueSet
    End Sub

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Clearing first lets this run again without duplicating keyed items, and the fraction is
    ''' reloaded from the value set each time. Label text and fonts are left for
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        _lines.Clear()

        SetSolutionValues()

        'labels
        Dim label As New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "number")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "exponent")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "equals")

        'lines
        Dim line As New XLine
        _lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' The value set stores its solution as strings, which are converted here with CDec. This must
    ''' follow every CalculateSolution call, as Edit does, or the fraction shows old values.
    ''' </summary>
    Private Sub SetSolutionValues()
        'set the Solution values
        Dim Numerator As Decimal = CDec(_valueSet.Numerator)
        Dim Denominator As Decimal = CDec(_valueSet.Denominator)
        Dim WholeNumber As Decimal = CDec(_valueSet.WholeNumber)

        _solution.SetValues(Numerator, Denominator, WholeNumber)
    End Sub

    ''' <summary>
    ''' Fonts scale from the given size, so a 20 pt font gives a 12 pt exponent and 14 pt for the
    ''' fraction's smaller parts. Each label is measured here once its text and font are set, so
    ''' this must come before CalculateDimensions.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        'determine smaller font size
        Dim sideFont As New Font(font.FontFamily, CSng(font.Size * 0.6), font.Style)

        'determine small font size
        Dim smallFont As New Font(font.FontFamily, CSng(font.Size * 0.7), font.Style)

        'set styles on all labels
        Dim label As XLabel
        For Each label In _labels
            Select Case label.Key
                Case "number"
                    label.Text = _valueSet.Base.ToString("n0", System.Globalization.CultureInfo.CurrentCulture)
                    label.Font = font
                Case "exponent"
                    label.Text = CStr(_valueSet.Exponent)
                    label.Font = sideFont
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
            End Select
            label.Color = color
            label.CalculateDimensions()
        Next
        ' The answer uses the key colour, unlike the labels and lines.
        _solution.Update(font, smallFont, keyColor, keyColor)

        'set styles on all lines
        Dim line As XLine
        For Each line In _lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' The fraction is measured first because both inner sizes read its Width and Height.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        _solution.CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Steps through the labels the same way SetLocationLeft does, so the measured width matches
    ''' the placement. For example, widths of 20, 10 and 12 and a 30-wide fraction give 18 + 12 + 14
    ''' + 30 = 74.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim w As Integer = 0
        Dim label As XLabel
        For Each label In _labels
            If label.Key = "number" Then
                w += label.Width
                w -= 2 'number label should be 2 pts shorter than normal plus tighter kerning
            Else
                w += label.Width
                w += 2
            End If
        Next
        w += _solution.Width
        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = _solution.Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Parts start to the right of the numbering area. With left 0, an area 25 wide and the
        ' widths above, the labels land at 25, 43 and 55 and the fraction at 69.
        Dim x As Integer = left + ExerciseNumberingAreaWidth
        Dim label As XLabel
        For Each label In _labels
            label.Left = x
            If label.Key = "number" Then
                x += label.Width
                x -= 2 'number label should be 2 pts shorter than normal plus tighter kerning
            Else
                x += label.Width + 2
            End If
        Next
        _solution.SetHorizontalLeft(x)
        _lines("answerLine").X1 = x
        ' The answer line runs from the fraction's left edge to the right edge of the column.
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        'setup labels
        Dim label As XLabel = Nothing
        For Each label In _labels
            label.Top = Me.Top
        Next
        ' Centres the fraction on the number label's midline using integer division: top 100,
        ' label height 20 and fraction height 40 give 100 + 10 - 20 = 90.
        Dim y As Integer = top + _labels("number").Height \ 2 - _solution.Height \ 2
        _solution.SetLocationTop(y)
        ' Both ends share one y, so the line lies flat along the fraction's bottom.
        _lines("answerLine").Y1 = _solution.Top + _solution.Height
        _lines("answerLine").Y2 = _solution.Top + _solution.Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _solution.SetColor(keyColor)
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog is confirmed with both boxes filled and both parsing as
    ''' integers; any other outcome leaves the value set unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        'create the editor
        Using editor As New ExponentsEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = CStr(_valueSet.Base)
        editor.TextBox2.Text = CStr(_valueSet.Exponent)

        'show the editor
        Select Case editor.ShowDialog()
            Case DialogResult.OK
                'check the input
                If editor.TextBox1.Text <> String.Empty And editor.TextBox2.Text <> String.Empty Then
                    Dim newBase As Integer
                    Dim newExponent As Integer
                    Try
                        ' CInt throws InvalidCastException for non-numeric text, which is caught
                        ' and treated as a cancelled edit.
                        newBase = CInt(editor.TextBox1.Text)
                        newExponent = CInt(editor.TextBox2.Text)
                    Catch ex As InvalidCastException
                        Return False
                    End Try
                    'modify the valueSet
                    _valueSet.Base = newBase
                    _valueSet.Exponent = newExponent
                    ' Recomputes the solution strings and pushes them into the fraction. Label
                    ' text changes only when RefreshStructureFormat runs again.
                    _valueSet.CalculateSolution()
                    SetSolutionValues()
                    Return True
                End If

        End Select
        Return False
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return _solution.ToString
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines("answerLine").Visible = visible
    End Sub

    ''' <summary>
    ''' The fraction is left out here; it takes the key colour through ApplyKeyColorChange.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Dim label As XLabel
        For Each label In _labels
            label.Color = newColor
        Next

        Dim line As XLine
        For Each line In _lines
            line.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Shifts placed parts by a delta without recomputing layout, so their relative positions stay
    ''' the same.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Dim label As XLabel
        For Each label In _labels
            label.Left += leftAdjustment
        Next
        _solution.AdjustLocationLeft(leftAdjustment)
        Dim line As XLine
        For Each line In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Dim label As XLabel
        For Each label In _labels
            label.Top += topAdjustment
        Next
        _solution.AdjustLocationTop(topAdjustment)
        Dim line As XLine
        For Each line In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone alone would leave both exercises sharing the value set, fraction,
    ''' collections and numbering label, so each of these is replaced by its own Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'start with a memberwise clone
        Dim e As ExponentsExercise = CType(MemberwiseClone(), ExponentsExercise)

        'clone reference types
        e._valueSet = CType(_valueSet.Clone(), ExponentsValueSet)
        e._solution = CType(_solution.Clone(), XFraction)
        e._labels = CType(_labels.Clone(), XLabelCollection)
        e._lines = CType(_lines.Clone(), XLineCollection)
        e.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

        'return the cloned object
        Return e
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Dim label As XLabel
        For Each label In _labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Next
        ' The answer fraction appears only when the key is drawn; the labels, and any visible
        ' lines, are drawn every time.
        If drawKey Then
            _solution.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End If
        Dim line As XLine
        For Each line In _lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
