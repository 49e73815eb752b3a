' Represents one "solve for the letter" exercise as two keyed labels, "expression" and "answer",
' plus one answer line, with all text taken from a PreAlgebraEquations1SideValueSet.
' CreateStructure builds the parts and RefreshStructureFormat fills and measures them.
' CalculateDimensions and the location methods then size the exercise and place the labels left to
' right after the numbering area, with the line under the answer. Drawing shows the answer label
' only when a key is requested, and shows the line only when it is visible.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math
Imports System.Xml
Imports System.Xml.XPath

Namespace Algebra
Public Class PreAlgebraEquations1SideExercise
  Inherits MathResourceStudio.Items.Exercise

#Region "Private Variables"
  ''' <summary>
  ''' Later lookups use the keys "expression" and "answer", and insertion order sets the
  ''' left-to-right layout.
  ''' </summary>
  Private _labels As New XLabelCollection
  Private _lines As New XLineCollection
  Private _valueSet As New PreAlgebraEquations1SideValueSet
#End Region

#Region "Constructor"
  ''' <summary>
  ''' Stores the given value set itself, replacing the instance created by the field initializer.
  ''' </summary>
  Public Sub New(ByVal valueSet As PreAlgebraEquations1SideValueSet)
    _valueSet = valueSet
  End Sub
#End Region

#Region "Public Methods"
  ''' <summary>
  ''' Clearing first keeps repeated calls from adding duplicate keyed parts; expression is added
  ''' before answer so it sits on the left.
  ''' </summary>
  Public Overrides Sub CreateStructure()
    'clear structure
    _labels.Clear()
    _lines.Clear()
    Dim label As XLabel
    label = New XLabel
    label.Alignment = StringAlignment.Center
    _labels.Add(label, "expression")
    label = New XLabel
    label.Alignment = StringAlignment.Center
    _labels.Add(label, "answer")
    Dim line As New XLine
    _lines.Add(line, "answer")
  End Sub

  ''' <summary>
  ''' The answer label first gets the common colour and is then overridden with keyColor. Every
  ''' label is measured after its text is set, so widths are ready for CalculateDimensions and
  ''' AcquireAnswerLabelWidth.
  ''' </summary>
  Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, _
                                    ByVal keyColor As Color)
    Dim line As XLine
    For Each label As XLabel In _labels
      label.Font = font
      label.Color = color
      Select Case label.Key
        Case "expression"
          label.Text = _valueSet.Expression
        Case "answer"
          label.Text = _valueSet.Answer
          label.Color = keyColor
      End Select
      label.CalculateDimensions()
    Next label
    For Each line In _lines
      line.Color = color
    Next line
  End Sub

  Public Overrides Sub CalculateDimensions()
    Me.CalculateInnerWidthHorizontal()
    Me.CalculateInnerHeightHorizontal()
  End Sub

  ''' <summary>
  ''' Sums every label width from index 0 (left stays 0). For example, widths 80 and 40 with a
  ''' numbering area of 20 give an inner width of 120 and an outer width of 140.
  ''' </summary>
  Private Sub CalculateInnerWidthHorizontal()
    Dim i, width, left As Integer
    i = 0 : width = 0 : left = 0
    For i = left To _labels.Count - 1
      width += _labels.Item(i).Width
    Next i
    Me.InnerWidth = width
    Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
  End Sub

  ''' <summary>
  ''' Height comes only from the expression label.
  ''' </summary>
  Private Sub CalculateInnerHeightHorizontal()
    Me.InnerHeight = _labels("expression").Height
  End Sub

  Public Overrides Function AcquireAnswerLabelWidth() As Integer
    Return _labels("answer").Width
  End Function

  ''' <summary>
  ''' Labels follow one another from the end of the numbering area. With left 100, numbering width
  ''' 20 and expression width 80, the expression sits at 120 and the answer at 200. The line runs
  ''' from the answer label to the column's right edge.
  ''' </summary>
  Public Overrides Sub SetLocationLeft(ByVal left As Integer, _
                                        ByVal columnWidth As Integer)
    MyBase.SetLocationLeft(left, columnWidth)
    'calculate locations of labels
    Dim l As Integer = left + Me.ExerciseNumberingAreaWidth
    For Each label As XLabel In _labels
      label.Left = l : l += label.Width
    Next label
    _lines("answer").X1 = _labels("answer").Left
    _lines("answer").X2 = left + columnWidth
  End Sub

  ''' <summary>
  ''' All labels share the exercise top. The line's Y1 and Y2 are both the answer label's bottom, so
  ''' it is a horizontal underline.
  ''' </summary>
  Public Overrides Sub SetLocationTop(ByVal top As Integer)
    MyBase.SetLocationTop(top)
    'calculate lines
    For Each label As XLabel In _labels
      label.Top = Me.Top
    Next label
    _lines("answer").Y1 = _labels("answer").Top + _labels("answer").Height
    _lines("answer").Y2 = _labels("answer").Top + _labels("answer").Height
  End Sub

  Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
    _labels("answer").Color = keyColor
  End Sub

  Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
    _lines("answer").Visible = visible
  End Sub

  Public Overrides Function Edit() As Boolean
    MessageBox.Show( _
      My.Resources.Resources.MessageNoEditor, _
      My.Application.Info.ProductName, _
      MessageBoxButtons.OK, _
      MessageBoxIcon.Information, _
      MessageBoxDefaultButton.Button1, _
      Utilities.GetMessageBoxOptions)
  End Function

  Public Overrides Function AcquireFormattedSolution() As String
    Return _valueSet.Answer
  End Function

  ''' <summary>
  ''' The answer label is skipped so it keeps the key colour, while the lines follow the font
  ''' colour.
  ''' </summary>
  Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
    For Each item As XLabel In _labels
      If item.Key <> "answer" Then item.Color = newColor
    Next item
    For Each line As XLine In _lines
      line.Color = newColor
    Next line
  End Sub

  ''' <summary>
  ''' Both ends of each line move with the labels, so the relative layout is preserved.
  ''' </summary>
  Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    MyBase.AdjustLocationLeft(leftAdjustment)
    For Each label As XLabel In _labels
      label.Left += leftAdjustment
    Next label
    For Each line As XLine In _lines
      line.X1 += leftAdjustment : line.X2 += leftAdjustment
    Next line
  End Sub

  ''' <summary>
  ''' Moves every label and both ends of each line by the same amount, keeping the underline at the
  ''' bottom of the answer label.
  ''' </summary>
  Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
    MyBase.AdjustLocationTop(topAdjustment)
    For Each label As XLabel In _labels
      label.Top += topAdjustment
    Next label
    For Each line As XLine In _lines
      line.Y1 += topAdjustment : line.Y2 += topAdjustment
    Next line
  End Sub

  ''' <summary>
  ''' MemberwiseClone shares reference fields, so the value set, both collections and the exercise
  ''' number are each replaced by their own Clone on the copy.
  ''' </summary>
  Public Overrides Function Clone() As Object
    Dim newExercise As PreAlgebraEquations1SideExercise
    newExercise = MyBase.MemberwiseClone
    newExercise._valueSet = _valueSet.Clone
    newExercise._labels = _labels.Clone
    newExercise._lines = _lines.Clone
    newExercise.ExerciseNumber = ExerciseNumber.Clone
    Return newExercise
  End Function

  ''' <summary>
  ''' The exercise number is always drawn. The answer text depends only on drawKey and the line only
  ''' on its Visible flag, so the two are independent.
  ''' </summary>
  Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                            ByVal offsetLeft As Integer, _
                            ByVal offsetTop As Integer, _
                            ByVal zoom As Single, _
                            ByVal stringFormat As System.Drawing.StringFormat, _
                            ByVal drawKey As Boolean)
    Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
    For Each label As XLabel In _labels
      If label.Key = "answer" Then
        If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
      Else
        label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
      End If
    Next label
    For Each line As XLine In _lines
      If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
    Next line
  End Sub

  Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
    Return Nothing
  End Function
#End Region

End Class
End Namespace
