' Lays out and draws one shopping word problem as an exercise: a "solution" label comes first,
' followed by a "problem" label, with an answer line under the solution. CreateStructure must run
' first, because the other members look labels up by the keys "solution" and "problem".
' RefreshStructureFormat then fills in the text and fonts, CalculateDimensions sizes the labels,
' and SetLocationLeft and SetLocationTop place the labels and line, after which the Adjust methods
' shift them. Draw shows the solution label only when drawKey is true.
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components
Imports System.Drawing.Drawing2D
Imports System.Drawing.Font
Imports System.Drawing
Imports System.Drawing.Printing


Namespace Money
Public Class ShoppingProblemsExercise
    Inherits Exercise
    ''' <summary>
    ''' The labels are keyed "solution" and "problem", and both entries exist only after
    ''' CreateStructure has run.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _answerLine As New XLine
    Private _valueSet As New ShoppingProblemsValueSet

    ''' <summary>
    ''' The value set passed in replaces the one made by the field initializer, and the object is
    ''' stored as given rather than copied.
    ''' </summary>
    Public Sub New(ByVal valueSet As ShoppingProblemsValueSet)
        _valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        ' add a key label to the exercise, then one for the problem so that the keycolor will be applied
        ' to the key label.
        _labels.Clear()

        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "solution")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "problem")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        'if font is nothing, create a defailt font
        If font Is Nothing Then
            font = GetFullStyleSansSerifFont(12)
        End If

        Me.Color = color
        ' Text is copied from the value set on each refresh, so later changes to the value set
        ' only show after this method runs again.
        _labels("solution").Text = _valueSet.ProblemSolution
        _labels("problem").Text = _valueSet.ProblemText

        'apply the default font and recalculate dimensions
        For Each label As XLabel In _labels
            label.Font = font
            ' Sizes are measured with the new font here, before CalculateDimensions fixes the
            ' problem label's width.
            label.CalculateDimensions()
            label.Color = color
        Next

        ' This must follow the loop, because the loop paints every label with the plain color and
        ' would otherwise overwrite the key color.
        _labels("solution").Color = keyColor
        _answerLine.Color = color

    End Sub

    Function CalculateNumberOfLines() As Integer
        ' One text line is taken as the solution label's height plus one. Integer division drops
        ' partial lines, so a problem height of 50 with a solution height of 15 gives 50 \ 16 = 3.
        Dim lineHeight As Integer = _labels("solution").Height + 1

        Return _labels("problem").Height \ lineHeight
    End Function

    Public Sub CalculateDimensions(ByVal expandedWidth As Integer)
        'define the width of the problem label, its height will be calculated
        _labels("problem").Width = expandedWidth
        _labels("problem").CalculateHeight()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    ''' <summary>
    ''' Each label adds its width plus 2. Widths of 40 and 300 give an inner width of 344, and the
    ''' outer width adds the numbering area on top.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        'calculate then set the inner and outer widths
        Dim calculatedWidth As Integer

        For Each label As XLabel In _labels
            calculatedWidth += label.Width
            calculatedWidth += 2
        Next

        InnerWidth = calculatedWidth
        OuterWidth = calculatedWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the problem label sets the height, so the solution label's height is not counted.
        InnerHeight = _labels("problem").Height
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' base class handles numbering location
        MyBase.SetLocationLeft(left, columnWidth)
        ' The labels start just right of the numbering area set by the base class.
        Dim labelLeft As Integer = left + ExerciseNumberingAreaWidth

        _labels("solution").Left = labelLeft

        ' The problem label starts AnswerLineWidth + 4 past the solution label. For example, left
        ' 10, numbering width 30 and AnswerLineWidth 60 give the solution at 40 and the problem at
        ' 104.
        labelLeft += (AnswerLineWidth + 4)
        _labels("problem").Left = labelLeft

        _answerLine.X1 = _labels("solution").Left
        _answerLine.X2 = _labels("solution").Left + AnswerLineWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each label As XLabel In _labels
            label.Top = Me.Top
        Next

        ' The line lies flat along the solution label's bottom edge, so label heights must be
        ' computed before this runs.
        _answerLine.Y1 = _labels("solution").Top + _labels("solution").Height
        _answerLine.Y2 = _labels("solution").Top + _labels("solution").Height
    End Sub

    ' applies the specified key color to the adjusted exercise.
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the solution label changes, while the problem label and answer line keep the font
        ' color.
        _labels("solution").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' No value is assigned, so the function returns the default False.
        System.Windows.Forms.MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, GetMessageBoxOptions())
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.ProblemSolution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _answerLine.Visible = visible
    End Sub
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)

        For Each label As XLabel In _labels
            label.Color = newColor
        Next

        _answerLine.Color = newColor

    End Sub
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In _labels
            ' The labels and line move by the same amount as the numbering moved by the base
            ' class, which keeps their relative layout.
            label.Left += leftAdjustment
        Next

        _answerLine.X1 += leftAdjustment
        _answerLine.X2 += leftAdjustment

    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next

        _answerLine.Y1 += topAdjustment
        _answerLine.Y2 += topAdjustment

    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so each mutable member is cloned separately;
        ' otherwise moving the copy would also move the original.
        Dim e As ShoppingProblemsExercise = DirectCast(Me.MemberwiseClone, ShoppingProblemsExercise)
        e._valueSet = DirectCast(_valueSet.Clone, ShoppingProblemsValueSet)
        e._labels = DirectCast(_labels.Clone, XLabelCollection)
        e._answerLine = DirectCast(_answerLine.Clone, XLine)
        e.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
        Return e
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ' draw the exercise number label
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        For Each label As XLabel In _labels
            ' only draw the answer if needed
            If label.Key = "solution" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next

        ' The answer line is drawn whenever it is visible, whatever the value of drawKey.
        If _answerLine.Visible Then
            _answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
