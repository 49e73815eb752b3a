' Builds a worksheet exercise that draws a circle labelled with its radius or diameter, with up to
' two answer labels and underlines for circumference and area, and keeps the numbers in a separate
' value set. CreateStructure must run first, because it creates the circle and the keyed labels
' and lines that every other method looks up. RefreshStructureFormat then pushes the value set's
' texts and the fonts into them, CalculateDimensions sizes the exercise, and SetLocationLeft and
' SetLocationTop place each part. The value set computes its solution strings with
' CalculateSolution and SetDisplayValue, and writes and reads itself as one XML element.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math
Imports System.Xml

Public Class CirclesExercise
    Inherits Items.Exercise

#Region "Private Variables"
    ''' <summary>
    ''' Holds the two answer labels, keyed "answer1" and "answer2"; every layout, drawing and colour
    ''' method looks them up by these keys.
    ''' </summary>
    Private _labels As New XLabelCollection
    ''' <summary>
    ''' Holds the two underlines, keyed "answerLine1" and "answerLine2"; the second is only active
    ''' for the combined task.
    ''' </summary>
    Private _lines As New XLineCollection
    ''' <summary>
    ''' Stays Nothing until CreateStructure runs, and nearly every other method dereferences it.
    ''' </summary>
    Private Circle As Circle
    Private _valueSet As New CirclesValueSet
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Keeps the passed value set itself rather than a copy, so later changes made through the
    ''' caller's reference are seen here.
    ''' </summary>
    Public Sub New(ByVal valueSet As CirclesValueSet)
        Me._valueSet = valueSet
    End Sub
#End Region

    'Creates the circle, the answer labels and the answer lines
    Public Overrides Sub CreateStructure()
        ' Clearing first means a repeated call rebuilds the two labels and lines from empty
        ' collections instead of adding to the old entries.
        _labels.Clear()
        _lines.Clear()

        'Create the circle
        Circle = New Circle

        'Create labels for the answers
        Dim label As XLabel

        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "answer1")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "answer2")

        'Create lines for the answers
        Dim line As XLine

        line = New XLine
        _lines.Add(line, "answerLine1")

        line = New XLine
        _lines.Add(line, "answerLine2")
    End Sub

    'Re-sets the font info for the structure with the passed value
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal circleSize As Integer)
        ' A missing font falls back to 12 point regular Arial so the label measurements below
        ' always have a font.
        If font Is Nothing Then
            'Set font to default values
            font = Utilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
        End If

        'Update fields with the current dimensions and attributes
        Circle.Height = circleSize
        ' Width and height share circleSize, so the circle's bounding box is always square.
        Circle.Width = circleSize
        Circle.DisplayedValue = _valueSet.DisplayedValue
        ' Joins the formatted number and the unit with a space, so a display value of 5 in cm
        ' reads "5 cm".
        Circle.Value = _valueSet.DisplayValue & " " & _valueSet.MeasurementUnit
        Circle.Font = font
        Circle.Color = color

        'Set the values for a given problem
        Select Case _valueSet.Task
            ' Only the combined task fills the second label and activates the second underline;
            ' for a single task it is left empty and inactive, so Draw skips it.
            Case CirclesTaskEnumeration.Circumference
                _labels("answer1").Text = _valueSet.SolutionCircumference
                _labels("answer2").Text = String.Empty
                _lines("answerLine2").Active = False
            Case CirclesTaskEnumeration.Area
                _labels("answer1").Text = _valueSet.SolutionArea
                _labels("answer2").Text = String.Empty
                _lines("answerLine2").Active = False
            Case CirclesTaskEnumeration.CircumferenceAndArea
                _labels("answer1").Text = _valueSet.SolutionCircumference
                _labels("answer2").Text = _valueSet.SolutionArea
                _lines("answerLine2").Active = True
        End Select

        'Set font and color and re-calculate dimensions using new font
        _labels("answer1").Font = font
        _labels("answer1").Color = keyColor
        ' Label sizes are measured only after the font is set, and CalculateInnerHeightHorizontal
        ' and SetLocationTop read these heights.
        _labels("answer1").CalculateDimensions()
        _labels("answer2").Font = font
        _labels("answer2").Color = keyColor
        _labels("answer2").CalculateDimensions()

        'Set the color of the lines
        _lines("answerLine1").Color = color
        _lines("answerLine2").Color = color
    End Sub

#Region "Dimensions"
    ''' <summary>
    ''' Sets inner height and width of the structure based on the size of the components contained and orientation, 
    ''' defined components will be exercise label, problem, answer area
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        'Default orientation on page is horizontal
        CalculateInnerWidthHorizontal()
        ' Only the horizontal layout exists, so width and height are always computed this way.
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim totalWidth As Integer
        ' The width is the circle alone; the answer labels and underlines are laid out under it
        ' and drawn across the same width.
        totalWidth += Circle.Width

        Me.InnerWidth = totalWidth
        Me.OuterWidth = totalWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        If _valueSet.Task = CirclesTaskEnumeration.CircumferenceAndArea Then
            ' Stacks the circle, a 2 unit gap, each answer label and its underline's width; with a
            ' 100 circle, 20 high labels and 1 wide lines this gives 123 for one answer and 144
            ' for both, matching the positions SetLocationTop assigns.
            Me.InnerHeight = Circle.Height + 2 + _labels("answer1").Height + _lines("answerLine1").Width + _labels("answer2").Height + _lines("answerLine2").Width
        Else
            Me.InnerHeight = Circle.Height + 2 + _labels("answer1").Height + _lines("answerLine1").Width
        End If
    End Sub

    'Returns the width of the widest answer label
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' On equal widths the second label's width is returned, which is the same value.
        If _labels("answer1").Width > _labels("answer2").Width Then
            Return _labels("answer1").Width
        Else
            Return _labels("answer2").Width
        End If
    End Function

    'Sets the left boundary for the entire object and handles all sub-object calculations
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The circle and both labels share one left edge just past the exercise numbering area.
        Circle.Left = left + ExerciseNumberingAreaWidth
        _labels("answer1").Left = left + ExerciseNumberingAreaWidth
        _labels("answer2").Left = left + ExerciseNumberingAreaWidth

        ' Each underline starts at its label's left edge and runs for the circle's width.
        _lines("answerLine1").X1 = _labels("answer1").Left
        _lines("answerLine1").X2 = _labels("answer1").Left + Circle.Width
        _lines("answerLine2").X1 = _labels("answer2").Left
        _lines("answerLine2").X2 = _labels("answer2").Left + Circle.Width
    End Sub

    'Sets the top boundary for the entire object and handles all sub-object calculations
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        ' The second label is placed below the first underline even when it is unused, so this
        ' method works the same for every task.
        Circle.Top = top
        _labels("answer1").Top = top + Circle.Height + 2
        _lines("answerLine1").Y1 = _labels("answer1").Top + _labels("answer1").Height
        _lines("answerLine1").Y2 = _labels("answer1").Top + _labels("answer1").Height

        _labels("answer2").Top = _labels("answer1").Top + _labels("answer1").Height + _lines("answerLine1").Width
        _lines("answerLine2").Y1 = _labels("answer2").Top + _labels("answer2").Height
        _lines("answerLine2").Y2 = _labels("answer2").Top + _labels("answer2").Height
    End Sub

    ''' <summary>
    ''' Only the answer labels take the key colour; the circle and lines keep the font colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels("answer1").Color = keyColor
        _labels("answer2").Color = keyColor
    End Sub
