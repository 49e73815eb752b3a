' Lays out and paints a roots exercise as one row: a small root index over a radical sign, the
' number, an equals sign, the answer and an underline beneath the answer. The parts are prepared
' in a fixed order. CreateStructure builds the keyed labels and the line. RefreshStructureFormat
' fills in their text, fonts and colors and measures them. CalculateDimensions totals the row
' width, then SetLocationLeft and SetLocationTop place each part, and the Adjust methods shift all
' parts together. Edit changes the RootsValueSet, whose solution becomes the answer text.
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Components
Imports System.Globalization

Public Class RootsExercise
    Inherits ZallaLor.MathResourceStudio.Items.Exercise

#Region " Private Members "

    ''' <summary>
    ''' The labels are looked up by the keys given in CreateStructure: "root", "number", "equals"
    ''' and "answer". The format, layout and drawing methods index by those keys, so CreateStructure
    ''' must run before them.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private _rootSymbol As New RootSymbol
    Private _valueSet As New RootsValueSet

#End Region

#Region " Constructors "

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The passed object is kept, not copied, so changes made by Edit also show through the
    ''' caller's reference.
    ''' </summary>
    Public Sub New(ByVal valueSet As RootsValueSet)
        _valueSet = valueSet
    End Sub

#End Region

#Region " Methods "
    'Creates the object's structure (labels and lines).  Subsequent calls clear the structure and re-create it;  incoming values are lost.
    Public Overrides Sub CreateStructure()

        _labels.Clear()
        _lines.Clear()

        Dim label As XLabel

        'root
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "root")

        'number
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "number")

        'equals
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "equals")

        'answer
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "answer")

        'answerLine
        Dim line As New XLine

        _lines.Add(line, "answerLine")

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        If font Is Nothing Then
            font = Utilities.GetSafeWorksheetFont("Arial", 12.0!, FontStyle.Regular)
        End If

        ' The root index is drawn at 60 percent of the main size; for example, 12 points becomes
        ' 7.2 points.
        Dim newFontSize As Single = font.Size * 0.6
        Dim newFont As New Font(font.FontFamily, newFontSize, font.Style)
        Dim label As XLabel

        For Each label In _labels
            Select Case label.Key
                Case "number"
                    ' The number is shown with group separators and no decimals in the current
                    ' culture; for example, 12345 becomes "12,345" under en-US.
                    label.Text = _valueSet.NumericValue.ToString("n0", CultureInfo.CurrentCulture)
                    label.Font = font
                    label.Color = color
                Case "root"
                    If _valueSet.Root = 2 Then
                        label.Text = " " 'place a space to force it to draw larger
                    Else
                        label.Text = _valueSet.Root
                    End If
                    label.Font = newFont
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

            ' Dimensions are measured again after each text and font change, because the width,
            ' layout and tail calculations read them.
            label.CalculateDimensions()
        Next label

        'rootSymbol
        _rootSymbol.Color = color
        ' The sign is measured with the full-size font, not with the reduced index font.
        _rootSymbol.CalculateDimensions(font)
        ' This must follow the loop. The tail is sized from the number label's freshly measured
        ' width, so the sign's horizontal bar spans the number.
        _rootSymbol.TailLength = _labels("number").Width

        'answerLine
        Dim line As XLine

        For Each line In _lines
            line.Color = color
        Next line

    End Sub

    Public Overrides Sub CalculateDimensions()
        'This exercise uses only the horizontal layout option.  Therfore the followung method is called with no regard to the layout object's LayoutOrientation property.
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Example: box 20, number 40, equals 8 and answer 20 give 20+2+40+2+8+2+20+2 = 96. The four
    ''' 2-pixel gaps add up to the same 8 pixels that SetLocationLeft places: 4 before the sign and
    ''' 2 before each of the equals and answer labels.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim iw As Integer = 0

        'rootSymbol
        iw += _rootSymbol.CheckBoxWidth

        'space
        iw += 2

        'number label
        iw += _labels("number").Width

        'space
        iw += 2

        'equals
        iw += _labels("equals").Width

        'space
        iw += 2

        'answer
        iw += _labels("answer").Width

        'space
        iw += 2

        InnerWidth = iw
        OuterWidth = iw + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        'rootSymbol
        ' Currently, _rootSymbol.CalculateDimensions has no return for the height.  It uses the same font as
        '   the other components, and that is already included in the group's InnerHeight calculation.

        'answer label
        InnerHeight = _labels("answer").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' This is meaningful only after RefreshStructureFormat has measured the answer text.
        Return _labels("answer").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        _rootSymbol.Left = left + ExerciseNumberingAreaWidth + 2 + 2
        ' Integer division sets the index relative to the sign's middle. With sign Left 100, box
        ' width 20 and index width 9, the index sits at 100 + 10 - 3 = 107.
        _labels("root").Left = _rootSymbol.Left + _rootSymbol.CheckBoxWidth \ 2 - _labels("root").Width \ 3
        ' The number starts exactly at the sign's right edge, where the tail begins.
        _labels("number").Left = _rootSymbol.Left + _rootSymbol.CheckBoxWidth
        _labels("equals").Left = _labels("number").Left + _labels("number").Width + 2
        _labels("answer").Left = _labels("equals").Left + _labels("equals").Width + 2

        _lines("answerLine").X1 = _labels("answer").Left
        ' The line's right end depends on the column width, not on the answer's width.
        _lines("answerLine").X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        'rootSymbol
        _rootSymbol.Top = top

        'labels
        Dim label As XLabel

        For Each label In _labels
            label.Top = Me.Top
        Next label

        'answerLine
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        ' Only the answer label follows the key color; the other parts get their colour from
        ' ApplyFontColorChange.
        _labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Returns True only when OK is pressed with a non-empty, numeric root and a numeric value. The
    ''' texts are then converted to integers and the solution is recomputed. The labels keep their
    ''' old text until RefreshStructureFormat runs again.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Dim isChanged As Boolean

        Dim editor As New RootsEditor

        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = _valueSet.Root
        editor.TextBox2.Text = _valueSet.NumericValue

        'show the dialog
        Dim dlgResult As DialogResult = editor.ShowDialog()

        'get the value set from the user entry
        If dlgResult = Windows.Forms.DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty AndAlso IsNumeric(editor.TextBox1.Text) AndAlso IsNumeric(editor.TextBox2.Text) Then
            _valueSet.Root = editor.TextBox1.Text
            _valueSet.NumericValue = editor.TextBox2.Text
            _valueSet.CalculateSolution()

            isChanged = True
        End If

        editor.Dispose()

        Return isChanged

    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines("answerLine").Visible = visible
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        Dim label As XLabel

        For Each label In _labels
            ' The answer label is skipped so it keeps the key color set by ApplyKeyColorChange.
            If label.Key <> "answer" Then
                label.Color = newColor
            End If
        Next label

        'answerLine
        Dim line As XLine

        For Each line In _lines
            line.Color = newColor
        Next line

        'rootSymbol
        _rootSymbol.Color = newColor

    End Sub

    ''' <summary>
    ''' Every part moves by the same amount, which keeps the layout from SetLocationLeft intact. For
    ''' example, -5 shifts the sign, the labels and both line ends 5 pixels to the left.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        'labels
        Dim label As XLabel

        For Each label In _labels
            label.Left += leftAdjustment
        Next label

        'lines
        Dim line As XLine

        For Each line In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next line

        'rootSymbol
        _rootSymbol.Left += leftAdjustment

    End Sub

    ''' <summary>
    ''' This works like AdjustLocationLeft but vertically, and it shifts both line ends so the
    ''' answer line stays level.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        'labels
        Dim label As XLabel

        For Each label In _labels
            label.Top += topAdjustment
        Next label

        'lines
        Dim line As XLine

        For Each line In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next line

        'rootSymbol
        _rootSymbol.Top += topAdjustment

    End Sub

    Public Overrides Function Clone() As Object
        Dim value As RootsExercise = MemberwiseClone()

        'replace all referenced items to avoid linking clones
        value._valueSet = _valueSet.Clone
        value._rootSymbol = _rootSymbol.Clone
        value._labels = _labels.Clone
        value._lines = _lines.Clone
        value.ExerciseNumber = ExerciseNumber.Clone

        Return value
    End Function

    ''' <summary>
    ''' Parts are drawn in this order: number, sign, labels, lines. The answer text appears only
    ''' when drawKey is set, while the answer line depends only on the Visible flag set by
    ''' SetAnswerLineVisibility.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        _rootSymbol.Draw(graphics, offsetLeft, offsetTop, zoom)

        'draw labels
        Dim label As XLabel

        For Each label In _labels
            If label.Key = "answer" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next label

        'draw lines
        Dim line As XLine

        For Each line In _lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next line

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
