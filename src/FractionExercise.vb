' Lays out and draws one two-operand fraction exercise, either stacked vertically or in a single
' horizontal row. CreateStructure must run first: it rebuilds the keyed labels and lines for the
' chosen orientation. CalculateDimensions then measures the three fractions and the labels to set
' the inner and outer sizes. SetLocationLeft and SetLocationTop place every part from those sizes,
' and the Adjust methods shift the placed parts afterwards. UpdateValues copies the first two
' fractions of a FractionGroup into Fraction1 and Fraction2 and leaves Solution unchanged;
' Solution is drawn only when the key is requested.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Enums

Public MustInherit Class FractionExercise
	Inherits Exercise

	''' <summary>
	''' Labels and lines are looked up by key. Every key read by the layout code must have been
	''' added by the CreateNewStructure method for the current orientation: only the vertical layout
	''' has "divider", and only the horizontal layout has "equals".
	''' </summary>
	Private _lines As XLineCollection = New XLineCollection
	Public ReadOnly Property Lines() As XLineCollection
		Get
			Return _lines
		End Get
	End Property

	Private _labels As XLabelCollection = New XLabelCollection
	Public ReadOnly Property Labels As XLabelCollection
		Get
			Return _labels
		End Get
	End Property

	Private _fraction1 As XFraction = New XFraction
	Public Property Fraction1() As XFraction
		Get
			Return _fraction1
		End Get
		Set(ByVal value As XFraction)
			_fraction1 = value
		End Set
	End Property

	Private _fraction2 As XFraction = New XFraction
	Public Property Fraction2() As XFraction
		Get
			Return _fraction2
		End Get
		Set(ByVal value As XFraction)
			_fraction2 = value
		End Set
	End Property

	Private _solution As XFraction = New XFraction
	Public Property Solution() As XFraction
		Get
			Return _solution
		End Get
		Set(ByVal value As XFraction)
			_solution = value
		End Set
	End Property

	''' <summary>
	''' This field has no default, and WriteXml and Clone dereference it, so it must be assigned
	''' before either is called.
	''' </summary>
	Private _fractionValueGroup As FractionGroup
	Public Property FractionValueGroup() As FractionGroup
		Get
			Return _fractionValueGroup
		End Get
		Set(ByVal value As FractionGroup)
			_fractionValueGroup = value
		End Set
	End Property

	Protected Sub New()
		MyBase.New()
	End Sub

	Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, _
		ByVal color As Color, ByVal keyColor As Color)

	''' <summary>
	''' The group must hold at least two fractions, because indexes 0 and 1 are read. Integer parts
	''' are widened to Decimal for SetValues, and the group itself is not stored in
	''' FractionValueGroup.
	''' </summary>
	Public Sub UpdateValues(ByVal fractionValueGroup As FractionGroup)

		Dim numerator As Integer
		Dim denominator As Integer
		Dim wholeNumber As Integer

		numerator = fractionValueGroup.Fractions(0).Numerator
		denominator = fractionValueGroup.Fractions(0).Denominator
		wholeNumber = fractionValueGroup.Fractions(0).WholeNumber
		Fraction1.SetValues(CType(numerator, Decimal), CType(denominator, Decimal), _
			CType(wholeNumber, Decimal))

		numerator = fractionValueGroup.Fractions(1).Numerator
		denominator = fractionValueGroup.Fractions(1).Denominator
		wholeNumber = fractionValueGroup.Fractions(1).WholeNumber
		Fraction2.SetValues(CType(numerator, Decimal), CType(denominator, Decimal), _
			CType(wholeNumber, Decimal))

	End Sub

	''' <summary>
	''' Clearing both collections discards every earlier label and line position, so
	''' CalculateDimensions and both SetLocation calls have to run again after this.
	''' </summary>
	Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
		Me.Orientation = orientation

		Labels.Clear()
		Lines.Clear()

		If Me.Orientation = OrientationEnumeration.Vertical Then
			CreateNewStructureVertical()
		Else
			CreateNewStructureHorizontal()
		End If

	End Sub

	''' <summary>
	''' The operand label stands to the left of the stack; "divider" goes under the second operand
	''' and "answerLine" under the solution.
	''' </summary>
	Private Sub CreateNewStructureVertical()
		Dim label As XLabel
		Dim line As XLine

		label = New XLabel
		Labels.Add(label, "operand")

		line = New XLine
		Lines.Add(line, "divider")
		line = New XLine
		Lines.Add(line, "answerLine")
	End Sub

	Private Sub CreateNewStructureHorizontal()
		Dim label As XLabel
		Dim line As XLine

		label = New XLabel
		Labels.Add(label, "operand")

		label = New XLabel
		Labels.Add(label, "equals")

		line = New XLine
		Lines.Add(line, "answerLine")
	End Sub

	''' <summary>
	''' Fractions and labels are measured first, because the inner-size methods below read their
	''' Width and Height.
	''' </summary>
	Public Overrides Sub CalculateDimensions()
		Fraction1.CalculateDimensions()
		Fraction2.CalculateDimensions()
		Solution.CalculateDimensions()

		For Each label In Labels
			label.CalculateDimensions()
		Next

		If Me.Orientation = OrientationEnumeration.Vertical Then
			CalculateInnerWidthVertical()
			CalculateInnerHeightVertical()
		Else
			CalculateInnerWidthHorizontal()
			CalculateInnerHeightHorizontal()
		End If

	End Sub

	''' <summary>
	''' The widest whole-number column plus the widest fraction column, the operand label and the
	''' spacer. For example, 10 + 20 + 8 + OperandSpacer; the outer width adds the numbering area.
	''' </summary>
	Private Sub CalculateInnerWidthVertical()
		Dim width As Integer = 0

		width += AcquireMaxWholeNumberWidth()
		width += AcquireMaxFractionWidth()
		width += Labels("operand").Width
		width += OperandSpacer

		Me.InnerWidth = width
		Me.OuterWidth = width + ExerciseNumberingAreaWidth
	End Sub

	''' <summary>
	''' Five parts with 2-unit gaps between them. For example, fractions 30 wide and labels 10 wide
	''' give 30+2+10+2+30+2+10+2+30 = 116.
	''' </summary>
	Private Sub CalculateInnerWidthHorizontal()
		Dim width As Integer
		width += Fraction1.Width
		width += 2
		width += Labels("operand").Width
		width += 2
		width += Fraction2.Width
		width += 2
		width += Labels("equals").Width
		width += 2
		width += Solution.Width

		Me.InnerWidth = width
		Me.OuterWidth = width + ExerciseNumberingAreaWidth
	End Sub

	''' <summary>
	''' The two operands and the solution are stacked, so their heights add.
	''' </summary>
	Private Sub CalculateInnerHeightVertical()
		Dim height As Integer = 0
		height += Fraction1.Height
		height += Fraction2.Height
		height += Solution.Height

		Me.InnerHeight = height
	End Sub

	''' <summary>
	''' The row height is taken from the solution alone.
	''' </summary>
	Private Sub CalculateInnerHeightHorizontal()
		Me.InnerHeight = Solution.Height
	End Sub

	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		If Me.Orientation = OrientationEnumeration.Vertical Then
			SetLocationLeftVertical(left)
		Else
			SetLocationLeftHorizontal(left, columnWidth)
		End If

	End Sub

	Private Sub SetLocationLeftVertical(ByVal left As Integer)
		Dim verticalCenter As Integer
		Dim denominatorLeft As Integer
		Dim currentLeft As Integer = left
		currentLeft += ExerciseNumberingAreaWidth

		Labels("operand").Left = currentLeft

		' Because \ binds tighter than +, only the fraction width is halved. For example, a
		' denominatorLeft of 50 and a widest fraction of 21 give a center of 50 + 10 = 60.
		denominatorLeft = currentLeft + Labels("operand").Width + OperandSpacer + AcquireMaxWholeNumberWidth()
		verticalCenter = denominatorLeft + AcquireMaxFractionWidth() \ 2

		Fraction1.SetVerticalLeft(denominatorLeft, verticalCenter)
		Fraction2.SetVerticalLeft(denominatorLeft, verticalCenter)
		Solution.SetVerticalLeft(denominatorLeft, verticalCenter)

		' Both lines span the full inner width, starting just past the numbering area.
		Lines("divider").X1 = currentLeft
		Lines("divider").X2 = currentLeft + Me.InnerWidth
		Lines("answerLine").X1 = currentLeft
		Lines("answerLine").X2 = currentLeft + Me.InnerWidth
	End Sub

	''' <summary>
	''' Walks left to right, placing each part and then advancing past its width plus a 2-unit gap,
	''' in the same order as CalculateInnerWidthHorizontal. The answer line runs from the solution's
	''' left edge to the column's right edge, whatever the solution's width.
	''' </summary>
	Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
		Dim currentLeft As Integer = left
		currentLeft += ExerciseNumberingAreaWidth

		Fraction1.SetHorizontalLeft(currentLeft)
		currentLeft += Fraction1.Width
		currentLeft += 2

		Labels("operand").Left = currentLeft
		currentLeft += Labels("operand").Width
		currentLeft += 2

		Fraction2.SetHorizontalLeft(currentLeft)
		currentLeft += Fraction2.Width
		currentLeft += 2

		Labels("equals").Left = currentLeft
		currentLeft += Labels("equals").Width
		currentLeft += 2

		Solution.SetHorizontalLeft(currentLeft)
		Lines("answerLine").X1 = currentLeft
		Lines("answerLine").X2 = left + columnWidth
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		If Me.Orientation = OrientationEnumeration.Vertical Then
			SetLocationTopVertical(top)
		Else
			SetLocationTopHorizontal(top)
		End If
	End Sub

	''' <summary>
	''' Each part starts at the bottom of the one above it, and the solution begins exactly at the
	''' divider. The operand label is centered on Fraction2's own divider line, so it has to be
	''' placed after Fraction2.SetLocationTop.
	''' </summary>
	Private Sub SetLocationTopVertical(ByVal top As Integer)

		Fraction1.SetLocationTop(top)

		Fraction2.SetLocationTop(Fraction1.Top + Fraction1.Height)

		Lines("divider").Y1 = Fraction2.Top + Fraction2.Height
		Lines("divider").Y2 = Fraction2.Top + Fraction2.Height

		Solution.SetLocationTop(Fraction2.Top + Fraction2.Height)

		Lines("answerLine").Y1 = Solution.Top + Solution.Height
		Lines("answerLine").Y2 = Solution.Top + Solution.Height

		Labels("operand").Top = Fraction2.DividerLine.Y1 - Labels("operand").Height \ 2
	End Sub

	Private Sub SetLocationTopHorizontal(ByVal top As Integer)
		Dim labelTop As Integer

		Fraction1.SetLocationTop(top)
		Fraction2.SetLocationTop(top)
		Solution.SetLocationTop(top)

		' Both labels are centered on the solution's height using the operand label's height. For
		' example, top 100, solution height 40 and label height 16 give 100 + 20 - 8 = 112.
		labelTop = top + Solution.Height \ 2 - Labels("operand").Height \ 2
		Labels("operand").Top = labelTop
		Labels("equals").Top = labelTop

		Lines("answerLine").Y1 = Solution.Top + Solution.Height
		Lines("answerLine").Y2 = Solution.Top + Solution.Height
	End Sub

	''' <summary>
	''' Both ends of every line are shifted, so line lengths are kept.
	''' </summary>
	Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		MyBase.AdjustLocationLeft(leftAdjustment)

		Fraction1.AdjustLocationLeft(leftAdjustment)
		Fraction2.AdjustLocationLeft(leftAdjustment)
		Solution.AdjustLocationLeft(leftAdjustment)

		For Each label In Labels
			label.Left += leftAdjustment
		Next
		For Each Line In Lines
			Line.X1 += leftAdjustment
			Line.X2 += leftAdjustment
		Next
	End Sub

	Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		MyBase.AdjustLocationTop(topAdjustment)

		Fraction1.AdjustLocationTop(topAdjustment)
		Fraction2.AdjustLocationTop(topAdjustment)
		Solution.AdjustLocationTop(topAdjustment)

		For Each label In _labels
			label.Top += topAdjustment
		Next
		For Each line In _lines
			line.Y1 += topAdjustment
			line.Y2 += topAdjustment
		Next
	End Sub

	''' <summary>
	''' Solution keeps its own color here; its color is set only through ApplyKeyColorChange.
	''' </summary>
	Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
		For Each label In _labels
			label.Color = newColor
		Next

		Fraction1.SetColor(newColor)
		Fraction2.SetColor(newColor)

		For Each line In _lines
			line.Color = newColor
		Next
	End Sub

	''' <summary>
	''' Returns the largest of the three whole-number widths. For example, widths 12, 18 and 15 fail
	''' the first test and then return 18; when two widths tie, the value returned is the same
	''' either way.
	''' </summary>
	Public Function AcquireMaxWholeNumberWidth() As Integer
		Dim width1 As Integer = Fraction1.WholeNumber.Width
		Dim width2 As Integer = Fraction2.WholeNumber.Width
		Dim solutionWidth As Integer = Solution.WholeNumber.Width

		If width1 > width2 And width1 > solutionWidth Then
			Return width1
		ElseIf width2 > solutionWidth Then
			Return width2
		Else
			Return solutionWidth
		End If
	End Function

	''' <summary>
	''' Same choice as above, using the widest fraction part of each operand and of the solution.
	''' </summary>
	Public Function AcquireMaxFractionWidth() As Integer
		Dim fractionWidth1 As Integer = Fraction1.MaxFractionWidth
		Dim fractionWidth2 As Integer = Fraction2.MaxFractionWidth
		Dim solutionFractionWidth As Integer = Solution.MaxFractionWidth
		If fractionWidth1 >= fractionWidth2 AndAlso fractionWidth1 >= solutionFractionWidth Then
			Return fractionWidth1
		ElseIf fractionWidth2 >= fractionWidth1 AndAlso fractionWidth2 >= solutionFractionWidth Then
			Return fractionWidth2
		Else
			Return solutionFractionWidth
		End If
	End Function

	''' <summary>
	''' Returning 0 means this exercise never widens the shared answer-line width computed by the
	''' exercise set.
	''' </summary>
	Public Overrides Function AcquireAnswerLabelWidth() As Integer
		Return 0
	End Function

	Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
		Lines("answerLine").Visible = visible
	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
		Me.Solution.SetColor(keyColor)
	End Sub

	''' <summary>
	''' Labels and lines are always drawn; the answer line shows or hides through its Visible flag,
	''' and the solution appears only on the key.
	''' </summary>
	Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
		ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
		ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

		Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

		Fraction1.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
		Fraction2.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
		If drawKey Then
			Solution.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
		End If

		For Each label In _labels
			label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
		Next
		For Each line In _lines
			line.Draw(graphics, offsetLeft, offsetTop, zoom)
		Next
	End Sub

	Public Overrides Function AcquireFormattedSolution() As String
		Return Solution.ToString
	End Function

	''' <summary>
	''' Writes an "exercise" element holding each fraction of FractionValueGroup in order. A Nothing
	''' writer is returned unchanged, with nothing written.
	''' </summary>
	Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		If writer IsNot Nothing Then
			writer.WriteStartElement("exercise")

			For i As Integer = 0 To FractionValueGroup.Fractions.Count - 1
				writer = FractionValueGroup.Fractions.Item(i).WriteXml(writer)
			Next

			writer.WriteEndElement()
		End If
		Return writer
	End Function

	''' <summary>
	''' The caller supplies the new instance, since this class cannot be created directly.
	''' Collections, the value group, all three fractions and the number label are replaced with
	''' clones on that instance.
	''' </summary>
	Public Overloads Function Clone(ByVal clonedExercise As FractionExercise) As FractionExercise

		If clonedExercise Is Nothing Then
			Throw New ArgumentNullException("clonedExercise")
		End If

		clonedExercise._labels = CType(_labels.Clone, XLabelCollection)
		clonedExercise._lines = CType(_lines.Clone, XLineCollection)

		clonedExercise.FractionValueGroup = _
			CType(FractionValueGroup.Clone, FractionGroup)
		clonedExercise.Fraction1 = CType(Fraction1.Clone, XFraction)
		clonedExercise.Fraction2 = CType(Fraction2.Clone, XFraction)
		clonedExercise.Solution = CType(Solution.Clone, XFraction)

		clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

		Return clonedExercise
	End Function

End Class