#End Region

    Public Overrides Function Edit() As Boolean
        ' Only the radius can be edited; the dialog's group box shows the exercise number.
        Using editor As New CirclesEditor

        editor.GroupBox1.Text = ExerciseNumber.Text

        editor.TextBox1.Text = _valueSet.Radius

        Dim result As DialogResult
        result = editor.ShowDialog

        ' A cancelled dialog or empty text falls out of the Using block without a Return, so the
        ' function yields False and the value set is left unchanged.
        If result = Windows.Forms.DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
            ' The trimmed text is converted implicitly to the Decimal radius.
            _valueSet.Radius = editor.TextBox1.Text.Trim
            ' Solutions are recomputed before the display value; the circle and labels show the
            ' new values only after RefreshStructureFormat runs again.
            _valueSet.CalculateSolution()
            _valueSet.SetDisplayValue()
            Return True
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Dim solution As String = String.Empty
        Select Case _valueSet.Task
            Case CirclesTaskEnumeration.Circumference
                solution = _valueSet.SolutionCircumference
            Case CirclesTaskEnumeration.Area
                solution = _valueSet.SolutionArea
            Case CirclesTaskEnumeration.CircumferenceAndArea
                ' The combined answer joins both solution strings with one space, in the same
                ' order as the two labels.
                solution = _valueSet.SolutionCircumference & " " & _valueSet.SolutionArea
        End Select

        Return solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines("answerLine1").Visible = visible
        _lines("answerLine2").Visible = visible
    End Sub

    ''' <summary>
    ''' Lines and circle take the new colour, while the answer labels keep the key colour set by
    ''' ApplyKeyColorChange.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        For Each line As XLine In _lines
            line.Color = newColor
        Next
        Circle.Color = newColor
    End Sub

    ''' <summary>
    ''' Shifts every label, both ends of every line and the circle by the same amount, so their
    ''' spacing is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each _label As XLabel In _labels
            _label.Left += leftAdjustment
        Next

        'Adjust lines
        For Each _line As XLine In _lines
            _line.X1 += leftAdjustment
            _line.X2 += leftAdjustment
        Next

        Circle.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each _label As XLabel In _labels
            _label.Top += topAdjustment
        Next

        'Adjust lines
        For Each _line As XLine In _lines
            _line.Y1 += topAdjustment
            _line.Y2 += topAdjustment
        Next

        Circle.Top += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone alone would share these objects with the original, so each reference
        ' field is replaced by its own clone before returning.
        Dim item As CirclesExercise = DirectCast(MyBase.MemberwiseClone(), CirclesExercise)
        item._valueSet = DirectCast(Me._valueSet.Clone, CirclesValueSet)
        item.Circle = DirectCast(Me.Circle.Clone, Circle)
        item._labels = DirectCast(Me._labels.Clone, XLabelCollection)
        item._lines = DirectCast(Me._lines.Clone, XLineCollection)
        item.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)

        Return item
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        'Draw the "number (e.g., 1.)"
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        'Draw the circle
        Circle.Draw(graphics, zoom, offsetLeft, offsetTop, stringFormat)

        'Draw the labels and lines
        For Each _label As XLabel In _labels
            ' Answer labels appear only when the key is drawn; a label with any other key would
            ' always be drawn.
            If _label.Key = "answer1" Or _label.Key = "answer2" Then
                If drawKey Then
                    _label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                _label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next

        'Draw the lines
        For Each _line As XLine In _lines
            ' A line is drawn only when it is both visible and active, so SetAnswerLineVisibility
            ' cannot show the inactive second line of a single-task exercise.
            If _line.Visible And _line.Active Then
                _line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The circle is disposed at most once and only on explicit disposal, while the Finally
            ' block still calls the base disposal every time.
            If Not Me.Disposed Then
                If disposing Then
                    Circle.Dispose()
                End If
            End If
            Me.Disposed = True
        Finally
            'Call standard disposal
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class

