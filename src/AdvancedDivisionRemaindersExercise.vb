' Builds a long-division exercise whose answer is a whole-number quotient followed by a remainder.
' It also defines two settings classes that hold the range, distribution and rounding options for
' the dividend and divisor and expose them to a property grid. The exercise keeps the dividend and
' divisor as the first and second numbers of its NumberGroup and writes the answer text into the
' group's Solution. Layout must run in order: CreateStructure, then RefreshStructureFormat to fill
' and measure labels, then CalculateDimensions, then SetLocationLeft and SetLocationTop.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Math
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Represents one Advanced Division exercise with remainder format, which has a divisor with more than one digit (and that digit is larger than 1).
''' </summary>
Public Class AdvancedDivisionRemaindersExercise
	Inherits LabelLineExercise

#Region "Construction"
	''' <summary>Constructor.</summary>
       ''' <param name="numberGroup">Specifies a NumberGroup instance.</param>
	Public Sub New(ByVal numberGroup As NumberGroup)
		MyBase.New(numberGroup)
	End Sub
#End Region

#Region "Methods - Public"
	''' <summary>
	''' Calculates the solution for the exercise.
	''' </summary>
	Public Overrides Sub CalculateSolution()
		' The dividend is read from position 0 and the divisor from position 1 of the NumberGroup;
		' RefreshStructureFormat and the layout code use the same order.
		Dim dividend As Number = Me.NumberGroup.Numbers(0)
		Dim divisor As Number = Me.NumberGroup.Numbers(1)

		' A zero divisor gives a quotient of 0 rather than a division error, so the remainder
		' below becomes the whole dividend; for example, 57 and 0 give quotient 0 and remainder
		' 57.
		If divisor.DecimalValue = 0 Then
			Me.NumberGroup.Solution.DecimalValue = 0
		Else
			' Decimal.Truncate drops the fraction toward zero, so 1234 / 56 = 22.03... gives 22,
			' and -7 / 2 gives -3, not -4.
			Me.NumberGroup.Solution.DecimalValue = Decimal.Truncate(dividend.DecimalValue / divisor.DecimalValue)
		End If

		' The remainder is the dividend minus quotient times divisor: 1234 - 22 × 56 = 2. Because
		' the quotient is truncated toward zero, the remainder takes the dividend's sign: -7 - (-3
		' × 2) = -1.
		Dim remainder As Decimal = dividend.DecimalValue - (Me.NumberGroup.Solution.DecimalValue * divisor.DecimalValue)
		' The quotient's formatting is applied first so that the remainder suffix below extends
		' the quotient's FormattedValue.
		Me.NumberGroup.Solution.SetFormatting()

		' Only the dividend's Currency flag decides how the remainder is printed. A non-currency
		' remainder is appended as current-culture number text after " R".
		If Not Me.NumberGroup.Numbers(0).Currency Then
			Me.NumberGroup.Solution.FormattedValue &= " R" & remainder.ToString(CultureInfo.CurrentCulture)
		Else
			' A currency remainder is scaled by 0.01 and then formatted as two-decimal currency,
			' so 125 is shown as the culture's currency form of 1.25. This matches Edit, which
			' brings currency input to two decimal places before removing decimals.
			remainder = remainder * 0.01
			Me.NumberGroup.Solution.FormattedValue &= " R" & remainder.ToString("C2", CultureInfo.CurrentCulture)
		End If
	End Sub

       ''' <summary>
       ''' Creates the structure for the exercise - the number and placement of Labels and Lines.
       ''' </summary>
       Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
           ' Reset the global Orientation variable.
           Me.Orientation = orientation

           ' Clear any unused Labels and Lines that existed for previous orientation.
           Me.Labels.Clear()
           ' Emptying both collections leaves only the new orientation's labels and lines.
           ' CalculateInnerWidthHorizontal sums every label by index, so leftover labels would
           ' widen the exercise.
           Me.Lines.Clear()

           ' Generate Labels and Lines for the exercise.
           If Me.Orientation = OrientationEnumeration.Vertical Then
               Me.CreateNewStructureVertical()
           Else
               Me.CreateNewStructureHorizontal()
           End If
       End Sub

       ''' <summary>
       ''' Creates the structure for VERTICAL orientation.
       ''' </summary>
       Private Sub CreateNewStructureVertical()
           ' DIVISOR.
           Dim label As New XLabel()
           ' The vertical layout has three right-aligned labels and a bracket line, and no operand
           ' or equals labels. Code that reads those two labels must first check for horizontal
           ' orientation.
           label.Alignment = StringAlignment.Far
           Me.Labels.Add(label, "divisor", "number")

           ' DIVIDEND.
           label = New XLabel()
           label.Alignment = StringAlignment.Far
           Me.Labels.Add(label, "dividend", "number")

           ' ANSWER.
           label = New XLabel()
           label.Alignment = StringAlignment.Far
           Me.Labels.Add(label, "answer")

           ' DIVIDER.
           Dim line As New XLine()
           ' The "division" style is the bracket whose ArmHeight and ArmDepth are set by the
           ' vertical top-placement methods.
           line.Style = "division"
           Me.Lines.Add(line, "divider")
       End Sub

       ''' <summary>
       ''' Creates the structure for HORIZONTAL orientation.
       ''' </summary>
       Private Sub CreateNewStructureHorizontal()
           ' DIVIDEND.
           Dim label As New XLabel()
           ' The horizontal labels are added in reading order (dividend, operand, divisor, equals,
           ' answer), the same order SetLocationLeftHorizontal places them.
           label.Alignment = StringAlignment.Far
           Me.Labels.Add(label, "dividend", "number")

           ' OPERAND.
           label = New XLabel()
           label.Alignment = StringAlignment.Far
           Me.Labels.Add(label, "operand")

           ' DIVISOR.
           label = New XLabel()
           label.Alignment = StringAlignment.Far
           Me.Labels.Add(label, "divisor", "number")

           ' EQUALS.
           label = New XLabel()
           label.Alignment = StringAlignment.Far
           Me.Labels.Add(label, "equals")

           ' ANSWER.
           label = New XLabel()
           label.Alignment = StringAlignment.Far
           Me.Labels.Add(label, "answer")

           ' ANSWER LINE.
           Dim line As New XLine()
           ' The answer line keeps its default style; its ends are set by the horizontal placement
           ' methods.
           Me.Lines.Add(line, "answerLine")
       End Sub

	''' <summary>
	''' Set the format of all Labels and Lines based on new font and color settings.
	''' </summary>
	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		' Each label gets its text, font and color and then CalculateDimensions. This must happen
		' before the exercise's own CalculateDimensions, whose sums read each label's Width and
		' Height.
		Dim tempLabel As XLabel = Me.Labels("divisor")
		tempLabel.Text = Me.NumberGroup.Numbers(1).FormattedValue
		Dim i As Integer
		i += 1
		tempLabel.Font = font
		tempLabel.Color = color
		tempLabel.CalculateDimensions()
		tempLabel = Me.Labels("dividend")
		tempLabel.Text = Me.NumberGroup.Numbers(0).FormattedValue
		i += 1
		tempLabel.Font = font
		tempLabel.Color = color
		tempLabel.CalculateDimensions()

		' Operand and equals labels are created only by the horizontal structure, so they are
		' filled only in that orientation.
		If Me.Orientation = OrientationEnumeration.Horizontal Then
			tempLabel = Me.Labels("operand")
			' The division symbol text comes from Utilities.GetHorizontalDivisionFormat and the
			' equals sign from a string resource.
			tempLabel.Text = Utilities.GetHorizontalDivisionFormat()
			tempLabel.Font = font
			tempLabel.Color = color
			tempLabel.CalculateDimensions()
			tempLabel = Me.Labels("equals")
			tempLabel.Text = My.Resources.SymbolEquivalent
			tempLabel.Font = font
			tempLabel.Color = color
			tempLabel.CalculateDimensions()
		End If

		' The answer uses keyColor instead of color. Its text is the Solution's FormattedValue, so
		' CalculateSolution must already have run for the quotient and remainder to appear.
		tempLabel = Me.Labels("answer")
		tempLabel.Text = Me.NumberGroup.Solution.FormattedValue
		tempLabel.Font = font
		tempLabel.Color = keyColor
		tempLabel.CalculateDimensions()

		Dim tempLine As XLine

		' Lines take the plain color and are not measured; their extents are set during placement.
		For Each tempLine In Me.Lines
			tempLine.Color = color
		Next
	End Sub

	''' <summary>
	''' Sets the formatting for the Labels that will be in the Key.
	''' </summary>
	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		' Only the answer label is key-colored, matching RefreshStructureFormat, so a key color
		' change needs no remeasuring.
		Me.Labels("answer").Color = keyColor
	End Sub

	''' <summary>
	''' Calculates the height and width of the Exercise's inner white box based on the dimensions of its components.
	''' </summary>
	Public Overrides Sub CalculateDimensions()
		' Both branches read the label sizes set by RefreshStructureFormat. The vertical placement
		' in SetLocationLeft then reads the InnerWidth computed here.
		If Me.Orientation = OrientationEnumeration.Vertical Then
			Me.CalculateInnerWidthVertical()
			Me.CalculateInnerHeightVertical()
		Else
			Me.CalculateInnerWidthHorizontal()
			Me.CalculateInnerHeightHorizontal()
		End If
	End Sub

	''' <summary>
	''' Calculate the inner width for VERTICAL orientation.
	''' </summary>
	Private Sub CalculateInnerWidthVertical()
		Dim width As Integer = 0

		' The vertical width is the wider of dividend and answer, plus the divisor, plus a 4-pixel
		' gap. For example, dividend 40, answer 30 and divisor 20 give 40 + 20 + 4 = 64.
		If Me.Labels("dividend").Width >= Me.Labels("answer").Width Then
			width = Me.Labels("dividend").Width
		Else
			width = Me.Labels("answer").Width
		End If

		' This 4 is the same gap SetLocationLeftVertical leaves between divisor and dividend, so
		' the two values must change together.
		width += Me.Labels("divisor").Width + 4

		Me.InnerWidth = width
		' OuterWidth adds the exercise-numbering area to the inner width.
		Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
	End Sub

	''' <summary>
	''' Calculate the inner width for HORIZONTAL orientation.
	''' </summary>
	Private Sub CalculateInnerWidthHorizontal()
		Dim i As Integer = 0
		Dim width As Integer = 0

		' Every label in the collection is counted by index, each followed by a 2-pixel gap.
		' Widths 40, 10, 20, 10 and 30 give 110 + 10 = 120, matching the spacing in
		' SetLocationLeftHorizontal.
		For i = 0 To Me.Labels.Count - 1
			width += Me.Labels(i).Width
			width += 2
		Next

		Me.InnerWidth = width
		Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
	End Sub

	''' <summary>
	''' Calculate the inner height for VERTICAL orientation.
	''' </summary>
	Private Sub CalculateInnerHeightVertical()
		Dim height As Integer = 0
		' The vertical height stacks the answer row above the dividend row with 2 extra pixels.
		' The divisor shares the dividend's row, so it is not added.
		height = Me.Labels("answer").Height + Me.Labels("dividend").Height + 2
		Me.InnerHeight = height
	End Sub

	''' <summary>
	''' Calculate the inner height for HORIZONTAL orientation.
	''' </summary>
	Private Sub CalculateInnerHeightHorizontal()
		Dim height As Integer = 0
		' All horizontal labels sit on one row, so the answer's height alone is used.
		height = Me.Labels("answer").Height
		Me.InnerHeight = height
	End Sub

	''' <summary>
	''' Sets the left coordinates for Labels and Lines.
	''' </summary>
	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		' Base placement runs first. The vertical format in ApplicationSettings then chooses the
		' standard or non-standard layout, and SetLocationTop makes the same choice so both axes
		' agree.
		MyBase.SetLocationLeft(left, columnWidth)
		If Me.Orientation = OrientationEnumeration.Vertical Then
			If ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard Then
				Me.SetLocationLeftVertical(left)
			Else
				Me.SetLocationLeftVerticalNonStandard(left)
			End If
		Else
			Me.SetLocationLeftHorizontal(left, columnWidth)
		End If
	End Sub

	''' <summary>
	''' Set the left coordinate for VERTICAL orientation.
	''' </summary>
	Private Sub SetLocationLeftVertical(ByVal left As Integer)
		Dim tempLabel As XLabel

		' The wider of dividend and answer is right-aligned to the inner area's right edge, and
		' the other shares its left edge. With left 0, numbering width 10, InnerWidth 64 and
		' dividend width 40, both start at 34, and the divisor starts at 34 - 20 - 4 = 10, the
		' start of the inner area.
		If Me.Labels("dividend").Width >= Me.Labels("answer").Width Then
			tempLabel = Me.Labels("dividend")
			tempLabel.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - tempLabel.Width
			tempLabel = Me.Labels("answer")
			tempLabel.Left = Me.Labels("dividend").Left
		Else
			tempLabel = Me.Labels("answer")
			tempLabel.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - tempLabel.Width
			tempLabel = Me.Labels("dividend")
			tempLabel.Left = Me.Labels("answer").Left
		End If

		tempLabel = Me.Labels("divisor")
		tempLabel.Left = Me.Labels("dividend").Left - tempLabel.Width - 4
		' The bracket starts 2 pixels left of the dividend, inside the 4-pixel gap, and ends at
		' the dividend's right edge.
		Me.Lines("divider").X1 = Me.Labels("dividend").Left - 2
		Me.Lines("divider").X2 = Me.Labels("dividend").Left + Me.Labels("dividend").Width
	End Sub

	''' <summary>
	''' Set the left coordinate for VERTICAL orientation.
	''' </summary>
	Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
		' The non-standard layout puts the dividend at the inner area's left edge, the divisor 2
		' pixels to its right, and the answer directly under the divisor.
		Me.Labels("dividend").Left = left + Me.ExerciseNumberingAreaWidth
		Me.Labels("divisor").Left = Me.Labels("dividend").Left + Me.Labels("dividend").Width + 2
		Me.Labels("answer").Left = Me.Labels("divisor").Left
		Dim width As Integer

		' The divider spans whichever of answer and divisor is wider, starting from their shared
		' left edge.
		If Me.Labels("answer").Width > Me.Labels("divisor").Width Then
			width = Me.Labels("answer").Width
		Else
			width = Me.Labels("divisor").Width
		End If

		Me.Lines("divider").X1 = Me.Labels("divisor").Left
		Me.Lines("divider").X2 = Me.Labels("divisor").Left + width
	End Sub

	''' <summary>
	''' Set the left coordinate for HORIZONTAL orientation.
	''' </summary>
	Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
		' pos moves left to right: each label is placed at the running position, which then
		' advances by the label's width plus 2. This is the same spacing
		' CalculateInnerWidthHorizontal counts.
		Dim pos As Integer = left + Me.ExerciseNumberingAreaWidth
		Dim tempLabel As XLabel = Me.Labels("dividend")
		tempLabel.Left = pos
		pos += tempLabel.Width + 2
		tempLabel = Me.Labels("operand")
		tempLabel.Left = pos
		pos += tempLabel.Width + 2
		tempLabel = Me.Labels("divisor")
		tempLabel.Left = pos
		pos += tempLabel.Width + 2
		tempLabel = Me.Labels("equals")
		tempLabel.Left = pos
		pos += tempLabel.Width + 2
		tempLabel = Me.Labels("answer")
		tempLabel.Left = pos
		pos += tempLabel.Width + 2

		' The answer line runs from the answer's left edge to the column's right edge at left +
		' columnWidth, so its length depends on the column rather than on the answer text.
		Me.Lines("answerLine").X1 = Me.Labels("answer").Left
		Me.Lines("answerLine").X2 = left + columnWidth
	End Sub

	''' <summary>
	''' Sets the top coordinates for Labels and Lines.
	''' </summary>
	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		' Base placement runs first, then the same ApplicationSettings format choice as in
		' SetLocationLeft.
		MyBase.SetLocationTop(top)
		If Me.Orientation = OrientationEnumeration.Vertical Then
			If ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard Then
				Me.SetLocationTopVertical(top)
			Else
				Me.SetLocationTopVerticalNonStandard(top)
			End If
		Else
			Me.SetLocationTopHorizontal(top)
		End If
	End Sub

	''' <summary>
	''' Set the top coordinate for VERTICAL orientation.
	''' </summary>
	Private Sub SetLocationTopVertical(ByVal top As Integer)
		Dim pos As Integer = top
		' The answer takes the top row at the exercise's Top. Divisor and dividend share the next
		' row, one answer-height lower.
		Dim tempLabel As XLabel = Me.Labels("answer")
		tempLabel.Top = Me.Top
		pos += tempLabel.Height
		tempLabel = Me.Labels("divisor")
		tempLabel.Top = pos
		tempLabel = Me.Labels("dividend")
		tempLabel.Top = pos
		' The bracket bar sits 1 pixel above the dividend. Its arm is 80% and its depth 10% of the
		' dividend's height, so a 20-pixel label gives 16 and 2, with CInt rounding any fraction.
		Me.Lines("divider").Y1 = Me.Labels("dividend").Top - 1
		Me.Lines("divider").Y2 = Me.Labels("dividend").Top - 1
		Me.Lines("divider").ArmHeight = CInt(Me.Labels("dividend").Height * 0.8)
		Me.Lines("divider").ArmDepth = CInt(Me.Labels("dividend").Height * 0.1)
	End Sub

	''' <summary>
	''' Set the top coordinate for VERTICAL orientation.
	''' </summary>
	Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)
		' Dividend and divisor share the top row, and the answer sits below the divisor. The
		' divider is drawn 1 pixel above the answer, and its arm is 80% of the divisor's height.
		Me.Labels("dividend").Top = top
		Me.Labels("divisor").Top = top
		Me.Labels("answer").Top = top + Me.Labels("divisor").Height
		Me.Lines("divider").Y1 = Me.Labels("answer").Top - 1
		Me.Lines("divider").Y2 = Me.Labels("answer").Top - 1
		Me.Lines("divider").ArmHeight = CInt(Me.Labels("divisor").Height * 0.8)
	End Sub

	''' <summary>
	''' Set the top coordinate for HORIZONTAL orientation.
	''' </summary>
	Private Sub SetLocationTopHorizontal(ByVal top As Integer)
		' All labels share the row at top, and the answer line is drawn along the bottom edge of
		' the answer label.
		Me.Top = top
		Dim tempLabel As XLabel

		For Each tempLabel In Me.Labels
			tempLabel.Top = top
		Next
		Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
		Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + Me.Labels("answer").Height
	End Sub

	''' <summary>
	''' Outputs XML used by Worksheet Generator.
	''' </summary>
	Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		' A null writer is returned unchanged and nothing is written.
		If writer IsNot Nothing Then
			writer.WriteStartElement("exercise")

			Dim i As Integer

			' One number element is written per number, in NumberGroup order. GeneratedValue and
			' DecimalPlaces use the invariant culture so the XML does not depend on the user's
			' locale. The solution is not written.
			For i = 0 To Me.NumberGroup.Numbers.Count - 1
				writer.WriteStartElement("number")
				writer.WriteAttributeString("value", Me.NumberGroup.Numbers(i).GeneratedValue.ToString(CultureInfo.InvariantCulture))
				writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers(i).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
				writer.WriteEndElement()
			Next

			writer.WriteEndElement()
		End If

		Return writer
	End Function

	''' <summary>
	''' Launches the Exercise Editor dialog, which allows the user to customize the exercise.
	''' </summary>
	''' <returns>True if a change has been made.</returns>
	Public Overrides Function Edit() As Boolean
		Dim i As Integer
		' The group box shows the exercise number. One text box per number is filled and enabled
		' in NumberGroup order, so TextBoxArray needs at least as many boxes as there are numbers.
		Using editor As New AdvancedDivisionEditor()
		editor.GroupBox1.Text = Me.ExerciseNumber.Text

		Dim n As Number

		For Each n In Me.NumberGroup.Numbers
			' CStr uses the current culture, the same culture CDec uses when the text is read
			' back.
			editor.TextBoxArray(i).Text = CStr(n.DecimalValue)
			editor.TextBoxArray(i).Enabled = True
			i += 1
		Next

		Dim result As DialogResult = editor.ShowDialog()

		' Edited values are applied only when the dialog returns OK.
		If result = DialogResult.OK Then
			Dim dec As Decimal
			i = 0

			For Each n In Me.NumberGroup.Numbers
				' An empty box sets the number to 0. Any other text is parsed with CDec, which
				' throws for text it cannot convert.
				If editor.TextBoxArray(i).Text <> String.Empty Then
					dec = CDec(editor.TextBoxArray(i).Text)
					n.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(dec)

					' Currency input is brought to two decimal places before decimals are removed:
					' "3.5" has one place and becomes 35, and "3" has none and becomes 300. Both
					' are then recorded as having 2 decimal places.
					If n.Currency Then
						If n.DecimalPlaces = 1 Then
							dec = dec * 10
						End If

						If n.DecimalPlaces = 0 Then
							dec = dec * 100
						End If

						n.DecimalPlaces = 2
					End If
					n.GeneratedValue = Utilities.RemoveDecimals(dec)
				Else
					n.GeneratedValue = 0
				End If
				' ModifiedValue is reset to the new GeneratedValue and formatting is refreshed
				' before CalculateSolution, so the answer text reflects the edited numbers.
				n.ModifiedValue = n.GeneratedValue
				n.SetDecimalFormatting()
				i += 1
			Next
			Me.CalculateSolution()
			Return True
		End If
		End Using
	End Function

	''' <summary>Uses MemberwiseClone() then makes the copy a deep clone.</summary>
	Public Overrides Function Clone() As Object
		' The memberwise copy is passed to the base Clone overload, and that overload's result is
		' returned as the clone.
		Dim exercise As AdvancedDivisionRemaindersExercise = CType(Me.MemberwiseClone(), AdvancedDivisionRemaindersExercise)
		exercise = CType(MyBase.Clone(exercise), AdvancedDivisionRemaindersExercise)

		Return exercise
	End Function
#End Region
End Class

''' <summary>
''' This class encapsulates the properties used to create Dividends in an AdvancedDivisionRemaindersExercise.
''' </summary>
<Serializable()> _
Public Class RemaindersDividendProperties
	Implements ICloneable

#Region "Private Variables"
	''' <summary>
	''' By default dividends range from 100 to 999, with normal distribution and rounding off.
	''' </summary>
	Private _rangeHigh As Int64 = 999
	Private _rangeLow As Int64 = 100
	Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
	Private _round As Boolean
#End Region

#Region "Methods - Public"
	''' <summary>Makes a shallow copy of this object.</summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		' This shallow copy is fully independent because all four fields are value types.
		Return CType(Me.MemberwiseClone(), RemaindersDividendProperties)
	End Function
#End Region

#Region "Properties"
	''' <summary>
	''' These validator bounds are repeated in the rangeText built by GetProperties, so the two must
	''' be kept in step.
	''' </summary>
	<PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {-9999999999999L, 9999999999999L}), Browsable(True)> _
	Public Property RangeHigh() As Int64
		Get
			Return Me._rangeHigh
		End Get
		Set(ByVal Value As Int64)
			Me._rangeHigh = Value
		End Set
	End Property

	<PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {-9999999999999L, 9999999999999L}), Browsable(True)> _
	Public Property RangeLow() As Int64
		Get
			Return Me._rangeLow
		End Get
		Set(ByVal Value As Int64)
			Me._rangeLow = Value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
	Public Property Distribution() As DistributionEnumeration
		Get
			Return Me._distribution
		End Get
		Set(ByVal Value As DistributionEnumeration)
			Me._distribution = Value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
	Public Property Round() As Boolean
		Get
			Return Me._round
		End Get
		Set(ByVal Value As Boolean)
			Me._round = Value
		End Set
	End Property
#End Region

#Region "Methods - Property Grid"
	''' <summary>
	''' Child properties from the PropertyGrid are able to be added here.
	''' </summary>
	''' <param name="propGrid">Specifies the PropertyGrid control.</param>
	''' <param name="categoryEnum">Specifies the Category.</param>
	''' <param name="subcategoryName">Specifies the name of the Subcategory.</param>
	Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
		' A null grid throws ArgumentNullException. Otherwise a subcategory is appended under
		' categoryEnum, and the four properties are bound to this instance by property name.
		If propGrid Is Nothing Then
			Throw New ArgumentNullException("propGrid")
		Else
			Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
			Dim propertyEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
			subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)
			' The range text uses the same bounds as the validator attributes, formatted with the
			' current culture's digit grouping.
			Dim rangeText As String = (-9999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999L).ToString("N0", CultureInfo.CurrentCulture)
			propertyEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
			propertyEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
			propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			propertyEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
			propertyEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
			propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			propertyEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
			propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			propertyEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
			' HeightMultiplier is set to the number of displayed values, which is two (Normal and
			' Balanced), so each radio button gets its own row.
			propertyEnum.Property.HeightMultiplier = propertyEnum.Property.Value.GetDisplayedValues().Length
			propertyEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
			propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			propertyEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
			propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			propertyEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
			propertyEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
			propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		End If
	End Sub
#End Region
End Class

''' <summary>
''' This class encapsulates the properties used to create Divisors in an AdvancedDivisionRemaindersExercise.
''' </summary>
<Serializable()> _
Public Class RemaindersDivisorProperties
	Implements ICloneable

#Region "Private Variables"
	''' <summary>
	''' By default divisors range from 10 to 99, inside validator bounds of -99,999 to 99,999.
	''' </summary>
	Private _rangeHigh As Int64 = 99
	Private _rangeLow As Int64 = 10
	Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
	Private _round As Boolean
#End Region

#Region "Methods - Public"
	''' <summary>Makes a shallow copy of this object.</summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		' As with the dividend settings, this shallow copy is independent because every field is a
		' value type.
		Return CType(Me.MemberwiseClone(), RemaindersDivisorProperties)
	End Function
#End Region

#Region "Properties"
	<Browsable(True), PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {-99999L, 99999L})> _
	Public Property RangeHigh() As Int64
		Get
			Return Me._rangeHigh
		End Get
		Set(ByVal Value As Int64)
			Me._rangeHigh = Value
		End Set
	End Property

	<PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {-99999L, 99999L}), Browsable(True)> _
	Public Property RangeLow() As Int64
		Get
			Return Me._rangeLow
		End Get
		Set(ByVal Value As Int64)
			Me._rangeLow = Value
		End Set
	End Property

	<PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}), Browsable(True)> _
	Public Property Distribution() As DistributionEnumeration
		Get
			Return Me._distribution
		End Get
		Set(ByVal Value As DistributionEnumeration)
			Me._distribution = Value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
	Public Property Round() As Boolean
		Get
			Return Me._round
		End Get
		Set(ByVal Value As Boolean)
			Me._round = Value
		End Set
	End Property
