' Lays out and draws one percent-of-a-number exercise as a single row of five labels: percent,
' operator, number, equals sign and solution. CreateStructure must run first to build the keyed
' labels. RefreshStructureFormat then fills their text from the value set, applies font and
' colours and measures each label. CalculateDimensions and the SetLocation methods then place the
' labels left to right with a gap of 2 between them. The value set's HiddenValue picks which label
' Draw renders through DrawHiddenValue. Edit opens PercentAdvancedEditor, writes the entered
' values back and works out the solution again.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio.Items
Imports Imp = ZallaLor.MathResourceStudio.Components

Public Class PercentAdvancedExercise
    Inherits Exercise

    ''' <summary>
    ''' The order in which labels are added sets their left-to-right order in SetLocationLeft and
    ''' Draw, and they are looked up by key everywhere else.
    ''' </summary>
    Private _labels As New Imp.XLabelCollection
    ''' <summary>
    ''' The constructor replaces this initial instance with the value set it is given.
    ''' </summary>
    Private _valueSet As New PercentAdvancedValueSet
    ''' <summary>
    ''' Holds the last font colour applied, which Draw passes to DrawHiddenValue.
    ''' </summary>
    Private m_lineColor As Color

    Public Sub New(ByVal valueSet As PercentAdvancedValueSet)
        _valueSet = valueSet
    End Sub

    Public Function AcquireHiddenValue() As Integer
        Return _valueSet.HiddenValue
    End Function

    Public Overrides Sub CreateStructure()
        ' Clearing first means a second call rebuilds the five labels instead of adding keys that
        ' are already there.
        _labels.Clear()

        Dim lb As Imp.XLabel
        lb = New Imp.XLabel
        lb.Alignment = StringAlignment.Far
        _labels.Add(lb, "percent")

        lb = New Imp.XLabel
        lb.Alignment = StringAlignment.Far
        _labels.Add(lb, "operand")

        lb = New Imp.XLabel
        lb.Alignment = StringAlignment.Far
        _labels.Add(lb, "number")

        lb = New Imp.XLabel
        lb.Alignment = StringAlignment.Far
        _labels.Add(lb, "equals")

        lb = New Imp.XLabel
        lb.Alignment = StringAlignment.Far
        _labels.Add(lb, "solution")
    End Sub

    ' formats the components of the exercise -- this can be done in publisher
    ' or when the underlying font changes
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, _
      ByVal keyColor As Color)

        m_lineColor = color

        For Each lb As Imp.XLabel In _labels
            Select Case lb.Key
                Case "percent"
                    lb.Text = _valueSet.AcquireFormattedPercent
                Case "operand"
                    ' A non-blank MultiplicationOfFormat setting takes the place of the resource
                    ' symbol for the operator label.
                    If ApplicationSettings.MultiplicationOfFormat.Trim <> String.Empty Then
                        lb.Text = ApplicationSettings.MultiplicationOfFormat
                    Else
                        lb.Text = My.Resources.SymbolOf
                    End If
                Case "number"
                    lb.Text = _valueSet.AcquireFormattedNumericValue
                Case "equals"
                    lb.Text = My.Resources.SymbolEquivalent
                Case "solution"
                    lb.Text = _valueSet.AcquireFormattedSolution
            End Select

            lb.Font = font
            lb.Color = color
            lb.KeyColor = keyColor

            ' Each label is measured here, so after a text or font change this must run before
            ' CalculateDimensions or SetLocationLeft can use correct widths.
            lb.CalculateDimensions()
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim x As Integer = 0
        Dim w As Integer = 0

        ' Every label adds its width plus a gap of 2; for example, widths 30, 10, 40, 10 and 50
        ' give an InnerWidth of 150.
        For x = 0 To _labels.Count - 1
            w += _labels(x).Width
            w += 2
        Next
        Me.InnerWidth = w

        ' calculate outer width
        Me.OuterWidth = w + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the solution label sets the row height; every label gets the same font in
        ' RefreshStructureFormat.
        Me.InnerHeight = _labels("solution").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function

    Public Function AcquirePercentLabelWidth() As Integer
        Return _labels("percent").Width
    End Function

    Public Function AcquireNumberLabelWidth() As Integer
        Return _labels("number").Width
    End Function

    ''' <summary>
    ''' Changing a width here affects InnerWidth and label positions only after CalculateDimensions
    ''' and SetLocationLeft run again.
    ''' </summary>
    Public Sub SetAnswerLabelWidth(ByVal width As Integer)
        _labels("solution").Width = width
    End Sub

    Public Sub SetPercentLabelWidth(ByVal width As Integer)
        _labels("percent").Width = width
    End Sub

    Public Sub SetNumberLabelWidth(ByVal width As Integer)
        _labels("number").Width = width
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' put the lables
        Dim cpLeft As Integer
        Dim lb As Imp.XLabel

        ' For example, with left 100, a numbering width of 20 and a percent width of 30, the
        ' percent label sits at 120 and the operator label at 152.
        cpLeft = left + Me.ExerciseNumberingAreaWidth
        For Each lb In _labels
            lb.Left = cpLeft
            cpLeft += lb.Width + 2
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Dim lb As Imp.XLabel
        For Each lb In _labels
            ' Every label shares the exercise's top edge, so the row stays on a single line.
            lb.Top = Me.Top
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Dim lb As Imp.XLabel
        For Each lb In _labels
            lb.KeyColor = keyColor
        Next
    End Sub

    Public Overrides Function Edit() As Boolean
        Using edt As New PercentAdvancedEditor

        ' set up the attributes
        edt.GroupBox1.Text = Me.ExerciseNumber.Text
        ' The Decimal values become text through the language's implicit conversion, in the
        ' current culture.
        edt.TextBox1.Text = _valueSet.Percent
        edt.TextBox2.Text = _valueSet.Number

        Dim result As DialogResult = edt.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then
            ' An empty percent box leaves the value set as it was and reports no change.
            If edt.TextBox1.Text = String.Empty Then
                Return False
            End If

            ' update the values
            _valueSet.Percent = CDec(edt.TextBox1.Text)
            _valueSet.Number = CDec(edt.TextBox2.Text)

            ' The labels keep their old text until RefreshStructureFormat runs again.
            _valueSet.CalculateSolution()

            Return True
        End If
        Return False
        End Using
    End Function


    Public Overrides Function AcquireFormattedSolution() As String
        ' HiddenValue 0 means percent, 1 means number and 2 means solution; any other value gives
        ' an empty string.
        Select Case _valueSet.HiddenValue
            Case 0
                Return _valueSet.AcquireFormattedPercent
            Case 1
                Return _valueSet.AcquireFormattedNumericValue
            Case 2
                Return _valueSet.AcquireFormattedSolution
            Case Else
                Return String.Empty
        End Select
    End Function


    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        m_lineColor = newColor
        Dim lb As Imp.XLabel
        For Each lb In _labels
            lb.Color = newColor
        Next
    End Sub


    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Dim lb As Imp.XLabel
        For Each lb In _labels
            lb.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Dim lb As Imp.XLabel
        For Each lb In _labels
            lb.Top += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone would leave the copy sharing the value set, the label collection and the
        ' numbering label, so each of these references is replaced with a clone.
        Dim copy As PercentAdvancedExercise = CType(Me.MemberwiseClone, PercentAdvancedExercise)
        copy._valueSet = CType(Me._valueSet.Clone, PercentAdvancedValueSet)
        copy._labels = CType(Me._labels.Clone, Imp.XLabelCollection)
        copy.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Imp.XLabel)
        Return copy
    End Function

    ' draw the problem
    Public Overrides Sub Draw(ByVal graphics As Drawing.Graphics, _
      ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
      ByVal zoom As Single, ByVal stringFormat As StringFormat, _
      ByVal drawKey As Boolean)

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        ' get the hidden value
        Dim hidden As String = String.Empty
        ' If HiddenValue is outside 0 to 2, hidden stays empty, no label key matches it, and every
        ' label draws normally.
        Select Case _valueSet.HiddenValue
            Case 0
                hidden = "percent"
            Case 1
                hidden = "number"
            Case 2
                hidden = "solution"
        End Select

        Dim lb As Imp.XLabel
        For Each lb In _labels
            If lb.Key = hidden Then
                lb.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, _
                  stringFormat, _valueSet.HiddenValueStyle, drawKey, m_lineColor)
            Else
                lb.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
