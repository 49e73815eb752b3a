' Lays out, draws and edits one exercise that shows a whole number, an equals sign and an answer
' made from that number's prime factors with a Yes or No primality mark. CreateStructure builds
' the keyed labels and the answer line. RefreshStructureFormat fills in text, font and colour and
' measures each label. Then CalculateDimensions and the SetLocation methods size and place them,
' so this order has to hold before anything is drawn. Lookups by the keys "answer" and
' "answerLine" fail until CreateStructure has run. The number and its solution live in the shared
' value set, which Edit updates.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath

Public Class PrimeNumbersExercise
  Inherits Exercise

#Region "Private Member Variables"
  Private _labels As XLabelCollection = New XLabelCollection
  Private _lines As XLineCollection = New XLineCollection
  Private _valueSet As PrimeNumbersValueSet = New PrimeNumbersValueSet()
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Keeps the caller's value set as is, replacing the default one created by the field
  ''' initializer.
  ''' </summary>
  Public Sub New(ByVal valueSet As PrimeNumbersValueSet)
    _valueSet = valueSet
  End Sub
#End Region

  ''' <summary>
  ''' Clears both collections first, so calling this again rebuilds the structure rather than adding
  ''' duplicate keys.
  ''' </summary>
  Public Overrides Sub CreateStructure()
    _labels.Clear()
    _lines.Clear()

    Dim number As XLabel = New XLabel()
    number.Alignment = StringAlignment.Far
    _labels.Add(number, "number")

    Dim equals As XLabel = New XLabel()
    equals.Alignment = StringAlignment.Far
    _labels.Add(equals, "equals")

    Dim answer As XLabel = New XLabel()
    answer.Alignment = StringAlignment.Far
    _labels.Add(answer, "answer")

    Dim answerLine As XLine = New XLine()
    _lines.Add(answerLine, "answerLine")
  End Sub

  ''' <summary>
  ''' The answer label takes keyColor while the other labels and the line take color. Each label is
  ''' measured right after its text and font are set, so CalculateDimensions works with current
  ''' widths.
  ''' </summary>
  Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
    For Each label As XLabel In _labels
      Select Case label.Key
        Case "number"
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

  ''' <summary>
  ''' Adds a 2-pixel gap after every label, the last one included. For example, widths 30, 10 and 50
  ''' give an InnerWidth of 96. OuterWidth also adds the numbering area.
  ''' </summary>
  Private Sub CalculateInnerWidthHorizontal()
    Dim i As Integer = 0
    Dim width As Integer = 0

    For i = 0 To _labels.Count - 1
      width += _labels(i).Width
      width += 2
    Next

    InnerWidth = width
    OuterWidth = width + ExerciseNumberingAreaWidth
  End Sub

  ''' <summary>
  ''' Only the answer label's height is used, since all labels sit on one row.
  ''' </summary>
  Private Sub CalculateInnerHeightHorizontal()
    InnerHeight = _labels("answer").Height
  End Sub

  Public Overrides Function AcquireAnswerLabelWidth() As Integer
    Return _labels("answer").Width
  End Function

  ''' <summary>
  ''' Places the labels left to right in collection order, starting after the numbering area with
  ''' the same 2-pixel gap used in the width calculation. The answer line runs from the answer
  ''' label's left edge to the right edge of the column.
  ''' </summary>
  Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
    MyBase.SetLocationLeft(left, columnWidth)

    'Set label locations.
    Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth

    For Each label As XLabel In _labels
      label.Left = currentLeft
      currentLeft = currentLeft + label.Width + 2
    Next

    'Set answer line location.
    _lines("answerLine").X1 = _labels("answer").Left
    _lines("answerLine").X2 = left + columnWidth
  End Sub

  ''' <summary>
  ''' Puts every label on the exercise's top. The answer line sits at the answer label's bottom
  ''' edge, with Y1 equal to Y2, so it is horizontal.
  ''' </summary>
  Public Overrides Sub SetLocationTop(ByVal top As Integer)
    MyBase.SetLocationTop(top)

    For Each label As XLabel In _labels
      label.Top = Me.Top
    Next

    _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
    _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
  End Sub

  Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
    _labels("answer").Color = keyColor
  End Sub

  ''' <summary>
  ''' Returns True only when the dialog is confirmed with non-empty text. Otherwise the function
  ''' ends without a Return and so gives False. The solution is recalculated here because
  ''' NumericValue alone does not update it.
  ''' </summary>
  Public Overrides Function Edit() As Boolean
    Dim editor As PrimeNumbersEditor = New PrimeNumbersEditor()
    editor.GroupBox1.Text = Me.ExerciseNumber.Text

    editor.TextBox1.Text = _valueSet.NumericValue

    Dim result As DialogResult = editor.ShowDialog()

    If result = DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
      _valueSet.NumericValue = CInt(editor.TextBox1.Text)
      _valueSet.CalculateSolution()

      Return True
    End If
  End Function

  Public Overrides Function AcquireFormattedSolution() As String
    Return _valueSet.Solution
  End Function

  Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
    _lines("answerLine").Visible = visible
  End Sub

  ''' <summary>
  ''' Recolours every label, the answer label included, and every line.
  ''' </summary>
  Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
    For Each label As XLabel In _labels
      label.Color = newColor
    Next

    For Each line As XLine In _lines
      line.Color = newColor
    Next
  End Sub

  ''' <summary>
  ''' Shifts the labels and both line ends by the same amount as the base position, so the layout
  ''' moves as one piece.
  ''' </summary>
  Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    MyBase.AdjustLocationLeft(leftAdjustment)

    For Each label As XLabel In _labels
      label.Left += leftAdjustment
    Next

    For Each line As XLine In _lines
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

  ''' <summary>
  ''' MemberwiseClone copies references. The value set, both collections and the numbering label are
  ''' then replaced with clones, so editing or moving the copy does not touch this instance.
  ''' </summary>
  Public Overrides Function Clone() As Object
    Dim clonedExercise As PrimeNumbersExercise = CType(MemberwiseClone(), PrimeNumbersExercise)

    clonedExercise._valueSet = CType(_valueSet.Clone(), PrimeNumbersValueSet)
    clonedExercise._labels = CType(_labels.Clone(), XLabelCollection)
    clonedExercise._lines = CType(_lines.Clone(), XLineCollection)
    clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

    Return clonedExercise
  End Function

  ''' <summary>
  ''' The answer label is drawn only when drawKey is set, so pages without the key show just the
  ''' number and equals sign. The numbering label and visible lines are always drawn.
  ''' </summary>
  Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
    ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

    For Each label As XLabel In _labels
      If label.Key <> "answer" Then
        label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
      Else
        If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
      End If
    Next

    For Each line As XLine In _lines
      If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
    Next
  End Sub

  Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
    Return Nothing
  End Function
End Class
