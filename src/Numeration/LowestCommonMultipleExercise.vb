' Lays out and draws a lowest-common-multiple exercise: two given numbers right-aligned in a
' column, the multiples of each number beside them, and the LCM as the answer.
' LowestCommonMultipleValueSet holds the two numbers, finds their LCM by searching multiples,
' builds the comma-separated multiples strings, and reads and writes the numbers as XML.
' LowestCommonMultipleExercise keeps named labels and lines, fills them from the value set,
' measures them and then positions them. CreateStructure, RefreshStructureFormat,
' CalculateDimensions and the SetLocation methods must run in that order, because each one uses
' what the previous one produced.
Imports System.Drawing
Imports System.Text
Imports System.Globalization
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components
Imports System.Xml
Imports System.Xml.XPath

Namespace Numeration
    Public Class LowestCommonMultipleExercise
        Inherits Exercise

#Region " Declarations "

        ''' <summary>
        ''' CreateStructure fills these collections. Labels use the keys value1, value2, multiples1,
        ''' multiples2 and solution, and lines use multiples1, multiples2 and solution; every keyed
        ''' lookup below relies on those keys being present.
        ''' </summary>
        Private _labels As New XLabelCollection
        Private _lines As New XLineCollection
        ''' <summary>
        ''' The constructor replaces this instance, so it only exists until the constructor body
        ''' runs.
        ''' </summary>
        Private _valueSet As New LowestCommonMultipleValueSet

        ' Dimensional parameters
        Private _maxValuesWidth As Integer
        ''' <summary>
        ''' CalculateInnerWidthHorizontal caches these widths, and SetLocationLeft reuses them for
        ''' column positions and underline lengths.
        ''' </summary>
        Private _maxMultiplesWidth As Integer
        Private _maxSolutionWidth As Integer

#End Region

#Region " Properties "

        ' Dimensional parameters
        Public Property MaxValuesWidth() As Integer
            Get
                Return _maxValuesWidth
            End Get
            Set(ByVal Value As Integer)
                _maxValuesWidth = Value
            End Set
        End Property

        Public Property MaxMultiplesWidth() As Integer
            Get
                Return _maxMultiplesWidth
            End Get
            Set(ByVal Value As Integer)
                _maxMultiplesWidth = Value
            End Set
        End Property

        Public Property MaxSolutionWidth() As Integer
            Get
                Return _maxSolutionWidth
            End Get
            Set(ByVal Value As Integer)
                _maxSolutionWidth = Value
            End Set
        End Property

#End Region '  Properties


#Region " Constructor "

        ''' <summary>
        ''' Stores the caller's instance rather than a copy, so later changes made through either
        ''' reference are seen by both.
        ''' </summary>
        Public Sub New(ByVal valueSet As LowestCommonMultipleValueSet)
            _valueSet = valueSet
        End Sub

#End Region


#Region " Methods "

#Region " Inherited stuff "

        ''' <summary>
        ''' Clearing first means a repeated call rebuilds the five labels and three lines instead of
        ''' adding duplicate keys. The value labels are Far-aligned so the two numbers line up on
        ''' their right edges, and the multiples labels are Near-aligned from a shared left edge.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            _labels.Clear()
            _lines.Clear()

            ' Multiples of larger number
            Dim label As XLabel
            label = New XLabel
            label.Alignment = StringAlignment.Far
            _labels.Add(label, "value1")

            label = New XLabel
            label.Alignment = StringAlignment.Far
            _labels.Add(label, "value2")

            label = New XLabel
            label.Alignment = StringAlignment.Near
            _labels.Add(label, "multiples1")

            label = New XLabel
            label.Alignment = StringAlignment.Near
            _labels.Add(label, "multiples2")

            label = New XLabel
            label.Alignment = StringAlignment.Far
            _labels.Add(label, "solution")

            ' One underline is created for each multiples row and one for the solution;
            ' SetLocationLeft and SetLocationTop set their coordinates later.
            Dim linex As New XLine
            _lines.Add(linex, "multiples1")
            linex = New XLine
            _lines.Add(linex, "multiples2")
            linex = New XLine
            _lines.Add(linex, "solution")
        End Sub

        ''' <summary>
        ''' Copies the numbers and the computed strings into the labels. The given numbers use the
        ''' normal colour, while the multiples and solution use keyColor because they form the
        ''' answer key. Lines always take the normal colour.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
            Dim xLine As XLine
            Dim xLabel As XLabel

            For Each xLabel In _labels
                Select Case xLabel.Key
                    Case "value1"
                        xLabel.Text = Utilities.NumberToCurrentCultureFormat(_valueSet.Value1)
                        xLabel.Font = font
                        xLabel.Color = color
                    Case "value2"
                        xLabel.Text = Utilities.NumberToCurrentCultureFormat(_valueSet.Value2)
                        xLabel.Font = font
                        xLabel.Color = color
                    Case "multiples1"
                        xLabel.Text = _valueSet.Multiples1
                        xLabel.Font = font
                        xLabel.Color = keyColor
                    Case "multiples2"
                        xLabel.Text = _valueSet.Multiples2
                        xLabel.Font = font
                        xLabel.Color = keyColor
                    Case "solution"
                        xLabel.Text = _valueSet.Solution
                        xLabel.Font = font
                        xLabel.Color = keyColor
                End Select
                ' Measuring happens after the text and font are set, and
                ' CalculateInnerWidthHorizontal reads the resulting widths.
                xLabel.CalculateDimensions()
            Next

            For Each xLine In _lines
                xLine.Color = color
            Next
        End Sub


        ''' <summary>
        ''' Depends on RefreshStructureFormat having measured the labels; otherwise the widths used
        ''' here are stale or zero.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' Example: value widths of 12 and 20, multiples widths of 60 and 45, and a solution width
        ''' of 25 give 4 + 20 + 15 + 60 + 15 + 25 = 139. The 4 is a left margin and each 15 is a gap
        ''' between columns, and SetLocationLeft repeats these same constants.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            ' Widths of numbers positioned on the right
            If _labels.Item("value1").Width > _labels.Item("value2").Width Then
                _maxValuesWidth = _labels.Item("value1").Width
            Else
                _maxValuesWidth = _labels.Item("value2").Width
            End If
            ' Widths of numbers positioned on the left
            If _labels.Item("multiples1").Width > _labels.Item("multiples2").Width Then
                _maxMultiplesWidth = _labels.Item("multiples1").Width
            Else
                _maxMultiplesWidth = _labels.Item("multiples2").Width
            End If

            _maxSolutionWidth = _labels.Item("solution").Width

            ' Total width is the sum of values plus the spaces separating them.
            Dim width As Integer = 4 + _maxValuesWidth + 15 + _maxMultiplesWidth + 15 + _maxSolutionWidth

            ' Outer width is the width of the exercise plus the exercise number area.
            InnerWidth = width
            OuterWidth = width + ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' The layout has two rows. Each multiples label shares a row with its value, and the
        ''' solution sits on the first row, so only the value heights are added.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            ' Height is equal to the sum of the two value labels
            InnerHeight = _labels.Item("value1").Height + _labels.Item("value2").Height
        End Sub


        ''' <summary>
        ''' Only the solution label's width is reported, not the multiples.
        ''' </summary>
        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return _labels.Item("solution").Width
        End Function


        ''' <summary>
        ''' Example: with left 0, a numbering width of 30 and _maxValuesWidth 20, alignmentLeft is
        ''' 54, so a value label 12 wide starts at 42 and ends on the shared right edge. The
        ''' multiples then start at 69, and with _maxMultiplesWidth 60 the solution starts at 144.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            ' Set the left of all the objects
            Dim alignmentLeft As Integer = left + ExerciseNumberingAreaWidth + 4 + _maxValuesWidth

            _labels.Item("value1").Left = alignmentLeft - _labels.Item("value1").Width
            _labels.Item("value2").Left = alignmentLeft - _labels.Item("value2").Width

            alignmentLeft += 15
            _labels.Item("multiples1").Left = alignmentLeft
            _labels.Item("multiples2").Left = alignmentLeft

            alignmentLeft += _maxMultiplesWidth + 15
            _labels.Item("solution").Left = alignmentLeft

            ' Line coordinates
            ' Top
            _lines.Item("multiples1").X1 = _labels.Item("multiples1").Left
            _lines.Item("multiples1").X2 = _labels.Item("multiples1").Left + _maxMultiplesWidth
            ' Bottom
            _lines.Item("multiples2").X1 = _labels.Item("multiples2").Left
            _lines.Item("multiples2").X2 = _labels.Item("multiples2").Left + _maxMultiplesWidth
            ' Solution
            _lines.Item("solution").X1 = _labels.Item("solution").Left
            _lines.Item("solution").X2 = _labels.Item("solution").Left + _maxSolutionWidth
        End Sub

        ''' <summary>
        ''' The second row starts below the first row's label height. Each underline is horizontal
        ''' (Y1 equals Y2) and sits at the bottom edge of the label it underlines.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            _labels.Item("value1").Top = top
            _labels.Item("value2").Top = top + _labels.Item("value1").Height

            _labels.Item("multiples1").Top = top
            _labels.Item("multiples2").Top = top + _labels.Item("multiples1").Height

            _lines.Item("multiples1").Y1 = _labels.Item("multiples1").Top + _labels.Item("multiples1").Height
            _lines.Item("multiples1").Y2 = _labels.Item("multiples1").Top + _labels.Item("multiples1").Height
            _lines.Item("multiples2").Y1 = _labels.Item("multiples2").Top + _labels.Item("multiples2").Height
            _lines.Item("multiples2").Y2 = _labels.Item("multiples2").Top + _labels.Item("multiples2").Height

            _labels.Item("solution").Top = top

            _lines.Item("solution").Y1 = _labels.Item("solution").Top + _labels.Item("solution").Height
            _lines.Item("solution").Y2 = _labels.Item("solution").Top + _labels.Item("solution").Height
        End Sub


        ''' <summary>
        ''' Only the three answer labels change colour; the value labels and the lines keep their
        ''' colours.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            _labels.Item("solution").Color = keyColor
            _labels.Item("multiples1").Color = keyColor
            _labels.Item("multiples2").Color = keyColor
        End Sub


        ''' <summary>
        ''' The dialog shows the current numbers. On OK, each non-empty box overwrites its value
        ''' through CInt, and an emptied box keeps the previous value. The value set is then
        ''' recomputed with its existing NumberOfMultiples. The result is True only on OK, and the
        ''' Using block disposes the dialog on both return paths.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using edtr As New LowestCommonMultipleEditor

            edtr.GroupBox1.Text = ExerciseNumber.Text
            edtr.TextBox1.Text = CStr(_valueSet.Value1)
            edtr.TextBox2.Text = CStr(_valueSet.Value2)

            ' Show the dialog
            Dim result As DialogResult
            result = edtr.ShowDialog
            If result = DialogResult.OK Then
                ' Save the changes
                If edtr.TextBox1.Text <> String.Empty Then
                    _valueSet.Value1 = CInt(edtr.TextBox1.Text)
                End If
                If edtr.TextBox2.Text <> String.Empty Then
                    _valueSet.Value2 = CInt(edtr.TextBox2.Text)
                End If

                ' Use the current value of the number of multiples
                ' Calculate the multiples and solutions
                _valueSet.CalculateSolution()
                Return True
            End If
            Return False
            End Using
        End Function


        Public Overrides Function AcquireFormattedSolution() As String
            Return _valueSet.Solution
        End Function


        ''' <summary>
        ''' Only the underlines are affected. Whether the answer text appears is decided separately
        ''' by drawKey in Draw.
        ''' </summary>
        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            _lines.Item("multiples1").Visible = visible
            _lines.Item("multiples2").Visible = visible
            _lines.Item("solution").Visible = visible
        End Sub

        ''' <summary>
        ''' Every label, including the answer labels, takes newColor, which replaces any key colour
        ''' set earlier.
        ''' </summary>
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            Dim xLabel As XLabel
            For Each xLabel In _labels
                xLabel.Color = newColor
            Next

            Dim xLine As XLine
            For Each xLine In _lines
                xLine.Color = newColor
            Next
        End Sub


        ''' <summary>
        ''' Shifts everything already positioned by a delta without recomputing the layout, so the
        ''' relative spacing is kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Dim xLabel As XLabel
            For Each xLabel In _labels
                xLabel.Left += leftAdjustment
            Next
            Dim xLine As XLine
            For Each xLine In _lines
                xLine.X1 += leftAdjustment
                xLine.X2 += leftAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Same as AdjustLocationLeft, applied to the vertical coordinates.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Dim xLabel As XLabel
            For Each xLabel In _labels
                xLabel.Top += topAdjustment
            Next
            Dim xLine As XLine
            For Each xLine In _lines
                xLine.Y1 += topAdjustment
                xLine.Y2 += topAdjustment
            Next
        End Sub


        ''' <summary>
        ''' Returns a deep copy of this exercise.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As LowestCommonMultipleExercise
            copy = CType(Me.MemberwiseClone, LowestCommonMultipleExercise)

            ' Clone the stuff that needs cloning
            copy._labels = CType(_labels.Clone, XLabelCollection)
            copy._lines = CType(_lines.Clone, XLineCollection)
            copy._valueSet = CType(_valueSet.Clone(), LowestCommonMultipleValueSet)
            copy.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

            Return copy
        End Function

        ''' <summary>
        ''' The number label and the given values are always drawn. The multiples and solution text
        ''' appear only when drawKey is True, whereas the underlines depend only on their Visible
        ''' flag.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

            ' Draw labels
            Dim label As XLabel
            For Each label In _labels
                Select Case label.Key
                    Case "solution", "multiples1", "multiples2"
                        If drawKey Then
                            label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                        End If
                    Case Else
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End Select
            Next

            ' Draw answer lines
            Dim line As XLine
            For Each line In _lines
                If line.Visible Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
        End Sub


        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function
