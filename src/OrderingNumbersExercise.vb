' Lays out an ordering exercise as two right-aligned columns: the given numbers, and an answer key
' built from the value set's OrderedNumbers. Both columns share one label collection and differ
' only by the keys "unordered" and "ordered", with each column kept in list order. Calls run in
' sequence: CreateStructure makes one label per number, RefreshStructureFormat sets text and
' measures the labels, and CalculateDimensions derives the widths and size. Only then can
' SetLocationLeft and SetLocationTop place the labels. Edit changes the numbers, and the label
' counts follow them only after CreateStructure runs again.
Imports System.Xml
Imports System.Drawing
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math.Utilities

Public Class OrderingNumbersExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Width of the widest key label. CalculateInnerWidth sets it and SetLocationLeft reads it.
    ''' </summary>
    Private _orderedColumnWidth As Integer
    Private _labels As New XLabelCollection
    Private _valueSet As New OrderingNumbersValueSet

    Public Sub New(ByVal valueSet As OrderingNumbersValueSet)
        _valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Clearing first makes repeated calls rebuild the labels instead of appending to them. All
    ''' given-number labels are added before any key label.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Dim newXLabel As XLabel
        Dim index As Integer

        _labels.Clear()

        For index = 0 To _valueSet.Numbers.Count - 1
            newXLabel = New XLabel With {.Alignment = StringAlignment.Far}
            _labels.Add(newXLabel, "unordered")
        Next index

        For index = 0 To _valueSet.OrderedNumbers.Count - 1
            newXLabel = New XLabel With {.Alignment = StringAlignment.Far}
            _labels.Add(newXLabel, "ordered")
        Next index
    End Sub

    ''' <summary>
    ''' The nth label of each key shows the nth list item, found by counting labels in collection
    ''' order, so each list needs exactly one label from CreateStructure. Outside Mixed grouping,
    ''' FormatNumber pads to DecimalPlaces with a leading zero: 0.5 at two places shows as 0.50
    ''' where the period is the separator.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim index As Integer
        For Each unordered As XLabel In _labels
            If unordered.Key = "unordered" Then
                If _valueSet.Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
                    unordered.Text = NumberToCurrentCultureFormat(_valueSet.Numbers(index))
                Else
                    unordered.Text = FormatNumber(_valueSet.Numbers(index), _valueSet.DecimalPlaces, True)
                End If
                unordered.Font = font
                unordered.Color = color
                unordered.CalculateDimensions()
                index += 1
            End If
        Next unordered

        index = 0
        For Each ordered As XLabel In _labels
            If ordered.Key = "ordered" Then
                If _valueSet.Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
                    ordered.Text = NumberToCurrentCultureFormat(_valueSet.OrderedNumbers(index))
                Else
                    ordered.Text = FormatNumber(_valueSet.OrderedNumbers(index), _valueSet.DecimalPlaces, True)
                End If
                ordered.Font = font
                ordered.Color = keyColor
                ordered.CalculateDimensions()
                index += 1
            End If
        Next ordered
    End Sub

    ''' <summary>
    ''' Reads the measured label sizes, so RefreshStructureFormat must run first.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        Dim index As Integer
        Dim maxWidth As Integer
        Dim maxOrderedWidth As Integer

        For Each unordered As XLabel In _labels
            If unordered.Key = "unordered" Then
                If index = 0 Then
                    maxOrderedWidth = unordered.Width
                Else
                    If unordered.Width > maxOrderedWidth Then maxOrderedWidth = unordered.Width
                End If
                index += 1
            End If
        Next unordered

        ' index carries over from the first loop, so maxWidth starts at 0 instead of at the first
        ' key width. For widths of zero or more, the maximum comes out the same.
        For Each ordered As XLabel In _labels
            If ordered.Key = "ordered" Then
                If index = 0 Then
                    maxWidth = ordered.Width
                Else
                    If ordered.Width > maxWidth Then maxWidth = ordered.Width
                End If
                index += 1
            End If
        Next ordered

        _orderedColumnWidth = maxWidth
        ' The columns sit 2 apart. Given widths 30, 45 and 20 with a key width of 38 give
        ' InnerWidth 45 + 2 + 38 = 85, and OuterWidth adds the numbering area.
        InnerWidth = maxOrderedWidth + 2 + maxWidth
        OuterWidth = maxOrderedWidth + 2 + maxWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        Dim index As Integer
        Dim intHeight As Integer

        ' index stays 0, so each given number adds the height of _labels(0). With that label 15
        ' high, four numbers give 60.
        For Each item As XLabel In _labels
            If item.Key = "unordered" Then
                intHeight += _labels(index).Height
            End If
        Next

        InnerHeight = intHeight
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
    End Function

    ''' <summary>
    ''' Right edges line up per column. For left 100, numbering area 20, InnerWidth 72 and first
    ''' column width 40, a 25-wide number starts at 135 and ends at 160; the key column ends at 192.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        For Each unordered As XLabel In _labels
            If unordered.Key = "unordered" Then
                unordered.Left = left + ExerciseNumberingAreaWidth + InnerWidth - _orderedColumnWidth - 2 - unordered.Width
            End If
        Next unordered

        For Each ordered As XLabel In _labels
            If ordered.Key = "ordered" Then
                ordered.Left = left + ExerciseNumberingAreaWidth + InnerWidth - ordered.Width
            End If
        Next ordered
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        ' Both columns start at top and stack by their own label heights, so rows line up as long
        ' as paired labels are equally high.
        Dim currentTop As Integer = top
        For Each item As XLabel In _labels
            If item.Key = "unordered" Then
                item.Top = currentTop
                currentTop += item.Height
            End If
        Next

        currentTop = top
        For Each item As XLabel In _labels
            If item.Key = "ordered" Then
                item.Top = currentTop
                currentTop += item.Height
            End If
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        For Each item As XLabel In _labels
            If item.Key = "ordered" Then
                item.KeyColor = keyColor
            End If
        Next item
    End Sub

    Public Overrides Function Edit() As Boolean
        ' Boxes are filled in list order, and the remaining boxes keep the editor's own state.
        ' CStr writes and CDec reads under the current culture, so the values round-trip.
        Using editor As New OrderingNumbersEditor
        Dim result As DialogResult
        Dim index As Integer
        Dim numeric As Decimal

        editor.GroupBox1.Text = ExerciseNumber.Text
        For index = 0 To _valueSet.Numbers.Count - 1
            editor.TextBoxArray(index).Text = CStr(_valueSet.Numbers(index))
            editor.TextBoxArray(index).Enabled = True
        Next

        result = editor.ShowDialog()

        ' Any other result leaves the numbers alone, and the function returns False, its default,
        ' after Using disposes the editor.
        If result = Windows.Forms.DialogResult.OK Then
            _valueSet.Numbers.Clear()
            ' Each non-empty box is read back in order and empty boxes are dropped, so clearing a
            ' box shortens Numbers. The labels are not rebuilt here.
            For index = 0 To editor.TextBoxArray.Length - 1
                If editor.TextBoxArray(index).Text <> String.Empty Then
                    numeric = CDec(editor.TextBoxArray(index).Text)
                    _valueSet.Numbers.Add(numeric)
                End If
            Next

            ' Called after Numbers is refilled so that it sees the edited values.
            _valueSet.CalculateSolution()
            Return True
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each item As XLabel In _labels
            If item.Key = "unordered" Then
                item.Color = newColor
            End If
        Next item
    End Sub

    ''' <summary>
    ''' Shifts both columns by the same offset without another SetLocationLeft pass.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each item As XLabel In _labels
            item.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each item As XLabel In _labels
            item.Top += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        Dim newExercise As OrderingNumbersExercise

        ' MemberwiseClone copies references, so the value set, the labels and the number label are
        ' swapped for their own clones to keep the copy from sharing them with this exercise.
        newExercise = DirectCast(MemberwiseClone(), OrderingNumbersExercise)
        newExercise._valueSet = DirectCast(_valueSet.Clone, OrderingNumbersValueSet)
        newExercise._labels = DirectCast(_labels.Clone, XLabelCollection)
        newExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)

        Return newExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                              ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        ' The exercise number and the given values always draw. Key labels draw only when drawKey
        ' is set.
        For Each label As XLabel In _labels
            If label.Key = "ordered" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

    End Function
End Class
