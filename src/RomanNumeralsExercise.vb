' Lays out and edits a single Roman numeral exercise drawn from one RomanNumeralsValueSet.
' CreateStructure builds the question, equals and answer labels plus an answer line, and
' RefreshStructureFormat fills in their text and font. CalculateDimensions sizes the row, then
' SetLocationLeft and SetLocationTop place the labels side by side with the line under the answer.
' Edit opens RomanNumeralsEditor and rebuilds the question and answer from the new number, and
' WriteXml stores the set as attributes.
#Region "Imports"

Option Explicit On
Option Strict On
Imports System.Drawing
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math
#End Region

Public Class RomanNumeralsExercise : Inherits GeneralExercise

#Region "Class Variables"

  Private _valueSet As New RomanNumeralsValueSet
#End Region

#Region "Internal Properties"
  Friend Property ValueSet() As RomanNumeralsValueSet
    Get
      Return _valueSet
    End Get
    Set(ByVal Value As RomanNumeralsValueSet)
      _valueSet = Value
    End Set
  End Property
#End Region

#Region "Constructors and Destructors"

  Public Sub New(ByVal valueSet As RomanNumeralsValueSet)
    MyBase.New()
    Me.ValueSet = valueSet
  End Sub

#End Region

#Region "Public Methods"

  ''' <summary>
  ''' Left empty because the question and answer are already set by
  ''' RomanNumerals.SetQuestionsAnswers or by Edit.
  ''' </summary>
  Public Overrides Sub CalculateSolution()
  End Sub

  Public Overrides Sub CreateStructure()
    Labels.Clear()
    Lines.Clear()

    Dim label As New XLabel
    label.Alignment = StringAlignment.Far
    ' Labels are looked up by these keys elsewhere in this class, and their insertion order sets
    ' the left-to-right order used in SetLocationLeft.
    Labels.Add(label, "question")

    label = New XLabel
    label.Alignment = StringAlignment.Far
    Labels.Add(label, "equals")
    label = New XLabel
    label.Alignment = StringAlignment.Far
    Labels.Add(label, "answer")

    Dim line As New XLine
    Lines.Add(line, "answerLine")
  End Sub

  Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
    Dim i As Integer

    For Each lab As XLabel In Labels
      Select Case lab.Key
        Case "question"
          lab.Text = ValueSet.Question
          i += 1
          lab.Font = font
          lab.CalculateDimensions()
          lab.Color = color
        Case "equals"
          lab.Text = My.Resources.SymbolEquivalent
          lab.Font = font
          lab.Color = color
          lab.CalculateDimensions()
        Case "answer"
          lab.Text = ValueSet.Answer
          lab.Font = font
          ' The answer uses keyColor, the same color ApplyKeyColorChange sets later, so it can be
          ' styled apart from the question.
          lab.Color = keyColor
          lab.CalculateDimensions()
      End Select
    Next lab

    For Each line As XLine In Lines
      line.Color = color
    Next line
  End Sub

  Public Overrides Sub CalculateDimensions()
    Me.CalculateInnerWidthHorizontal()
    Me.CalculateInnerHeightHorizontal()
  End Sub

#End Region

#Region "Private Methods"

  Private Sub CalculateInnerWidthHorizontal()
    Dim w As Integer = 0
    Dim iw As Integer = 0
    ' Width is each label's width plus a 2-pixel gap; labels of 30, 10 and 40 give 86, and
    ' OuterWidth then adds the numbering area.
    For w = 0 To Me.Labels.Count - 1
      iw += Labels(w).Width
      iw += 2
    Next
    InnerWidth = iw
    OuterWidth = iw + ExerciseNumberingAreaWidth
  End Sub

  Private Sub CalculateInnerHeightHorizontal()
    ' All three labels get the same font in RefreshStructureFormat and share one top, so the row
    ' height is taken from the answer label alone.
    InnerHeight = Me.Labels("answer").Height
  End Sub

  Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
    MyBase.SetLocationLeft(left, columnWidth)
    Dim l As Integer = left + ExerciseNumberingAreaWidth

    For Each lab As XLabel In Labels
      lab.Left = l
      l += lab.Width + 2
    Next lab
    ' The answer line starts under the answer label and runs to the right edge of the column.
    Lines("answerLine").X1 = Labels("answer").Left
    Lines("answerLine").X2 = left + columnWidth
  End Sub


  Public Overrides Sub SetLocationTop(ByVal top As Integer)
    MyBase.SetLocationTop(top)
    For Each lab As XLabel In Labels
      lab.Top = Me.Top
    Next
    ' Both ends sit at the answer label's bottom, which gives a horizontal line beneath it.
    Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
    Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
  End Sub

  Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
    Labels("answer").Color = keyColor
  End Sub

  Public Overrides Function Edit() As Boolean
    Using myEditor As New RomanNumeralsEditor
    myEditor.GroupBox1.Text = ExerciseNumber.Text
    myEditor.TextBox1.Text = CStr(ValueSet.NumericValue)
    If ValueSet.ArabicToRoman Then
      myEditor.Label1.Text = My.Resources.LabelValueArabic
    Else
      myEditor.Label1.Text = My.Resources.LabelValueRoman
    End If

    Dim dr As DialogResult = myEditor.ShowDialog
    ' Empty text, or any result other than OK, leaves the set unchanged and returns the default
    ' False.
    If dr = Windows.Forms.DialogResult.OK AndAlso Not myEditor.TextBox1.Text = String.Empty Then
      ValueSet.NumericValue = CInt(myEditor.TextBox1.Text)

      ' The direction flag is kept, so only the number changes, and the Roman form is rebuilt with
      ' ConvertToRoman.
      If ValueSet.ArabicToRoman Then
        ValueSet.Question = CStr(ValueSet.NumericValue)
        ValueSet.Answer = ConvertToRoman(ValueSet.NumericValue)
      Else
        ValueSet.Question = ConvertToRoman(ValueSet.NumericValue)
        ValueSet.Answer = CStr(ValueSet.NumericValue)
      End If

      Return True
    End If
    End Using

  End Function


  Public Overrides Function AcquireFormattedSolution() As String
    Return ValueSet.Answer
  End Function

#End Region

#Region "Xml Serialization"

  Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
    If writer Is Nothing Then Return writer

    writer.WriteStartElement("exercise")
    writer.WriteStartElement("valueSet")
    ' Attributes are written in the order RomanNumerals.ReadElement reads them back by position,
    ' and the number uses invariant culture to match its parse.
    writer.WriteAttributeString("numericValue", ValueSet.NumericValue.ToString(CultureInfo.InvariantCulture))
    writer.WriteAttributeString("question", ValueSet.Question)
    writer.WriteAttributeString("answer", ValueSet.Answer)
    writer.WriteAttributeString("arabicToRoman", CStr(ValueSet.ArabicToRoman))
    writer.WriteEndElement()
    writer.WriteEndElement()
    Return writer
  End Function

#End Region

#Region "ICloneable"

  Public Overrides Function Clone() As Object
    Dim p As RomanNumeralsExercise = DirectCast(MemberwiseClone, RomanNumeralsExercise)

    ' The value set is cloned so the copy can be edited without changing this exercise's set.
    p.ValueSet = DirectCast(ValueSet.Clone, RomanNumeralsValueSet)
    p = DirectCast(MyBase.Clone(p), RomanNumeralsExercise)

    Return p
  End Function

#End Region

End Class
