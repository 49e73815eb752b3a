' Models one division exercise on a worksheet, laid out either vertically as long division or
' horizontally as an equation, plus two serializable settings classes for the dividend and divisor
' ranges. NumberGroup.Numbers(0) is the dividend and Numbers(1) the divisor, and CalculateSolution
' writes their rounded quotient into NumberGroup.Solution. Layout runs in a fixed order:
' CreateStructure builds keyed labels and lines for the chosen orientation, RefreshStructureFormat
' fills in text and measures each label, CalculateDimensions totals the exercise size, and
' SetLocationLeft and SetLocationTop place every piece. Edit and WriteXml read and write the same
' two numbers, and the property classes publish their settings as rows in a property grid.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Components

''' <summary>
''' Each keyed label that later methods look up ("divisor", "dividend", "answer", and in horizontal
''' mode "operand" and "equals") must have been added by CreateStructure for the current
''' orientation, because the lookups depend on it.
''' </summary>
Public Class AdvancedDivisionExercise : Inherits LabelLineExercise
    'elementary worksheet ... long division
    '1600 : 8 = 200

#Region "Constructors"
    Public Sub New(ByVal numberGroup As Math.NumberGroup)
        MyBase.New(numberGroup)

        ' New exercises round answers with RoundTo2 until RoundAnswer is changed, and
        ' CalculateSolution reads the setting again on every call.
        _roundAnswer = Enums.DecimalRoundingEnumeration.RoundTo2
    End Sub
#End Region

#Region "Properties"

    Private _roundAnswer As Enums.DecimalRoundingEnumeration
    Public Property RoundAnswer() As Enums.DecimalRoundingEnumeration
        Get
            Return _roundAnswer
        End Get
        Set(ByVal value As Enums.DecimalRoundingEnumeration)
            _roundAnswer = value
        End Set
    End Property

#End Region

#Region "Public Methods"
    Public Overrides Sub CalculateSolution()
        'division first number divided by secondnumber
        'division where result is rounded to whole number

        Dim dividend As Math.Number = NumberGroup.Numbers(0)
        ' Assumes NumberGroup holds at least two numbers, the dividend first and the divisor
        ' second.
        Dim divisor As Math.Number = NumberGroup.Numbers(1)
        ' The enum's underlying value plus one becomes the number of decimal digits kept, so this
        ' offset must stay in step with how DecimalRoundingEnumeration is numbered. The same count
        ' is later stored as the solution's DecimalPlaces.
        Dim decimalPlaces As Integer = RoundAnswer + 1


        'divide by zero check
        If divisor.DecimalValue = 0 Then
            ' A zero divisor yields a solution of 0 instead of raising DivideByZeroException, so
            ' the exercise still produces a printable answer.
            NumberGroup.Solution.DecimalValue = 0
        Else
            ' Example: 1600 / 8 gives exactly 200, while 10 / 3 gives 3.333..., which rounds to
            ' 3.33 when two decimal digits are kept.
            NumberGroup.Solution.DecimalValue = dividend.DecimalValue / divisor.DecimalValue
            ' AwayFromZero sends midpoints outward, so 2.345 at two digits becomes 2.35 and -2.345
            ' becomes -2.35, rather than following Decimal.Round's default banker's rounding.
            NumberGroup.Solution.DecimalValue = Decimal.Round( _
              NumberGroup.Solution.DecimalValue, decimalPlaces, MidpointRounding.AwayFromZero)
        End If

        ' These settings apply on both branches, and the solution inherits the dividend's Currency
        ' flag. All four must be assigned before SetFormatting builds the formatted text.
        NumberGroup.Solution.DecimalPlaces = decimalPlaces
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' Rebuilds the label and line collections from scratch for the given orientation, and clearing
    ''' them first keeps repeated calls from adding duplicate keys. Orientation is stored first
    ''' because every later layout method branches on it.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enums.OrientationEnumeration)
        Me.Orientation = orientation

        Labels.Clear()
        Lines.Clear()

        If Me.Orientation = Enums.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The vertical layout needs only the three number labels and one line styled "division", which
    ''' later SetLocation methods place around the dividend as the long-division bracket.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim xLabel As XLabel

        'number labels
        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        Labels.Add(xLabel, "divisor", "number")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        Labels.Add(xLabel, "dividend", "number")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        Labels.Add(xLabel, "answer")

        Dim xLine As New XLine
        xLine.Style = "division"
        Lines.Add(xLine, "divider")
    End Sub

    ''' <summary>
    ''' The horizontal layout adds sign and equals labels so the row reads dividend, sign, divisor,
    ''' equals, answer. Its single line later underlines the answer.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim xLabel As XLabel

        'number labels
        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        Labels.Add(xLabel, "dividend", "number")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        Labels.Add(xLabel, "operand")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        Labels.Add(xLabel, "divisor", "number")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        Labels.Add(xLabel, "equals")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        Labels.Add(xLabel, "answer")

        Dim xLine As New XLine
        Lines.Add(xLine, "answerLine")
    End Sub

    ''' <summary>
    ''' Fills each label's text from the current numbers and solution, applies font and color, and
    ''' measures the label. It must run after CreateStructure and CalculateSolution and before
    ''' CalculateDimensions, which reads the measured widths and heights.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim xLabel As XLabel
        Dim xLine As XLine
        Dim i As Integer

        'type answer into first answer answer_number field

        'number labels
        xLabel = Labels("divisor")
        ' Divisor text comes from Numbers(1) and dividend text from Numbers(0), matching the roles
        ' used by CalculateSolution.
        xLabel.Text = NumberGroup.Numbers(1).FormattedValue
        i += 1

        xLabel.Font = font
        xLabel.Color = color

        ' Measuring right after the font is set gives the label the Width and Height that the size
        ' and position methods depend on.
        xLabel.CalculateDimensions()

        xLabel = Labels("dividend")
        xLabel.Text = NumberGroup.Numbers(0).FormattedValue
        i += 1

        xLabel.Font = font
        xLabel.Color = color

        xLabel.CalculateDimensions()


        'other labels
        If Orientation = Enums.OrientationEnumeration.Horizontal Then

            ' These two labels exist only in the horizontal structure, so they are touched only in
            ' that orientation.
            xLabel = Labels("operand")
            xLabel.Text = Math.Utilities.GetHorizontalDivisionFormat
            xLabel.Font = font
            xLabel.Color = color
            xLabel.CalculateDimensions()

            xLabel = Labels("equals")
            xLabel.Text = My.Resources.SymbolEquivalent
            xLabel.Font = font
            xLabel.Color = color
            xLabel.CalculateDimensions()
        End If

        xLabel = Labels("answer")
        ' The answer is drawn in keyColor rather than color so answers can be colored apart from
        ' the rest of the exercise, and ApplyKeyColorChange later recolors just this label.
        xLabel.Text = NumberGroup.Solution.FormattedValue
        xLabel.Font = font
        xLabel.Color = keyColor
        xLabel.CalculateDimensions()



        'shared attributes
        For Each xLine In Lines
            ' Lines take the plain color and have no text to measure.
            xLine.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Only recolors the answer label, leaving its text and size untouched, so no re-measuring or
    ''' repositioning is needed.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        'applies color to answer labels
        Labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Totals inner width and height from the already measured labels. The SetLocation methods then
    ''' rely on InnerWidth, and OuterWidth adds ExerciseNumberingAreaWidth to make room for the
    ''' exercise number.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Orientation = Enums.OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Width is the wider of dividend and answer, which share a column, plus the divisor to their
    ''' left and a 4-unit gap. Example: a dividend of 40, an answer of 30 and a divisor of 20 give
    ''' 40 + 20 + 4 = 64.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim width As Integer = 0

        'longest is dividend or answer
        If Labels("dividend").Width >= Labels("answer").Width Then
            width = Labels("dividend").Width
        Else
            width = Labels("answer").Width
        End If

        ' This 4-unit gap must match the one SetLocationLeftVertical leaves between divisor and
        ' dividend.
        width += Labels("divisor").Width + 4

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Sums every label's width plus 2 units after each label. Example: widths of 30, 10, 20, 10
    ''' and 25 give 95 + 5 × 2 = 105, matching the x cursor in SetLocationLeftHorizontal, which also
    ''' adds 2 after each label.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = 0

        'standard way of adding up width of labels
        Dim sumLabelWidth As Integer = 0
        Dim i As Integer

        For i = 0 To Labels.Count - 1
            width += Labels(i).Width
            width += 2
        Next

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The answer sits on its own row above the row that holds divisor and dividend. Height is
    ''' therefore the answer height plus the dividend height plus a 2-unit gap, and the divisor,
    ''' which shares the dividend's row, is not counted.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer = 0

        height = Labels("answer").Height + Labels("dividend").Height + 2

        InnerHeight = height
    End Sub

    ''' <summary>
    ''' All horizontal labels share one row, so the answer label's height alone stands for the row.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0

        'standard
        height = Labels("answer").Height

        InnerHeight = height
    End Sub

    ''' <summary>
    ''' The base class positions its own parts first. The vertical branch then picks a layout from
    ''' the application-wide VerticalDivisionFormat setting, and SetLocationTop makes the same
    ''' choice so both axes use one layout.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = Enums.OrientationEnumeration.Vertical Then

            If ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard Then
                SetLocationLeftVertical(left)
            Else
                SetLocationLeftVerticalNonStandard(left)
            End If

        Else
            SetLocationLeftHorizontal(left, columnWidth)

        End If
    End Sub

    ''' <summary>
    ''' Right-aligns the wider of dividend and answer to the inner area's right edge, left-aligns
    ''' the other with it and places the divisor to their left. Example: with left 0, numbering
    ''' width 20, InnerWidth 64 and a dividend of 40 that is wider than the answer, dividend and
    ''' answer both start at 44 and the divisor starts at 44 - 20 - 4 = 20, flush with the start of
    ''' the inner area.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Dim xLabel As XLabel

        If Labels("dividend").Width >= Labels("answer").Width Then

            'set left for number field
            xLabel = Labels("dividend")
            xLabel.Left = left + ExerciseNumberingAreaWidth + InnerWidth - xLabel.Width

            'set left for answer field
            xLabel = Labels("answer")
            xLabel.Left = Labels("dividend").Left

        Else
            xLabel = Labels("answer")
            xLabel.Left = left + ExerciseNumberingAreaWidth + InnerWidth - xLabel.Width

            xLabel = Labels("dividend")
            xLabel.Left = Labels("answer").Left
        End If

        'dependent on dividend and answer
        xLabel = Labels("divisor")
        xLabel.Left = Labels("dividend").Left - xLabel.Width - 4

        'set line to match dividend
        Lines("divider").X1 = Labels("dividend").Left - 2
        Lines("divider").X2 = Labels("dividend").Left + Labels("dividend").Width
    End Sub

    ''' <summary>
    ''' Alternate layout: the dividend comes first at the start of the inner area, the divisor sits
    ''' 2 units to its right, and the answer goes directly under the divisor.
    ''' </summary>
    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
        Labels("dividend").Left = left + ExerciseNumberingAreaWidth
        Labels("divisor").Left = Labels("dividend").Left + Labels("dividend").Width + 2
        Labels("answer").Left = Labels("divisor").Left

        ' The line spans the wider of answer and divisor so it covers both. Example: a divisor of
        ' 20 and an answer of 35 at left 62 give a line from 62 to 97.
        Dim temp As Integer
        If Labels("answer").Width > Labels("divisor").Width Then
            temp = Labels("answer").Width
        Else
            temp = Labels("divisor").Width
        End If
        Lines("divider").X1 = Labels("divisor").Left
        Lines("divider").X2 = Labels("divisor").Left + temp
    End Sub

    ''' <summary>
    ''' Walks an x cursor from left to right, placing each label and advancing by its width plus 2,
    ''' the same spacing CalculateInnerWidthHorizontal uses.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim x As Integer = left + ExerciseNumberingAreaWidth
        Dim xLabel As XLabel

        'set left for number field
        xLabel = Labels("dividend")
        xLabel.Left = x
        x += xLabel.Width + 2

        xLabel = Labels("operand")
        xLabel.Left = x
        x += xLabel.Width + 2

        xLabel = Labels("divisor")
        xLabel.Left = x
        x += xLabel.Width + 2

        xLabel = Labels("equals")
        xLabel.Left = x
        x += xLabel.Width + 2

        xLabel = Labels("answer")
        xLabel.Left = x
        x += xLabel.Width + 2

        'answer line follows key
        Lines("answerLine").X1 = Labels("answer").Left
        ' The answer line runs from the answer's left edge to the column's right edge, so its
        ' length depends on columnWidth rather than on the answer's width.
        Lines("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' The base class runs first, then the same orientation and format choice made in
    ''' SetLocationLeft selects the vertical layout.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Orientation = Enums.OrientationEnumeration.Vertical Then
            If ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If

    End Sub

    ''' <summary>
    ''' Standard layout: the answer is on the top row, and divisor and dividend share the next row,
    ''' whose top is top plus the answer height.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        'standard
        Dim y As Integer = top
        Dim xLabel As XLabel

        xLabel = Labels("answer")
        xLabel.Top = Me.Top
        y += xLabel.Height

        xLabel = Labels("divisor")
        xLabel.Top = y

        xLabel = Labels("dividend")
        xLabel.Top = y

        'position divider line
        Lines("divider").Y1 = Labels("dividend").Top - 1
        ' Y1 and Y2 are equal, so the bracket's top stroke is horizontal and sits 1 unit above the
        ' dividend.
        Lines("divider").Y2 = Labels("dividend").Top - 1
        ' The arm is 0.8 and the depth 0.1 of the dividend height, so a dividend 20 units tall
        ' gives an arm of 16 and a depth of 2.
        Lines("divider").ArmHeight = Labels("dividend").Height * 0.8
        Lines("divider").ArmDepth = Labels("dividend").Height * 0.1
    End Sub

    ''' <summary>
    ''' Alternate layout: dividend and divisor share the first row and the answer sits below the
    ''' divisor. The line lies 1 unit above the answer, separating it from the divisor, and only
    ''' ArmHeight is set here, taken from the divisor height.
    ''' </summary>
    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)

        Labels("dividend").Top = top
        Labels("divisor").Top = top
        Labels("answer").Top = top + Labels("divisor").Height
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
        Lines("divider").ArmHeight = Labels("divisor").Height * 0.8
    End Sub

    ''' <summary>
    ''' Sets the exercise Top, puts every label on that one row, and lays the answer line flat along
    ''' the answer label's bottom edge so it underlines the answer.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        Dim xLabel As XLabel

        Me.Top = top

        For Each xLabel In Labels
            xLabel.Top = top
        Next

        'answer line follows key
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height

    End Sub

    ''' <summary>
    ''' Writes an exercise element holding one number element for each entry in NumberGroup.Numbers,
    ''' each with its generated value and decimal places in invariant culture so the file reads the
    ''' same under any locale. Only the inputs are written, since CalculateSolution can rebuild the
    ''' answer from them. A null writer writes nothing and is returned as is.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            'An element (with no attributes and no text content)
            writer.WriteStartElement("exercise")

            Dim i As Integer

            'numbers for each label
            For i = 0 To NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", NumberGroup.Numbers(i).GeneratedValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers(i).DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Shows the editor dialog seeded with the current numbers. On OK, it parses each box back into
    ''' its number, rebuilds that number's formatting, recomputes the solution and returns True. On
    ''' any other dialog result the function ends without a Return and yields False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim i As Integer
        Dim value As Decimal
        Dim number As Math.Number

        Dim frm As New AdvancedDivisionEditor
        frm.GroupBox1.Text = ExerciseNumber.Text

        ' Text box i is paired with number i by position, so the dialog needs at least as many
        ' boxes as there are numbers.
        For Each number In NumberGroup.Numbers
            frm.TextBoxArray(i).Text = number.DecimalValue
            frm.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Dim result As DialogResult = frm.ShowDialog

        If result = DialogResult.OK Then

            i = 0
            For Each number In NumberGroup.Numbers

                ' Parsing uses the current culture and NumberStyles.Any, so group separators,
                ' currency symbols and the local decimal mark typed by the user are accepted.
                If Decimal.TryParse(frm.TextBoxArray(i).Text, System.Globalization.NumberStyles.Any, _
                  System.Globalization.CultureInfo.CurrentCulture, value) Then

                    number.DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(value)
                    ' Currency numbers always end with two decimal places: a value with one place
                    ' is multiplied by 10 and a whole value by 100 before DecimalPlaces is forced
                    ' to 2. Example: 12.5 becomes 125 and 7 becomes 700.
                    If number.Currency Then
                        If number.DecimalPlaces = 1 Then value *= 10
                        If number.DecimalPlaces = 0 Then value *= 100
                        number.DecimalPlaces = 2
                    End If

                    number.GeneratedValue = Math.Utilities.RemoveDecimals(value)
                Else
                    ' A blank or non-numeric box stores 0. As the divisor, this makes CalculateSolution give 0.
                    number.GeneratedValue = 0
                End If

                ' ModifiedValue is reset to the newly stored value before the number's decimal
                ' formatting is rebuilt.
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()

                i += 1
            Next

            ' Recomputing here keeps the answer in step with the edited numbers.
            CalculateSolution()

            Return True
        End If
    End Function

    ''' <summary>
    ''' MemberwiseClone gives a shallow copy, which is then passed to the Clone overload that takes
    ''' an exercise, and that overload's result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newExercise As AdvancedDivisionExercise = CType(Me.MemberwiseClone, AdvancedDivisionExercise)

        newExercise = CType(Me.Clone(newExercise), AdvancedDivisionExercise)

        Return newExercise
        'no other custom members to copy since all calculated based on labels and lines
    End Function
#End Region

End Class

''' <summary>
''' Serializable settings for generating dividends, shown in a property grid. The defaults give
''' three-digit values from 100 to 999 with a normal distribution.
''' </summary>
<Serializable()> _
Public Class DividendProperties : Implements ICloneable

    Private _rangeHigh As Long = 999
    Private _rangeLow As Long = 100
    Private _distribution As Enums.DistributionEnumeration = Enums.DistributionEnumeration.Normal
    ''' <summary>
    ''' Decimals is a string, so the integer 0 is converted to the string "0" here.
    ''' </summary>
    Private _decimals As String = 0
    Private _round As Boolean

    ''' <summary>
    ''' A member-wise copy is a full copy here, since every field is a value type or an immutable
    ''' string.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(MemberwiseClone(), DividendProperties)
    End Function

    ''' <summary>
    ''' The validator limits entries to plus or minus 9999999999999, the same bounds quoted in the
    ''' grid comment that GetProperties builds.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999, 9999999999999)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)> _
     <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999, 9999999999999)> _
     Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enums.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enums.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True)> _
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(UITypeEditor))> _
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <Browsable(True)> _
   <PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends a subcategory named subcategoryName under categoryEnum and binds one grid row to
    ''' each of this object's five properties by name. Throws ArgumentNullException when no grid is
    ''' given.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, _
        ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String, ByVal isCurrency As Boolean)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        'add subcategory and properties figure length
        'based on current numbers 
        '  call round function

        Dim lengthCategoryEnumerator As PropertyEnumerator = Nothing
        Dim propertyEnumerator As PropertyEnumerator = Nothing

        lengthCategoryEnumerator = propGrid.AppendSubCategory(categoryEnum, Enums.PropertyIdEnumeration.General, subcategoryName)

        ' The range text uses group separators in the current culture, for example
        ' -9,999,999,999,999 to 9,999,999,999,999 under English (United States).
        Dim rangeText As String = _
            (-9999999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & _
            9999999999999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'range high
        propertyEnumerator = propGrid.AppendProperty(lengthCategoryEnumerator, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propertyEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        ' Range and distribution rows carry the ExerciseSetGenerate tag while Decimals and Round
        ' carry ExerciseSetUpdate, so code that reads the Tag can tell which group of settings
        ' changed.
        propertyEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'range low
        propertyEnumerator = propGrid.AppendProperty(lengthCategoryEnumerator, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propertyEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        propertyEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'distribution
        propertyEnumerator = propGrid.AppendProperty(lengthCategoryEnumerator, Enums.PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        ' The radio-button feel and look show each enum value as its own button. HeightMultiplier
        ' is then set to the number of displayed values, 2 for Normal and Balanced, so both
        ' buttons fit.
        propertyEnumerator.property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnumerator.property.Value.Look = New PropertyRadioButtonLook

        'equivalent to number of properties displayed
        propertyEnumerator.property.HeightMultiplier = propertyEnumerator.property.Value.GetDisplayedValues.Length
        propertyEnumerator.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propertyEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'decimals
        propertyEnumerator = propGrid.AppendProperty(lengthCategoryEnumerator, 8001, "Decimals", Me, "Decimals", "")
        propertyEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        propertyEnumerator.Property.Comment = "Sets the number of decimal places in each number."
        ' The Decimals row is disabled when isCurrency is True, so the decimal count cannot be
        ' changed from the grid.
        If isCurrency Then propGrid.EnableProperty(propertyEnumerator, False)

        'round
        propertyEnumerator = propGrid.AppendProperty(lengthCategoryEnumerator, Enums.PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
        ' The checkbox feel and look show Round as a tick box rather than a True/False drop-down.
        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propertyEnumerator.Property.Value.Look = New PropertyCheckboxLook

        propertyEnumerator.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propertyEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
    End Sub
End Class

''' <summary>
''' Divisor counterpart of DividendProperties with the same five settings, a two-digit default range
''' of 10 to 99 and a narrower validator range of plus or minus 99999.
''' </summary>
<Serializable()> _
Public Class DivisorProperties : Implements ICloneable

    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As Enums.DistributionEnumeration = Enums.DistributionEnumeration.Normal
    Private _decimals As String = 0
    Private _round As Boolean

    ''' <summary>
    ''' As with DividendProperties, every field is a value type or a string, so the member-wise copy
    ''' shares no mutable state.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(MemberwiseClone(), DivisorProperties)
    End Function

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99999L, 99999L)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)> _
     <PropertyValidator(GetType(PropertyValidatorMinMax), -99999L, 99999L)> _
     Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enums.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enums.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True)> _
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(UITypeEditor))> _
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the same grid rows as DividendProperties.GetProperties, but with the smaller range
    ''' text and no currency parameter, so the divisor's Decimals row always stays enabled.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, _
       ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)


        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        'add subcategory and properties figure length
        'based on current numbers 
        '  call round function

        Dim lengthCategoryEnumerator As PropertyEnumerator = Nothing
        Dim propertyEnumerator As PropertyEnumerator = Nothing

        lengthCategoryEnumerator = propGrid.AppendSubCategory(categoryEnum, Enums.PropertyIdEnumeration.General, subcategoryName)

        ' Under English (United States) formatting this reads -99,999 to 99,999.
        Dim rangeText As String = _
            (-99999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & _
            99999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'range high
        propertyEnumerator = propGrid.AppendProperty(lengthCategoryEnumerator, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propertyEnumerator.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        propertyEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'range low
        propertyEnumerator = propGrid.AppendProperty(lengthCategoryEnumerator, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propertyEnumerator.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        propertyEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'distribution
        propertyEnumerator = propGrid.AppendProperty(lengthCategoryEnumerator, Enums.PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        propertyEnumerator.property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnumerator.property.Value.Look = New PropertyRadioButtonLook

        'equivalent to number of properties displayed
        propertyEnumerator.property.HeightMultiplier = propertyEnumerator.property.Value.GetDisplayedValues.Length
        propertyEnumerator.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propertyEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'decimals
        propertyEnumerator = propGrid.AppendProperty(lengthCategoryEnumerator, 8002, "Decimals", Me, "Decimals", "")
        propertyEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        propertyEnumerator.Property.Comment = "Sets the number of decimal places in each number."

        'round
        propertyEnumerator = propGrid.AppendProperty(lengthCategoryEnumerator, Enums.PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propertyEnumerator.Property.Value.Look = New PropertyCheckboxLook

        propertyEnumerator.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propertyEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub
End Class