''' <summary>
''' Holds the radius, task, pi choice, units and the computed texts for one circles exercise.
''' </summary>
Public Class CirclesValueSet
    Implements ICloneable

    ''' <summary>
    ''' Starts from a radius of 5 so a new exercise has values before any edit.
    ''' </summary>
    Private _radius As Decimal = 5

    Public Property Radius() As Decimal
        Get
            Return _radius
        End Get
        Set(ByVal value As Decimal)
            _radius = value
        End Set
    End Property

    Private _solutionCircumference As String = String.Empty
    Public Property SolutionCircumference() As String
        Get
            Return _solutionCircumference
        End Get
        Set(ByVal value As String)
            _solutionCircumference = value
        End Set
    End Property

    Private _solutionArea As String = String.Empty
    Public Property SolutionArea() As String
        Get
            Return _solutionArea
        End Get
        Set(ByVal value As String)
            _solutionArea = value
        End Set
    End Property

    Private _task As CirclesTaskEnumeration = CirclesTaskEnumeration.CircumferenceAndArea
    Public Property Task() As CirclesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As CirclesTaskEnumeration)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' Pi is chosen by its text; CalculateSolution maps this string to a Decimal.
    ''' </summary>
    Private _piValue As String = "3.14"
    Public Property PiValue() As String
        Get
            Return _piValue
        End Get
        Set(ByVal value As String)
            _piValue = value
        End Set
    End Property

    Private _displayedValue As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.RadiusAndDiameter
    Public Property DisplayedValue() As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValue
        End Get
        Set(ByVal value As CirclesDisplayedValuesEnumeration)
            _displayedValue = value
        End Set
    End Property

    Private _displayValue As String = String.Empty
    Public Property DisplayValue() As String
        Get
            Return _displayValue
        End Get
        Set(ByVal value As String)
            _displayValue = value
        End Set
    End Property

    Private _measurementUnit As String = String.Empty
    Public Property MeasurementUnit() As String
        Get
            Return _measurementUnit
        End Get
        Set(ByVal value As String)
            _measurementUnit = value
        End Set
    End Property

#Region "Public Methods"
    Public Sub CalculateSolution()
        Dim circumference As Decimal
        Dim area As Decimal

        Dim formattedCircumference As String
        Dim formattedArea As String

        Dim pi As Decimal

        ' Any string other than the four listed falls back to 3.14.
        Select Case Me.PiValue
            Case "3.14"
                pi = 3.14D
            Case "3.142"
                pi = 3.142D
            Case "3.1416"
                pi = 3.1416D
            Case "3.14159"
                pi = 3.14159D
            Case Else
                pi = 3.14D
        End Select

        'Calculate the circumference and the area
        circumference = pi * (Radius * 2)
        ' Radius squared is a Double, so CDec brings it back to Decimal; with radius 5 the area is
        ' 3.14 times 25, giving 78.5.
        area = pi * CDec(Radius ^ 2)

        'Format the results w/ current culture
        formattedCircumference = Math.Utilities.NumberToCurrentCultureFormat(circumference)
        formattedArea = Math.Utilities.NumberToCurrentCultureFormat(area)

        'Set the solutions
        SolutionCircumference = "C=" & formattedCircumference & " " & MeasurementUnit
        ' Chr(178) is the superscript two, so the area's unit reads as squared, such as cm² after
        ' the formatted 78.5.
        SolutionArea = "A=" & formattedArea & " " & MeasurementUnit & Chr(178)
    End Sub

    Public Sub SetDisplayValue()
        Dim shownValue As Decimal

        ' The diameter choice shows twice the radius, 10 for radius 5, while both radius choices
        ' show the radius itself.
        Select Case DisplayedValue
            Case CirclesDisplayedValuesEnumeration.Diameter
                shownValue = Radius * 2
            Case CirclesDisplayedValuesEnumeration.Radius, CirclesDisplayedValuesEnumeration.RadiusAndDiameter
                shownValue = Radius
        End Select

        DisplayValue = Math.Utilities.NumberToCurrentCultureFormat(shownValue)
    End Sub
#End Region

#Region "XML"
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' The radius is written in invariant culture and enums as integers, so ReadXml can
            ' parse them regardless of the current culture.
            writer.WriteAttributeString("radius", Radius.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solutionCircumference", SolutionCircumference)
            writer.WriteAttributeString("solutionArea", SolutionArea)
            writer.WriteAttributeString("task", CStr(Task))
            writer.WriteAttributeString("piValue", PiValue)
            writer.WriteAttributeString("displayedValue", CStr(DisplayedValue))
            writer.WriteAttributeString("displayValue", DisplayValue)
            writer.WriteAttributeString("measurementUnit", MeasurementUnit)
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Attributes are read by position, not by name, so their order here must stay the same as the
    ''' order WriteXml writes them in.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            'Get attributes
            iterator.Current.MoveToFirstAttribute()
            Radius = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            SolutionCircumference = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            SolutionArea = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            ' The stored integer is converted back into the task enumeration.
            Task = CInt(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            PiValue = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            DisplayedValue = CInt(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            DisplayValue = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            MeasurementUnit = iterator.Current.Value
        End If
    End Sub
#End Region

#Region "Clone"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a value type or a string, so a memberwise copy gives a clone independent
        ' of the original.
        Return DirectCast(MemberwiseClone(), CirclesValueSet)
    End Function
#End Region

End Class
