' A place-value worksheet exercise: it shows a number with one digit underlined, an equivalence
' sign, and the answer naming that digit's place value. It builds keyed XLabel and XLine objects
' from its PlaceValueValueSet, formats and measures them, then positions them inside a column. The
' calls go in order: CreateStructure, then RefreshStructureFormat, then CalculateDimensions, then
' SetLocationLeft and SetLocationTop. Each later step uses the text, font or size the earlier step
' set. Edit regenerates the value set and the structure from a number typed into PlaceValueEditor.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.Components
Imports System.Drawing

Public Class PlaceValueExercise
    Inherits GeneralExercise

#Region "Private Field Declarations"

    Private _valueSet As PlaceValueValueSet

#End Region

#Region "Property Procedures"

    Friend Property ValueSet() As PlaceValueValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal Value As PlaceValueValueSet)
            _valueSet = Value
        End Set
    End Property

#End Region

#Region "Constructor"

    Public Sub New(ByVal valueSet As PlaceValueValueSet)
        MyBase.New()
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region "Public Functions and Subs"

    ''' <summary>
    ''' Adds one "digit" label for each entry, in list order, before the "equals" and "answer"
    ''' labels. Later passes rely on this order to match digit labels to digit indexes.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Labels.Clear()
        Lines.Clear()

        Dim i As Integer
        Dim lbl As XLabel
        Dim line As XLine

        For i = 0 To ValueSet.DigitizedNumber.Digits.Count - 1
            lbl = New XLabel()
            lbl.Alignment = StringAlignment.Far
            Labels.Add(lbl, "digit")
        Next

        lbl = New XLabel()
        lbl.Alignment = StringAlignment.Center
        Labels.Add(lbl, "equals")

        lbl = New XLabel()
        lbl.Alignment = StringAlignment.Near
        Labels.Add(lbl, "answer")

        line = New XLine()
        Lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' The counter i pairs each "digit" label with the digit of the same index, which works because
    ''' CreateStructure added them in the same order. Its first pass handles digits only and its
    ''' second pass handles the other labels.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim i As Integer
        Dim lbl As XLabel
        Dim line As XLine

        For Each lbl In Labels
            Select Case lbl.Key
                Case "digit"
                    lbl.Text = ValueSet.DigitizedNumber.Digits.Item(i).StringValue
                    lbl.Font = font
                    ' The digit being asked about is underlined.
                    If ValueSet.DigitizedNumber.Digits.Item(i).Selected Then
                        lbl.ChangeFontToUnderlineStyle()
                    End If
                    i += 1
                    lbl.CalculateDimensions()
                    lbl.Color = color
                Case Else : Continue For
            End Select
        Next

        For Each lbl In Labels
            Select Case lbl.Key
                Case "equals"
                    lbl.Text = My.Resources.SymbolEquivalent
                    lbl.Font = font
                    lbl.Color = color
                    lbl.CalculateDimensions()
                Case "answer"
                    lbl.Text = ValueSet.Solution
                    lbl.Font = font
                    ' The answer uses keyColor, the answer-key colour, unlike the rest of the
                    ' exercise.
                    lbl.Color = keyColor
                    lbl.CalculateDimensions()
                Case Else : Continue For
            End Select
        Next

        For Each line In Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Digit labels are measured exactly and placed with no gap, so the number reads as one string.
    ''' Each other label adds its width plus a 2-pixel gap. Those widths must already be set by
    ''' RefreshStructureFormat.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim lbl As XLabel
        Dim tempInnerWidth As Integer = 0

        For Each lbl In Labels
            Select Case lbl.Key
                Case "digit"
                    lbl.Width = Utilities.GetStringWidthExact(lbl.Text, lbl.Font)
                    tempInnerWidth += lbl.Width
                Case Else
                    tempInnerWidth += lbl.Width
                    tempInnerWidth += 2
            End Select
        Next

        InnerWidth = tempInnerWidth
        OuterWidth = tempInnerWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The height comes from the answer label, since every label sits on the same row.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim tempInnerHeight As Integer = 0

        tempInnerHeight = Labels.Item("answer").Height
        InnerHeight = tempInnerHeight
    End Sub

    ''' <summary>
    ''' Digits are packed from 6 pixels past the numbering area. After a 2-pixel gap, "equals" and
    ''' "answer" follow, each with 2 pixels after it. The answer line runs from the answer's left
    ''' edge to the right edge of the column.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim lbl As XLabel
        Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth + 6

        For Each lbl In Labels
            Select Case lbl.Key
                Case "digit"
                    lbl.Left = currentLeft
                    currentLeft += lbl.Width
                Case Else : Continue For
            End Select
        Next

        currentLeft = currentLeft + 2

        For Each lbl In Labels
            Select Case lbl.Key
                Case "digit" : Continue For
                Case Else
                    lbl.Left = currentLeft
                    currentLeft += (lbl.Width + 2)
            End Select
        Next

        Lines.Item("answerLine").X1 = Labels.Item("answer").Left
        Lines.Item("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' All labels share the exercise's top edge, and the answer line is drawn flat along the answer
    ''' label's bottom edge.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Dim lbl As XLabel

        For Each lbl In Labels
            lbl.Top = Me.Top
        Next

        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Lines.Item("answerLine").Y1
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Labels.Item("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' After an OK with non-empty text, the value set is rebuilt in order: digits, then a random
    ''' selected digit, then the solution. The label structure is recreated afterwards. Any other
    ''' result leaves the exercise untouched and returns the Boolean default, False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editForm As PlaceValueEditor = New PlaceValueEditor()
        Dim result As DialogResult

        editForm.GroupBox1.Text = ExerciseNumber.Text
        editForm.TextBox1.Text = CType(ValueSet.Value, String)

        result = editForm.ShowDialog()

        If result = Windows.Forms.DialogResult.OK AndAlso editForm.TextBox1.Text <> String.Empty Then
            ValueSet.Value = CType(editForm.TextBox1.Text, Decimal)
            ValueSet.ValueToDigits()
            ValueSet.DetermineSelectedDigitIndex()
            ValueSet.SetPlaceValue()
            Me.CreateStructure()
            Return (True)
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return (ValueSet.Solution)
    End Function

    ''' <summary>
    ''' Writes nothing and returns the writer as given.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return (writer)
    End Function

    ''' <summary>
    ''' Gives the copy its own value set, so editing one exercise leaves the other unchanged. The
    ''' partly built copy is then passed through the inherited Clone overload.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedExercise As PlaceValueExercise

        clonedExercise = CType(Me.MemberwiseClone(), PlaceValueExercise)
        clonedExercise.ValueSet = CType(Me.ValueSet.Clone(), PlaceValueValueSet)
        clonedExercise = CType(Me.Clone(clonedExercise), PlaceValueExercise)

        Return (clonedExercise)
    End Function

#End Region

End Class