#End Region

#Region "Methods - Property Grid"
	''' <summary>
	''' Child properties from the PropertyGrid are able to be added here.
	''' </summary>
	''' <param name="propGrid">Specifies the PropertyGrid control.</param>
	''' <param name="categoryEnum">Specifies the Category.</param>
	''' <param name="subcategoryName">Specifies the name of the Subcategory.</param>
	Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
		If propGrid Is Nothing Then
			Throw New ArgumentNullException("propGrid")
		Else
			Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
			Dim propertyEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
			subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, PropertyIdEnumeration.General, subcategoryName)
			' This text mirrors the -99,999 to 99,999 validator bounds on RangeHigh and RangeLow,
			' so they must change together.
			Dim rangeText As String = (-99999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (99999).ToString("N0", CultureInfo.CurrentCulture)
			propertyEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
			propertyEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
			propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			propertyEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
			propertyEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
			propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			propertyEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
			propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			propertyEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
			propertyEnum.Property.HeightMultiplier = propertyEnum.Property.Value.GetDisplayedValues().Length
			propertyEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
			propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			propertyEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
			propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			propertyEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
			propertyEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
			' The divisor's Round property is tagged ExerciseSetUpdate; its other three properties
			' and all four dividend properties are tagged ExerciseSetGenerate.
			propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		End If
	End Sub
#End Region
End Class