#End Region '  Inherited stuff

#End Region  ' Methods

    End Class

    ''' <summary>
    ''' Holds the two input numbers and the derived answer strings. Only Value1 and Value2 are
    ''' persisted; the strings are rebuilt by CalculateSolution.
    ''' </summary>
    Public Class LowestCommonMultipleValueSet
        Implements ICloneable

#Region " Declarations "
        Private _value1 As Integer
        Private _value2 As Integer
        Private _multiples1 As String
        Private _multiples2 As String
        Private _solution As String
        ''' <summary>
        ''' Caps how many multiples AcquireMultiples lists for each number; it is neither written to
        ''' nor read from XML.
        ''' </summary>
        Private _numberOfMultiples As Integer
#End Region '  Declarations

#Region " Properties "

        Public Property Value1() As Integer
            Get
                Return _value1
            End Get
            Set(ByVal value As Integer)
                _value1 = value
            End Set
        End Property

        Public Property Value2() As Integer
            Get
                Return _value2
            End Get
            Set(ByVal value As Integer)
                _value2 = value
            End Set
        End Property

        Public Property Multiples1() As String
            Get
                Return _multiples1
            End Get
            Set(ByVal value As String)
                _multiples1 = value
            End Set
        End Property

        Public Property Multiples2() As String
            Get
                Return _multiples2
            End Get
            Set(ByVal value As String)
                _multiples2 = value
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

        Public Property NumberOfMultiples() As Integer
            Get
                Return _numberOfMultiples
            End Get
            Set(ByVal value As Integer)
                _numberOfMultiples = value
            End Set
        End Property

