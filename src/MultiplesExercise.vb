' Lays out one worksheet exercise as a number, an equals sign and that number's list of multiples,
' with a line under the answer. CreateStructure builds three keyed labels and one keyed line, and
' it must run before any other method looks them up by key. RefreshStructureFormat then fills in
' text, font and colour from the MultiplesValueSet and measures each label, so CalculateDimensions
' and SetLocationLeft/SetLocationTop should follow it. Edit changes the number through a dialog
' and recomputes the solution; the value set stores only the number in XML.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math.Utilities

Public Class MultiplesExercise : Inherits Items.Exercise

#Region "  Fields  "

  Private _labels As New XLabelCollection
  Private _lines As New XLineCollection
  ''' <summary>
  ''' The constructor always replaces this default instance with the value set it is given.
  ''' </summary>
  Private _valueSet As New MultiplesValueSet

#End Region

#Region "  Constructor  "

  Public Sub New(ByVal valueSet As MultiplesValueSet)
    _valueSet = valueSet
  End Sub


#End Region

#Region "  Methods  "


#Region "  Create Structure Functions  "

  Public Overrides Sub CreateStructure()
    _labels.Clear()
    _lines.Clear()

    Dim label As New XLabel
    label.Alignment = StringAlignment.Far
    ' The keys "number", "equals", "answer" and "answerLine" are the lookup names used by every
    ' later method, so renaming one here breaks those lookups.
    _labels.Add(label, "number")
    label = New XLabel
    label.Alignment = StringAlignment.Center
    _labels.Add(label, "equals")
    label = New XLabel
    label.Alignment = StringAlignment.Near
    _labels.Add(label, "answer")

    Dim line As New XLine
    _lines.Add(line, "answerLine")
  End Sub

  Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

    For Each label As XLabel In _labels
      Select Case label.Key
        Case "number"
          ' The "n0" format adds group separators and no decimals, so 12345 shows as "12,345"
          ' under an en-US culture.
          label.Text = _valueSet.NumericValue.ToString("n0", System.Globalization.CultureInfo.CurrentCulture)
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
      ' Measured only after text and font are set, so the width and height reflect the new content
      ' that the layout methods read.
      label.CalculateDimensions()
    Next

    For Each line As XLine In _lines
      line.Color = color
    Next

  End Sub
#End Region

  Public Overrides Sub CalculateDimensions()
    CalculateInnerWidthHorizontal()
    CalculateInnerHeightHorizontal()
  End Sub

  Private Sub CalculateInnerWidthHorizontal()
    Dim innerWidth As Int32 = 0
    Dim thisCellWidth As Integer = 0
    ' Each label adds its width plus 2, so widths 30, 10 and 80 give an inner width of 126, and
    ' OuterWidth adds the numbering area to that.
    For index As Int32 = 0 To _labels.Count - 1
      thisCellWidth = _labels.Item(index).Width
      innerWidth += thisCellWidth
      innerWidth += 2
    Next

    Me.InnerWidth = innerWidth
    Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth
  End Sub

  Private Sub CalculateInnerHeightHorizontal()
    ' Height comes from the answer label alone and is not the tallest of the three.
    Me.InnerHeight = _labels.Item("answer").Height
  End Sub

  Public Overrides Function AcquireAnswerLabelWidth() As Integer
    Return _labels.Item("answer").Width
  End Function


  Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
    MyBase.SetLocationLeft(left, columnWidth)

    ' Labels start 4 past the numbering area and sit edge to edge with no 2-unit gap. With left 0,
    ' numbering width 20 and widths 30 and 10, the number sits at 24, the equals sign at 54 and
    ' the answer at 64.
    Dim newLeft As Integer = left + Me.ExerciseNumberingAreaWidth + 4

    For Each label As XLabel In _labels
      label.Left = newLeft
      newLeft += label.Width
    Next

    _lines.Item("answerLine").X1 = _labels.Item("answer").Left
    ' The answer line runs from the answer's left edge to the right edge of the column.
    _lines.Item("answerLine").X2 = left + columnWidth
  End Sub

  Public Overrides Sub SetLocationTop(ByVal top As Integer)
    MyBase.SetLocationTop(top)

    For Each label As XLabel In _labels
      label.Top = Me.Top
    Next

    ' Both ends sit at the answer label's bottom, so labels must be measured before this runs or
    ' the line lands at the wrong height.
    _lines.Item("answerLine").Y1 = _labels.Item("answer").Top + _labels.Item("answer").Height
    _lines.Item("answerLine").Y2 = _labels.Item("answer").Top + _labels.Item("answer").Height
  End Sub

  ''' <summary>
  ''' Changes the color of the answer in the worksheet.
  ''' </summary>
  ''' <param name="keyColor">Color of the key</param>
  ''' <remarks>Used when the Key color has been changed in the Workbook Properties form.</remarks>
  Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
    Me._labels.Item("answer").Color = keyColor
  End Sub

  Public Overrides Function Edit() As Boolean
    Using frmMultiplesExerciseEditor As New MultiplesEditor
    frmMultiplesExerciseEditor.GroupBox1.Text = Me.ExerciseNumber.Text
    ' The dialog opens showing the current number; on OK, the text is converted back and the
    ' solution is recomputed.
    frmMultiplesExerciseEditor.TextBox1.Text = CStr(Me._valueSet.NumericValue)

    Select Case frmMultiplesExerciseEditor.ShowDialog()

      Case DialogResult.OK

        ' Clicking OK with empty text skips the update and reaches the end of the function, which
        ' returns False. Non-numeric text makes the CType conversion throw.
        If frmMultiplesExerciseEditor.TextBox1.Text <> String.Empty Then
          Me._valueSet.NumericValue = CType(frmMultiplesExerciseEditor.TextBox1.Text, Integer)
          Me._valueSet.CalculateSolution()
          Return True
        End If

      Case DialogResult.Cancel
        Return False

    End Select
    End Using

  End Function

  Public Overrides Function AcquireFormattedSolution() As String

    Return _valueSet.Solution

  End Function

  Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
    _lines.Item("answerLine").Visible = visible
  End Sub

  Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
    ' Every label takes the new colour, including the answer, which replaces the key colour that
    ' RefreshStructureFormat gave it.
    For Each label As XLabel In Me._labels
      label.Color = newColor
    Next
    For Each line As XLine In Me._lines
      line.Color = newColor
    Next
  End Sub

  Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    MyBase.AdjustLocationLeft(leftAdjustment)

    For Each label As XLabel In Me._labels
      label.Left += leftAdjustment
    Next
    For Each line As XLine In Me._lines
      ' Both ends move, so the line keeps its length.
      line.X1 += leftAdjustment
      line.X2 += leftAdjustment
    Next

  End Sub

  Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
    MyBase.AdjustLocationTop(topAdjustment)

    For Each label As XLabel In Me._labels
      label.Top += topAdjustment
    Next

    For Each line As XLine In Me._lines
      line.Y1 += topAdjustment
      line.Y2 += topAdjustment
    Next

  End Sub

  Public Overrides Function Clone() As Object
    ' MemberwiseClone copies references only, so the value set, both collections and the numbering
    ' label are replaced with their own clones. Without this, the copy would share and alter the
    ' source's parts.
    Dim duplicate As MultiplesExercise = CType(Me.MemberwiseClone(), MultiplesExercise)

    duplicate._valueSet = CType(Me._valueSet.Clone, MultiplesValueSet)

    duplicate._labels = CType(Me._labels.Clone(), XLabelCollection)
    duplicate._lines = CType(Me._lines.Clone(), XLineCollection)

    duplicate.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)

    Return duplicate
  End Function

  Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
    Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

    For Each label As XLabel In _labels
      ' The answer is drawn only when drawKey is set; the other labels are always drawn. Lines are
      ' drawn only when SetAnswerLineVisibility has left them visible.
      If label.Key = "answer" Then
        If drawKey Then
          label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        End If
      Else
        label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
      End If
    Next

    For Each line As XLine In _lines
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

