Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.Components
Imports System.Drawing

''' <summary>
''' A worksheet row showing the number's characters, the digit to round to underlined, and the
''' rounded answer on an underline. Built like PlaceValueExercise.
''' </summary>
Public Class RoundingNumbersExercise
    Inherits GeneralExercise

#Region "Private Field Declarations"

    Private _valueSet As RoundingNumbersValueSet

    ''' <summary>
    ''' Space between the number and its answer.
    ''' </summary>
    Private Const AnswerGap As Integer = 12

#End Region

#Region "Property Procedures"

    Friend Property ValueSet() As RoundingNumbersValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal Value As RoundingNumbersValueSet)
            _valueSet = Value
        End Set
    End Property

#End Region

#Region "Constructor"

    Public Sub New(ByVal valueSet As RoundingNumbersValueSet)
        MyBase.New()
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region "Public Functions and Subs"

    ''' <summary>
    ''' One right-aligned label per entry in Digits, in the same order, then the answer.
    ''' RefreshStructureFormat matches labels to digits by position, so this must run after the
    ''' digits are rebuilt.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Labels.Clear()
        Lines.Clear()

        Dim lbl As XLabel

        For i As Integer = 0 To ValueSet.DigitizedNumber.Digits.Count - 1
            lbl = New XLabel()
            lbl.Alignment = StringAlignment.Far
            Labels.Add(lbl, "digit")
        Next

        lbl = New XLabel()
        lbl.Alignment = StringAlignment.Near
        Labels.Add(lbl, "answer")

        Lines.Add(New XLine(), "answerLine")
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim i As Integer

        For Each lbl As XLabel In Labels
            Select Case lbl.Key
                Case "digit"
                    lbl.Text = ValueSet.DigitizedNumber.Digits.Item(i).StringValue
                    lbl.Font = font
                    If ValueSet.DigitizedNumber.Digits.Item(i).Selected Then
                        lbl.ChangeFontToUnderlineStyle()
                    End If
                    i += 1
                    lbl.CalculateDimensions()
                    lbl.Color = color
                Case "answer"
                    lbl.Text = ValueSet.Solution
                    lbl.Font = font
                    ' The key colour lets ApplyKeyColorChange show or hide the answer on its own.
                    lbl.Color = keyColor
                    lbl.CalculateDimensions()
            End Select
        Next

        For Each line As XLine In Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        Dim tempInnerWidth As Integer = 0

        ' Digits are measured exactly and packed with no gap; the answer follows after AnswerGap.
        For Each lbl As XLabel In Labels
            If lbl.Key = "digit" Then
                lbl.Width = Utilities.GetStringWidthExact(lbl.Text, lbl.Font)
                tempInnerWidth += lbl.Width
            End If
        Next
        tempInnerWidth += AnswerGap + Labels.Item("answer").Width

        InnerWidth = tempInnerWidth
        OuterWidth = tempInnerWidth + ExerciseNumberingAreaWidth
        ' Every label sits on one row, so the answer label's height serves as the row height.
        InnerHeight = Labels.Item("answer").Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth + 6

        For Each lbl As XLabel In Labels
            If lbl.Key = "digit" Then
                lbl.Left = currentLeft
                currentLeft += lbl.Width
            End If
        Next

        Labels.Item("answer").Left = currentLeft + AnswerGap

        ' The answer line runs from the answer label to the right edge of the column.
        Lines.Item("answerLine").X1 = Labels.Item("answer").Left
        Lines.Item("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each lbl As XLabel In Labels
            lbl.Top = Me.Top
        Next

        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Lines.Item("answerLine").Y1
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Labels.Item("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Edits the number in the place-value number editor. The round-to place stays; the
    ''' underline and the answer follow the new number.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim editForm As PlaceValueEditor = New PlaceValueEditor()

        editForm.GroupBox1.Text = ExerciseNumber.Text
        editForm.TextBox1.Text = ValueSet.DecimalValue.ToString(Globalization.CultureInfo.CurrentCulture)

        ' The editor only closes with OK when the text parses in the current culture.
        If editForm.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso editForm.TextBox1.Text <> String.Empty Then
            ValueSet.SetValue(Decimal.Parse(editForm.TextBox1.Text, Globalization.CultureInfo.CurrentCulture))
            Me.CreateStructure()
            Return True
        End If
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Solution
    End Function

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        ' The set saves the value sets; the exercise itself holds nothing to save.
        Return writer
    End Function

    Public Overrides Function Clone() As Object
        Dim clonedExercise As RoundingNumbersExercise = CType(Me.MemberwiseClone(), RoundingNumbersExercise)
        clonedExercise.ValueSet = CType(Me.ValueSet.Clone(), RoundingNumbersValueSet)
        clonedExercise = CType(Me.Clone(clonedExercise), RoundingNumbersExercise)
        Return clonedExercise
    End Function

#End Region

End Class