#End Region 'Properties

#Region " Methods "


        ''' <summary>
        ''' The LCM is computed first because it also serves as the upper bound when listing the
        ''' multiples.
        ''' </summary>
        Public Sub CalculateSolution()
            Dim lowestCommonDenominator As Integer = LCM(Value1, Value2)

            ' Calculate the solution
            Solution = Utilities.NumberToCurrentCultureFormat(lowestCommonDenominator)

            ' Generate multiples
            Multiples1 = AcquireMultiples(Value1, NumberOfMultiples, lowestCommonDenominator)
            Multiples2 = AcquireMultiples(Value2, NumberOfMultiples, lowestCommonDenominator)
        End Sub


        ''' <summary>
        ''' Steps through each multiple of value1 and scans value2's multiples until one equals it
        ''' or passes it. Example with 4 and 6: 4 is skipped because 6 &gt; 4, then 8 is skipped
        ''' because 12 &gt; 8, and at 12 the multiple 6 × 2 equals 4 × 3, so 12 is returned. The
        ''' products are Integer multiplications, so under Visual Basic's default overflow checking
        ''' a product past Integer.MaxValue raises OverflowException.
        ''' </summary>
        Private Shared Function LCM(ByVal value1 As Integer, _
                                    ByVal value2 As Integer) As Integer
            Dim tmpNumber1 As Integer = value1
            Dim tmpNumber2 As Integer = value2
            Dim tmpTimes1 As Integer = 1
            Dim tmpTimes2 As Integer
            Do
                tmpNumber1 = value1 * tmpTimes1
                tmpTimes2 = 1
                Do
                    tmpNumber2 = value2 * tmpTimes2
                    If (tmpNumber2) > tmpNumber1 Then
                        Exit Do
                    ElseIf tmpNumber2 = tmpNumber1 Then
                        Return tmpNumber2
                    End If
                    tmpTimes2 += 1
                Loop While tmpTimes2 <= 10000

                tmpTimes1 += 1
            Loop While tmpTimes1 <= 10000
            ' Reached when no match is found within 10000 multiples of each value, for example
            ' when value1 is 0 and value2 is positive.
            Return 0
        End Function


        ''' <summary>
        ''' Lists value × 1, value × 2 and so on, stopping after numberOfMultiples terms or at the
        ''' first multiple above the LCM. Example: value 4, count 5 and LCM 12 give "4, 8, 12",
        ''' because 16 exceeds 12. A count of 0 or less gives an empty string.
        ''' </summary>
        Private Shared Function AcquireMultiples(ByVal value As Integer, _
                                                 ByVal numberOfMultiples As Integer, _
                                                 ByVal lowestCommonMultiple As Integer) As String
            Dim tmpSb As New StringBuilder
            Dim multiple As Integer
            Dim counter As Integer
            For counter = 1 To numberOfMultiples
                multiple = value * counter
                If multiple > lowestCommonMultiple Then Exit For
                If counter = 1 Then
                    tmpSb.Append(Utilities.NumberToCurrentCultureFormat(multiple))
                Else
                    tmpSb.Append(", " & Utilities.NumberToCurrentCultureFormat(multiple))
                End If
            Next
            Return tmpSb.ToString
        End Function
#End Region

#Region " XML I/O "

        ''' <summary>
        ''' Uses invariant culture so the saved numbers do not depend on the user's locale. A
        ''' Nothing writer is passed back without writing anything.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If Not writer Is Nothing Then
                Dim invariantCulture As CultureInfo = CultureInfo.InvariantCulture()

                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("value1", Value1.ToString(invariantCulture))
                writer.WriteAttributeString("value2", Value2.ToString(invariantCulture))
                writer.WriteEndElement()
            End If

            Return writer
        End Function


        ''' <summary>
        ''' Reads the attributes by position, the first as Value1 and the next as Value2, so it
        ''' relies on the attribute order WriteXml produces. The multiples and solution keep their
        ''' old text until CalculateSolution runs.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                iterator.Current.MoveToFirstAttribute()
                Value1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Value2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            End If
        End Sub

#End Region '  XML I/O

        ''' <summary>
        ''' Returns a deep copy of this object.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Every field is an Integer or an immutable String, so the member-wise copy shares no
            ' mutable state with the original.
            Return CType(Me.MemberwiseClone(), LowestCommonMultipleValueSet)
        End Function

    End Class

End Namespace