Public Class MultiplesValueSet : Implements ICloneable

  ' Constructor
  Public Sub New()

  End Sub

  ' Fields
  Private _numericValue As Int32
  Private _solution As String
  Private _numberOfMultiples As Int32

  ' Properties
  Public Property NumericValue() As Int32
    Get
      Return _numericValue
    End Get
    Set(ByVal value As Int32)
      _numericValue = value
    End Set
  End Property

  Public Property Solution() As String
    Get
      Return _solution
    End Get
    Set(ByVal value As String)
      _solution = value
    End Set
  End Property

  Public Property NumberOfMultiples() As Int32
    Get
      Return _numberOfMultiples
    End Get
    Set(ByVal value As Int32)
      _numberOfMultiples = value
    End Set
  End Property

  Public Sub CalculateSolution()
    ' The text depends on the current NumberOfMultiples, which the XML methods neither write nor
    ' read.
    Dim solutionString As String = Math.Utilities.GetMultiples(Me.NumericValue, Me.NumberOfMultiples)
    Me.Solution = solutionString
  End Sub

  ' Methods
  Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

    If Not writer Is Nothing Then
      writer.WriteStartElement("valueSet")
      ' Only the number is written, in invariant culture; after ReadXml the solution is empty
      ' until CalculateSolution runs.
      writer.WriteAttributeString("numericValue", Me.NumericValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
      writer.WriteEndElement()
    End If

    Return writer
  End Function

  Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
    If Not iterator Is Nothing Then
      ' Takes the first attribute whatever its name, which matches the single numericValue
      ' attribute that WriteXml writes.
      iterator.Current.MoveToFirstAttribute()
      Me.NumericValue = IntegerStringToInvariantInteger(iterator.Current.Value)
    End If
  End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because every field is an Int32 or an immutable String.
        Return CType(Me.MemberwiseClone(), MultiplesValueSet)
    End Function
End Class
