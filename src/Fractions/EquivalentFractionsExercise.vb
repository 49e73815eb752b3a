' Lays out and draws a single row of equivalent fractions separated by equivalence symbols, using
' the values in an EquivalentFractionsValueSet. CreateStructure builds the display fractions and
' symbol labels and fills them from the value set, and RefreshStructureFormat applies fonts,
' colors and hidden parts. CalculateDimensions measures the children before sizing the exercise,
' and SetLocationLeft and SetLocationTop then place them left to right. Display fractions and
' labels are matched by index to ValueSet.Fractions, so label i sits between fractions i and i+1.
' Edit regenerates the values from a new base fraction and refills the existing display without
' rebuilding it.
Namespace Fractions
Public Class EquivalentFractionsExercise : Inherits ZallaLor.MathResourceStudio.Items.Exercise

    ''' <summary>
    ''' Holds one symbol label for each gap between adjacent fractions, so after CreateStructure it
    ''' has one fewer item than DisplayFractions; index i is the label after fraction i.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    ''' <summary>
    ''' Display counterparts of ValueSet.Fractions, matched by index; the update and layout loops
    ''' rely on the two lists staying the same length.
    ''' </summary>
    Private DisplayFractions As New MyCollections.TCollection(Of Components.XFraction)

    ''' <summary>
    ''' Starts as an empty value set, but the constructor replaces it with the supplied one.
    ''' </summary>
    Friend Property ValueSet() As EquivalentFractionsValueSet = New EquivalentFractionsValueSet
    '----------------------------------------------------------------------------------------
    Public Sub New(ByVal valueSet As EquivalentFractionsValueSet)
        Me.ValueSet = valueSet
    End Sub
    '----------------------------------------------------------------------------------------  
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        DisplayFractions.Clear()
        For i As Integer = 0 To ValueSet.Fractions.Count - 1
            Dim fraction As New Components.XFraction
            DisplayFractions.Add(fraction)
            ' A label is added only between fractions, so n fractions get n - 1 labels; for three
            ' fractions that is labels 0 and 1.
            If i < ValueSet.Fractions.Count - 1 Then
                Dim label As New Components.XLabel
                _labels.Add(label)
            End If
        Next
        UpdateValues(ValueSet)
    End Sub
    '----------------------------------------------------------------------------------------
    Public Sub UpdateValues(ByVal valueSet As EquivalentFractionsValueSet)
        ' Reads the supplied set rather than the stored ValueSet and indexes DisplayFractions by
        ' the same position, so DisplayFractions must already hold at least
        ' valueSet.Fractions.Count items.
        For i As Integer = 0 To valueSet.Fractions.Count - 1
            Dim eqFraction As Fraction = valueSet.Fractions.Item(i)
            Dim numerator As Integer = eqFraction.Numerator
            Dim denominator As Integer = eqFraction.Denominator
            Dim wholeNumber As Integer = eqFraction.WholeNumber
            DisplayFractions.Item(i).SetValues(numerator, denominator, wholeNumber)
        Next
    End Sub
    '----------------------------------------------------------------------------------------
    Public Sub RefreshStructureFormat(ByVal font As Font,
                                      ByVal reducedFont As Font,
                                      ByVal color As Color,
                                      ByVal keyColor As Color)
        ' Fonts and colors go to every fraction before the hide flags are copied, so each
        ' fraction's hidden parts follow the current value set.
        For Each displayFraction As Components.XFraction In DisplayFractions
            displayFraction.Update(font, reducedFont, color, keyColor)
        Next
        For i As Integer = 0 To ValueSet.Fractions.Count - 1
            DisplayFractions.Item(i).HideDenominator = ValueSet.Fractions.Item(i).HiddenDenominator
            DisplayFractions.Item(i).HideNumerator = ValueSet.Fractions.Item(i).HiddenNumerator
        Next
        For Each label As Components.XLabel In _labels
            label.Text = My.Resources.SymbolEquivalent
            label.Font = font
            label.Alignment = StringAlignment.Center
            label.Color = color
        Next
    End Sub
    '----------------------------------------------------------------------------------------
    Public Overrides Sub CalculateDimensions()
        ' Children are measured first because the width and height steps below read their Width
        ' and Height.
        For Each displayFraction As Components.XFraction In DisplayFractions
            displayFraction.CalculateDimensions()
        Next
        For Each label As Components.XLabel In _labels
            label.CalculateDimensions()
        Next
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub CalculateInnerWidthHorizontal()
        ' Width is 2 plus the sum of (2 + fraction width) plus the sum of (2 + label width); three
        ' fractions 20 wide with labels 10 wide give 2 + 66 + 24 = 92.
        Dim totalWidth As Integer
        'add horizontal space before first fraction
        totalWidth += 2

        For i As Integer = 0 To DisplayFractions.Count - 1
            'add horizontal space before fraction
            totalWidth += 2
            'add fraction width
            totalWidth += DisplayFractions.Item(i).Width
            'adjust for inter symbol spacing
            If i < DisplayFractions.Count - 1 Then
                totalWidth += 2                         'space before symbol
                totalWidth += _labels.Item(i).Width     'symbol width
            End If
        Next

        Me.InnerWidth = totalWidth
        ' The outer width adds the area reserved for the exercise number to the left of the
        ' fractions.
        Me.OuterWidth = totalWidth + Me.ExerciseNumberingAreaWidth
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes from the first fraction only, so at least one fraction must exist;
        ' SetLocationTop centers the labels within this height.
        Me.InnerHeight = DisplayFractions.Item(0).Height
    End Sub
    '----------------------------------------------------------------------------------------
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer) 'left is relative to the column 
        MyBase.SetLocationLeft(left, columnWidth)
        ' Positions advance left to right: with left 0 and a numbering width of 30, the first
        ' fraction starts at 34; if it is 20 wide, the label starts at 56, and with a 10-wide
        ' label the next fraction starts at 66.
        Dim location As Integer = left 'exercise start, references the left edge of the exercise

        'move to end of exercise number placeholder
        location += Me.ExerciseNumberingAreaWidth + 4 'space between exercise number border and first fraction

        For i As Integer = 0 To DisplayFractions.Count - 1
            'set fraction left
            DisplayFractions.Item(i).SetHorizontalLeft(location)         'exercise location
            'increment location to account for fraction and space between fraction and impending fraction
            location += DisplayFractions.Item(i).Width + 2
            'set symbol left and increment location
            If i < DisplayFractions.Count - 1 Then
                _labels.Item(i).Left = location
                location += _labels.Item(i).Width
            End If
        Next
    End Sub
    '----------------------------------------------------------------------------------------
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For i As Integer = 0 To DisplayFractions.Count - 1
            DisplayFractions.Item(i).SetLocationTop(top)
            If i < DisplayFractions.Count - 1 Then
                ' Centers the symbol on the preceding fraction using integer division: top 100,
                ' fraction height 40 and label height 14 give 100 + 20 - 7 = 113.
                Dim labelTop As Integer = top + DisplayFractions.Item(i).Height \ 2 - _labels.Item(i).Height \ 2
                _labels.Item(i).Top = labelTop
            End If
        Next
    End Sub
    '----------------------------------------------------------------------------------------
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Shifting every child by the same amount keeps the arrangement set by SetLocationLeft
        ' intact.
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each displayFraction As Components.XFraction In DisplayFractions
            displayFraction.AdjustLocationLeft(leftAdjustment)
        Next
        For Each Label As Components.XLabel In _labels
            Label.Left += leftAdjustment
        Next
    End Sub
    '----------------------------------------------------------------------------------------
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each displayFraction As Components.XFraction In DisplayFractions
            displayFraction.AdjustLocationTop(topAdjustment)
        Next
        For Each Label As Components.XLabel In _labels
            Label.Top += topAdjustment
        Next
    End Sub
    '----------------------------------------------------------------------------------------
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        ' Fractions and labels take the exercise's current Color property.
        For Each displayFraction As Components.XFraction In DisplayFractions
            displayFraction.SetColor(Me.Color)
        Next
        For Each Label As Components.XLabel In _labels
            Label.Color = Me.Color
        Next
    End Sub
    '----------------------------------------------------------------------------------------
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the fractions receive the key color; the symbol labels are left unchanged.
        For Each displayFraction As Components.XFraction In DisplayFractions
            displayFraction.KeyColor = keyColor
        Next
    End Sub
    '----------------------------------------------------------------------------------------
    Public Overrides Sub Draw(ByVal graphics As Graphics,
                               ByVal offsetLeft As Integer,
                               ByVal offsetTop As Integer,
                               ByVal zoom As Single,
                               ByVal stringFormat As StringFormat,
                               ByVal drawKey As Boolean)

        ' The exercise number is drawn first, then the fractions, then the symbols; only the
        ' fractions receive drawKey.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        For Each displayFraction As Components.XFraction In DisplayFractions
            displayFraction.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Next
        For Each Label As Components.XLabel In _labels
            Label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Next
    End Sub
    '----------------------------------------------------------------------------------------
    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.AcquireFormattedSolution
    End Function
    '----------------------------------------------------------------------------------------
    Public Overrides Function Edit() As Boolean
        Using editor As New EquivalentFractionsEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        ' The editor is given only the current base fraction, and the equivalents are regenerated
        ' from whatever base comes back.
        editor.Setup(ValueSet.BaseFraction)
        Dim result As DialogResult = editor.ShowDialog
        If result = DialogResult.OK Then
            ValueSet.BaseFraction = editor.AcquireEditedValues()
            ' On OK, the equivalents get new random multipliers and new hidden parts, and then the
            ' existing display fractions are refilled; no rebuild is done because
            ' NumberOfEquivalents is not changed here.
            ValueSet.AddEquivalents()
            ValueSet.SetHiddenValues()
            UpdateValues(ValueSet)
            CalculateSolution()
            ' Returns True only when the dialog closes with OK; otherwise the function ends with
            ' its default value of False.
            Return True
        End If
        End Using
    End Function
    '----------------------------------------------------------------------------------------
    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves ValueSet shared between the original and the copy; only the
        ' display parts are duplicated below, so each copy can be laid out and drawn on its own.
        Dim ex As EquivalentFractionsExercise = CType(Me.MemberwiseClone(), EquivalentFractionsExercise)

        Dim clonedFractions As New MyCollections.TCollection(Of Components.XFraction)
        For Each displayFraction As Components.XFraction In Me.DisplayFractions
            clonedFractions.Add(CType(displayFraction.Clone(), Components.XFraction))
        Next
        ex.DisplayFractions = clonedFractions
        ex._labels = CType(Me._labels.Clone(), Components.XLabelCollection)
        ex.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), Components.XLabel)
        Return ex
    End Function
    '----------------------------------------------------------------------------------------
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
End Namespace
