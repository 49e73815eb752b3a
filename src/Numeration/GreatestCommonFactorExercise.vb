' Lays out and draws a greatest-common-factor exercise: two numbers stacked in a right-aligned
' column, each number's factor list beside it, and the greatest common factor to the right, with
' answer lines under the factor lists and the solution. GreatestCommonFactorValueSet holds the two
' numbers and derives the factor and solution strings; the exercise reads them into keyed labels.
' The expected call order is CreateStructure to build the labels and lines, RefreshStructureFormat
' to fill and measure them, CalculateDimensions to derive column widths, then SetLocationLeft and
' SetLocationTop to place everything. Edit and ReadXml change only the numbers, so
' CalculateSolution must run before the derived strings reflect them.
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math.Utilities

Namespace Numeration
Public Class GreatestCommonFactorExercise
    Inherits Exercise

#Region "Fields"

    ''' <summary>
    ''' Labels and lines are looked up by the string keys given in CreateStructure ("value1",
    ''' "value2", "factors1", "factors2", "solution"), so every method here depends on those exact
    ''' keys existing.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection

    ''' <summary>
    ''' Replaced by the constructor argument, so this initial instance is only used if the field is
    ''' reached before construction completes.
    ''' </summary>
    Private _valueSet As New GreatestCommonFactorValueSet

#End Region

#Region "Properties"
    ''' <summary>
    ''' Column widths computed by CalculateInnerWidthHorizontal and read by SetLocationLeft; setting
    ''' them from outside changes where the columns are placed on the next SetLocationLeft.
    ''' </summary>
    Private _maxValuesWidth As Integer
    Public Property MaxValuesWidth() As Integer
        Get
            Return _maxValuesWidth
        End Get
        Set(ByVal value As Integer)
            _maxValuesWidth = value
        End Set
    End Property

    Private _maxFactorsWidth As Integer
    Public Property MaxFactorsWidth() As Integer
        Get
            Return _maxFactorsWidth
        End Get
        Set(ByVal value As Integer)
            _maxFactorsWidth = value
        End Set
    End Property

    Private _maxSolutionWidth As Integer
    Public Property MaxSolutionWidth() As Integer
        Get
            Return _maxSolutionWidth
        End Get
        Set(ByVal value As Integer)
            _maxSolutionWidth = value
        End Set
    End Property

#End Region

    Public Sub New(ByVal valueSet As GreatestCommonFactorValueSet)
        MyBase.New()
        _valueSet = valueSet
    End Sub

#Region "Structure Creation Methods"

    ''' <summary>
    ''' Clearing first lets the structure be rebuilt on an existing exercise without duplicate keys.
    ''' Numbers are right-aligned so their digits line up, and factor lists are left-aligned.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        _lines.Clear()

        Dim xLabel As XLabel
        Dim xLine As XLine

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        _labels.Add(xLabel, "value1")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        _labels.Add(xLabel, "value2")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Near
        _labels.Add(xLabel, "factors1")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Near
        _labels.Add(xLabel, "factors2")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        _labels.Add(xLabel, "solution")

        xLine = New XLine
        _lines.Add(xLine, "factors1")

        xLine = New XLine
        _lines.Add(xLine, "factors2")

        xLine = New XLine
        _lines.Add(xLine, "solution")

    End Sub

    ''' <summary>
    ''' Copies the current value set into the labels and measures each one, which must happen before
    ''' CalculateDimensions reads label widths. Numbers use the ordinary color, while the factor
    ''' lists and solution use keyColor because they form the answer key.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, _
                                       ByVal color As Color, _
                                       ByVal keyColor As Color)
        Dim xLine As XLine
        Dim xLabel As XLabel

        For Each xLabel In _labels
            Select Case xLabel.Key
                Case "value1"
                    xLabel.Text = NumberToCurrentCultureFormat(_valueSet.Value1)
                    xLabel.Font = font
                    xLabel.Color = color

                Case "value2"
                    xLabel.Text = NumberToCurrentCultureFormat(_valueSet.Value2)
                    xLabel.Font = font
                    xLabel.Color = color

                Case "factors1"
                    xLabel.Text = _valueSet.Factors1
                    xLabel.Font = font
                    xLabel.Color = keyColor

                Case "factors2"
                    xLabel.Text = _valueSet.Factors2
                    xLabel.Font = font
                    xLabel.Color = keyColor

                Case "solution"
                    xLabel.Text = _valueSet.Solution
                    xLabel.Font = font
                    xLabel.Color = keyColor
            End Select

            xLabel.CalculateDimensions()
        Next

        For Each xLine In _lines
            xLine.Color = color
        Next
    End Sub

#End Region

#Region "Structure Calculation Methods"

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Each column takes the width of its widest label. For example, values 30 wide, factors 60
    ''' wide and solution 20 wide give 4 + 30 + 15 + 60 + 15 + 20 = 144, where 4 is a left margin
    ''' and each 15 is a gap between columns; the numbering area is added only to the outer width.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        If _labels("value1").Width > _labels("value2").Width Then
            _maxValuesWidth = _labels("value1").Width
        Else
            _maxValuesWidth = _labels("value2").Width
        End If

        If _labels("factors1").Width > _labels("factors2").Width Then
            _maxFactorsWidth = _labels("factors1").Width
        Else
            _maxFactorsWidth = _labels("factors2").Width
        End If

        _maxSolutionWidth = _labels("solution").Width

        Width = 4 + _maxValuesWidth + 15 + _maxFactorsWidth + 15 + _maxSolutionWidth
        InnerWidth = Width
        OuterWidth = Width + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Only the two stacked value rows set the height; the factor rows share those rows and the
    ''' solution sits on the first row.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = _labels("value1").Height + _labels("value2").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function

#End Region

#Region "Location Methods"

    ''' <summary>
    ''' Mirrors the widths used in CalculateInnerWidthHorizontal. With left 0, a numbering area 25
    ''' wide and _maxValuesWidth 30, the value column's right edge is 59, so a value label 20 wide
    ''' starts at 39; factors then start at 74 and, with _maxFactorsWidth 60, the solution starts at
    ''' 149. Answer lines span the column width rather than the label width, so both factor lines
    ''' have equal length.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim currentXLocation As Integer

        MyBase.SetLocationLeft(left, columnWidth)

        currentXLocation = left + ExerciseNumberingAreaWidth + 4 + _maxValuesWidth

        _labels("value1").Left = currentXLocation - _labels("value1").Width
        _labels("value2").Left = currentXLocation - _labels("value2").Width

        currentXLocation += 15


        _labels("factors1").Left = currentXLocation
        _labels("factors2").Left = currentXLocation


        currentXLocation += _maxFactorsWidth + 15

        _labels("solution").Left = currentXLocation

        _lines("factors1").X1 = _labels("factors1").Left
        _lines("factors1").X2 = _labels("factors1").Left + _maxFactorsWidth

        _lines("factors2").X1 = _labels("factors2").Left
        _lines("factors2").X2 = _labels("factors2").Left + _maxFactorsWidth

        _lines("solution").X1 = _labels("solution").Left
        _lines("solution").X2 = _labels("solution").Left + _maxSolutionWidth

    End Sub

    ''' <summary>
    ''' The factor rows align with the value rows, and each answer line is drawn at the bottom edge
    ''' of its label.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        _labels("value1").Top = top
        _labels("value2").Top = top + _labels("value1").Height

        _labels("factors1").Top = top
        _labels("factors2").Top = top + _labels("factors1").Height

        _lines("factors1").Y1 = _labels("factors1").Top + _labels("factors1").Height
        _lines("factors1").Y2 = _labels("factors1").Top + _labels("factors1").Height

        _lines("factors2").Y1 = _labels("factors2").Top + _labels("factors2").Height
        _lines("factors2").Y2 = _labels("factors2").Top + _labels("factors2").Height

        _labels("solution").Top = top
        _lines("solution").Y1 = _labels("solution").Top + _labels("solution").Height
        _lines("solution").Y2 = _labels("solution").Top + _labels("solution").Height
    End Sub

#End Region

#Region "Miscellaneous Methods"

    ''' <summary>
    ''' Only the answer-key labels change; ApplyFontColorChange handles the rest, so together they
    ''' cover every label.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels("solution").Color = keyColor
        _labels("factors1").Color = keyColor
        _labels("factors2").Color = keyColor
    End Sub

    ''' <summary>
    ''' The values are converted with CInt, so the text must be an integer or the conversion throws.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New GreatestCommonFactorEditor
        Dim result As DialogResult

        With editor
            .GroupBox1.Text = ExerciseNumber.Text
            .TextBox1.Text = CStr(_valueSet.Value1)
            .TextBox2.Text = CStr(_valueSet.Value2)
        End With

        result = editor.ShowDialog()

        ' An empty box keeps the previous value; the editor lets only whole numbers through. On
        ' cancel the function returns the default False. The labels keep their old text until
        ' RefreshStructureFormat runs again.
        If result = Windows.Forms.DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                _valueSet.Value1 = CInt(editor.TextBox1.Text)
            End If

            If editor.TextBox2.Text <> String.Empty Then
                _valueSet.Value2 = CInt(editor.TextBox2.Text)
            End If

            _valueSet.CalculateSolution()
            Return True
        End If
        End Using
    End Function

#End Region

#Region "Output Methods"

    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines("factors1").Visible = visible
        _lines("factors2").Visible = visible
        _lines("solution").Visible = visible
    End Sub

    ''' <summary>
    ''' Skips the three key labels so that a font color change leaves the answer key in its own
    ''' color.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Dim xLabel As XLabel
        Dim xLine As XLine

        For Each xLabel In _labels
            If xLabel.Key <> "solution" AndAlso xLabel.Key <> "factors1" AndAlso xLabel.Key <> "factors2" Then
                xLabel.Color = newColor
            End If
        Next

        For Each xLine In _lines
            xLine.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Shifts every label and both ends of every line by the same amount, keeping their relative
    ''' layout without recalculating it.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Dim xLabel As XLabel
        Dim xLine As XLine

        For Each xLabel In _labels
            xLabel.Left += leftAdjustment
        Next

        For Each xLine In _lines
            xLine.X1 += leftAdjustment
            xLine.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Dim xLabel As XLabel
        Dim xLine As XLine

        For Each xLabel In _labels
            xLabel.Top += topAdjustment
        Next

        For Each xLine In _lines
            xLine.Y1 += topAdjustment
            xLine.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies references only, so the value set, both collections and the exercise
    ''' number are each replaced by their own Clone result so the copy does not share those fields
    ''' with the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As GreatestCommonFactorExercise

        copy = CType(MemberwiseClone(), GreatestCommonFactorExercise)

        copy._valueSet = CType(_valueSet.Clone(), GreatestCommonFactorValueSet)

        copy._labels = CType(_labels.Clone(), XLabelCollection)
        copy._lines = CType(_lines.Clone(), XLineCollection)
        copy.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

        Return copy
    End Function

    ''' <summary>
    ''' The factor lists and solution are drawn only when drawKey is set, so the same exercise
    ''' renders as a worksheet or as an answer key; lines are drawn only while visible.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, _
                               ByVal offsetLeft As Integer, _
                               ByVal offsetTop As Integer, _
                               ByVal zoom As Single, _
                               ByVal stringFormat As StringFormat, _
                               ByVal drawKey As Boolean)
        Dim xLabel As XLabel
        Dim xLine As XLine

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        For Each xLabel In _labels
            Select Case xLabel.Key
                Case "solution", "factors1", "factors2"
                    If drawKey Then
                        xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                    End If

                Case Else
                    xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End Select
        Next

        For Each xLine In _lines
            If xLine.Visible Then
                xLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does nothing; implemented only to satisify the Item class which defines this as abstract
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class

''' <summary>
''' Holds the two input numbers and the strings derived from them. Only Value1 and Value2 are
''' persisted; the factor lists and solution are recomputed by CalculateSolution.
''' </summary>
Public Class GreatestCommonFactorValueSet
    Implements ICloneable

    Public Sub New()

    End Sub

    Private _value1 As Integer
    Public Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(ByVal value As Integer)
            _value1 = value
        End Set
    End Property

    Private _value2 As Integer
    Public Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(ByVal value As Integer)
            _value2 = value
        End Set
    End Property

    Private _factors1 As String
    Public Property Factors1() As String
        Get
            Return _factors1
        End Get
        Set(ByVal value As String)
            _factors1 = value
        End Set
    End Property

    Private _factors2 As String
    Public Property Factors2() As String
        Get
            Return _factors2
        End Get
        Set(ByVal value As String)
            _factors2 = value
        End Set
    End Property

    Private _solution As String
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    ''' <summary>
    ''' When set, GetFactors starts its search at 1 instead of 2 and extends its upper bound to the
    ''' number itself.
    ''' </summary>
    Private _includeOneAndNumber As Boolean
    Public Property IncludeOneAndNumber() As Boolean
        Get
            Return _includeOneAndNumber
        End Get
        Set(ByVal value As Boolean)
            _includeOneAndNumber = value
        End Set
    End Property

    ''' <summary>
    ''' The factor lists are cut off at the greatest common factor, so it must be computed first and
    ''' passed to both GetFactors calls.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim gcfValue As Integer = GCF(Value1, Value2)

        Solution = NumberToCurrentCultureFormat(gcfValue)

        Factors1 = GetFactors(Value1, IncludeOneAndNumber, gcfValue)
        Factors2 = GetFactors(Value2, IncludeOneAndNumber, gcfValue)
    End Sub

    ''' <summary>
    ''' Euclid's algorithm on absolute values, swapping so value1 is the larger each pass. For 12
    ''' and 18: swap to 18 and 12, 18 Mod 12 = 6; swap to 12 and 6, 12 Mod 6 = 0, loop ends and 6 is
    ''' returned.
    ''' </summary>
    Private Shared Function GCF(ByVal value1 As Integer, ByVal value2 As Integer) As Integer
        Dim iTemp As Integer

        value1 = System.Math.Abs(value1)
        value2 = System.Math.Abs(value2)

        Do
            If (value1 < value2) Then
                iTemp = value1
                value1 = value2
                value2 = iTemp
            End If

            If (value2 = 0) Then
                Return 1
            Else
                value1 = value1 Mod value2
            End If
        Loop While value1 <> 0

        Return (value2)
    End Function

    ''' <summary>
    ''' Returns a comma-delimited string of the factors of the number
    ''' </summary>
    ''' <param name="number">A number to derive the factors for</param>
    ''' <param name="includeOneAndOriginal">Indicates whether 1 and the original number should be considered factors</param>
    ''' <returns>A string containing a comma-delimited representation of the factors of the supplied number</returns>
    Private Shared Function GetFactors(ByVal number As Integer, _
                                        ByVal includeOneAndOriginal As Boolean, _
                                        ByVal greatestCommonFactor As Integer) As String

        Dim i As Integer
        Dim sb As New System.Text.StringBuilder
        Dim result As String

        ' Both loops stop once i passes the greatest common factor, so only divisors up to it are
        ' listed. For 12 with a factor of 6, including one gives "1, 2, 3, 4, 6" and excluding
        ' gives "2, 3, 4, 6"; the number itself appears only when it equals the greatest common
        ' factor. A number below 1 runs neither loop and yields "None".
        If includeOneAndOriginal Then
            For i = 1 To number
                If i > greatestCommonFactor Then
                    Exit For
                End If

                If ((number Mod i) = 0) Then
                    sb.Append(", " & i)
                End If
            Next
        Else
            For i = 2 To (number - 1)
                If i > greatestCommonFactor Then
                    Exit For
                End If

                If ((number Mod i) = 0) Then
                    sb.Append(", " & i)
                End If
            Next
        End If

        result = sb.ToString

        'Strip the ', ' from the beginning
        If sb.Length > 1 Then
            result = result.Substring(2)
        End If

        ' If there are no factors, return "None"
        If (result = String.Empty) Then
            result = "None"
        End If

        Return result
    End Function


    ''' <summary>
    ''' Writes the numbers with the invariant culture so a file reads back the same under any
    ''' locale; IncludeOneAndNumber and the derived strings are not written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")

            writer.WriteAttributeString("value1", Value1.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value2", Value2.ToString(Globalization.CultureInfo.InvariantCulture))

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes by position, so value1 must be the first attribute and value2 the second,
    ''' matching the order WriteXml writes them. Solution and the factor lists are left unchanged.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Value1 = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value2 = IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    ''' <summary>
    ''' A shallow copy is enough because every field is an Integer, Boolean or immutable String.
    ''' </summary>
    Public Function Clone() As System.Object Implements System.ICloneable.Clone
        Dim copy As GreatestCommonFactorValueSet

        copy = CType(MemberwiseClone, GreatestCommonFactorValueSet)

        Return copy
    End Function

End Class
End Namespace
