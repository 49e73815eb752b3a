Option Strict On

#Region " Imports "

Imports System.Globalization
Imports System.Xml

Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Enums
Imports MRS = ZallaLor.MathResourceStudio
Imports OM = ZallaLor.MathResourceStudio.Math

#End Region

''' <summary>
''' Represents an Advanced Multiplication exercise structure.
''' </summary>
''' <remarks></remarks>
Public Class AdvancedMultiplicationExercise
  Inherits LabelLineExercise

#Region " Constructors "

  ''' <summary>
  ''' Construction only passes the number group to the base class; Labels and Lines are built later
  ''' by CreateStructure.
  ''' </summary>
  Public Sub New(ByVal numberGroup As OM.NumberGroup)

    MyBase.New(numberGroup)

  End Sub
  '--------------------------------------------------------------------------------------------------------------

#End Region

#Region " Methods "

  ''' <summary>
  ''' Given the exercise mathematical parts, calculate the exercise solution.
  ''' </summary>
  Public Overrides Sub CalculateSolution()

    'Calculate the exercise solution
    Dim leftSide As OM.Number = NumberGroup.Numbers(0)
    Dim rightSide As OM.Number = NumberGroup.Numbers(1)

    ' Only the first two numbers are multiplied, so the group must hold at least two; any further
    ' numbers are ignored here.
    NumberGroup.Solution.DecimalValue = leftSide.DecimalValue * rightSide.DecimalValue

    ' The answer takes its currency setting from the first factor only.
    NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
    NumberGroup.Solution.DecimalPadding = False
    ' Padding is off and the decimal count is taken from the product itself, so the key shows the
    ' decimals the product actually has.
    NumberGroup.Solution.DecimalPlaces = OM.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
    NumberGroup.Solution.SetFormatting()

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Create all exercise components and define the general structure.
  ''' </summary>
  ''' <param name="orientation"></param>
  ''' <remarks></remarks>
  Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)

    Me.Orientation = orientation

    ' Clearing first lets CreateStructure run again, for example after an orientation change,
    ' without adding a second set of labels and lines.
    Me.Labels.Clear()
    Me.Lines.Clear()

    If Me.Orientation = OrientationEnumeration.Vertical Then
      Me.CreateNewStructureVertical()
    Else
      Me.CreateNewStructureHorizontal()
    End If

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Create all exercise components and define the vertical exercise structure.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CreateNewStructureVertical()

    Dim counter As Integer = 0

    Dim label As XLabel
    Dim line As XLine

    For counter = 0 To Me.NumberGroup.Numbers.Count - 1

      ' Create number label
      label = New XLabel
      label.Alignment = Drawing.StringAlignment.Far
      ' Later steps depend on the order in which labels are added. RefreshStructureFormat fills
      ' the "number" labels by index, and the horizontal layout places labels left to right in
      ' this order.
      Me.Labels.Add(label, "number")

    Next

    ' Create answer label
    label = New XLabel
    label.Alignment = Drawing.StringAlignment.Far
    Me.Labels.Add(label, "answer")

    ' Create operand label
    label = New XLabel()
    ' The operand is added after every number, so SetLocationTopVertical gives it the top of the
    ' last number and it sits beside the bottom factor.
    Me.Labels.Add(label, "operand")

    ' Create dividing line
    line = New XLine
    Me.Lines.Add(line, "divider")

    ' Create answer line
    line = New XLine
    Me.Lines.Add(line, "answerLine")

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Create all exercise components and define the horizontal exercise structure.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CreateNewStructureHorizontal()

    Dim counter As Integer = 0

    Dim label As XLabel
    Dim line As XLine

    For counter = 0 To Me.NumberGroup.Numbers.Count - 1

      ' Create number label
      label = New XLabel
      label.Alignment = Drawing.StringAlignment.Far
      Me.Labels.Add(label, "number")

      ' The last number is followed by the equals sign, and every earlier one by the
      ' multiplication sign. Two factors give number, operand, number, equals, answer.
      If counter = Me.NumberGroup.Numbers.Count - 1 Then
        label = New XLabel
        label.Alignment = Drawing.StringAlignment.Far
        Me.Labels.Add(label, "equals")
      Else
        label = New XLabel
        label.Alignment = Drawing.StringAlignment.Far
        Me.Labels.Add(label, "operand")
      End If

    Next

    ' Create answer label
    label = New XLabel
    label.Alignment = Drawing.StringAlignment.Far
    Me.Labels.Add(label, "answer")

    ' Create answer line
    line = New XLine
    Me.Lines.Add(line, "answerLine")

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Given updated exercise settings, dynamically update the exercise xml number and solution elements, 
  ''' and apply any formatting changes only.
  ''' </summary>
  ''' <param name="font"></param>
  ''' <param name="color"></param>
  ''' <param name="keyColor"></param>
  ''' <remarks></remarks>
  Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)

    Dim label As XLabel
    Dim line As XLine

    Dim counter As Integer

    ' The counter starts at zero and counts only "number" labels, so the Nth "number" label shows
    ' the Nth number in the group.
    For Each label In Me.Labels

      Select Case label.Key

        Case "number"

          ' Insert the generated number into the label
          label.Text = Me.NumberGroup.Numbers(counter).FormattedValue
          counter += 1

          ' Apply the current number formatting
          label.Font = font
          ' The font is set before CalculateDimensions so the measured size matches the new font.
          label.CalculateDimensions()

          ' Apply the current number formatting
          label.Color = color

        Case "operand"

          label.Text = My.Resources.SymbolMultiplication

          ' Apply the current number formatting
          label.Font = font
          label.Color = color
          label.CalculateDimensions()

        Case "equals"

          label.Text = My.Resources.SymbolEquivalent

          ' Apply the current number formatting
          label.Font = font
          label.Color = color
          label.CalculateDimensions()

        Case "answer"

          ' Apply the current number formatting
          label.Text = Me.NumberGroup.Solution.FormattedValue
          label.Font = font

          ' Apply the current number formatting
          label.Color = keyColor
          label.CalculateDimensions()


      End Select

    Next

    ' Apply the current exercise border color
    For Each line In Me.Lines
      line.Color = color
    Next

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Given updated exercise settings, dynamically update the exercise answer with the current
  ''' answer key color.
  ''' </summary>
  ''' <param name="keyColor"></param>
  ''' <remarks></remarks>
  Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

    Me.Labels("answer").Color = keyColor

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Given the current exercise structure and formatting, calculate the dimensions of the entire exercise.
  ''' </summary>
  ''' <remarks></remarks>
  Public Overrides Sub CalculateDimensions()

    If Me.Orientation = OrientationEnumeration.Vertical Then
      Me.CalculateInnerWidthVertical()
      Me.CalculateInnerHeightVertical()
    Else
      Me.CalculateInnerWidthHorizontal()
      Me.CalculateInnerHeightHorizontal()
    End If

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Calculate the current vertical exercise width based on the maximum left-most plus right-most components.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CalculateInnerWidthVertical()

    Dim counter As Integer = 0
    Dim label As XLabel
    Dim maximumLeft As Integer = 0

    For Each label In Me.Labels

      If label.Key = "number" Then
        If counter = 0 Then
          maximumLeft = label.Width
        Else
          ' Each number after the first is shifted left by CurrencyAlignmentFactor when laid out,
          ' so its width counts with that factor added.
          If label.Width > maximumLeft - CurrencyAlignmentFactor Then
            maximumLeft = label.Width + CurrencyAlignmentFactor
          End If
        End If

        counter += 1
      End If

    Next

    ' The widest raw "number" label is also allowed to set the width, so no number is clipped even
    ' when the factor-adjusted value is smaller.
    For counter = 0 To Me.Labels.Count() - 1

      If Me.Labels(counter).Key = "number" AndAlso _
      Me.Labels(counter).Width > maximumLeft Then
        maximumLeft = Me.Labels(counter).Width
      End If

    Next

    ' The operand sits at the left edge, so its width is added to the widest number.
    maximumLeft = maximumLeft + Me.Labels("operand").Width

    Me.InnerWidth = maximumLeft
    Me.OuterWidth = maximumLeft + ExerciseNumberingAreaWidth

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Calculate the current horizontal exercise width based on the sum of each component width.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CalculateInnerWidthHorizontal()

    Dim counter As Integer = 0
    Dim thisWidth As Integer = 0

    For counter = 0 To Me.Labels.Count() - 1
      ' The 2-pixel gap after each label matches the step in SetLocationLeftHorizontal. For
      ' example, widths 20, 10, 20, 10 and 30 give 90 + 5 × 2 = 100.
      thisWidth = thisWidth + Me.Labels(counter).Width
      thisWidth = thisWidth + 2
    Next

    Me.InnerWidth = thisWidth
    Me.OuterWidth = thisWidth + ExerciseNumberingAreaWidth

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Calculate the current vertical exercise height based on the sum of each component height.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CalculateInnerHeightVertical()

    Dim counter As Integer = 0
    Dim thisHeight As Integer = 0

    For counter = 0 To Me.Labels.Count() - 1
      If Me.Labels(counter).Key = "number" Then
        thisHeight = thisHeight + Me.Labels(counter).Height
      End If
    Next

    ' The extra 2 matches the gap above the answer in SetLocationTopVertical.
    thisHeight = thisHeight + (Me.Labels("answer").Height + 2)
    ' The line's Width is its thickness, and it sits below the answer.
    thisHeight = thisHeight + Me.Lines("answerLine").Width

    Me.InnerHeight = thisHeight

  End Sub
  '--------------------------------------------------------------------------------------------------------------


  ''' <summary>
  ''' Calculate the current horizontal exercise height based on the sum of each component height.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CalculateInnerHeightHorizontal()

    Dim thisHeight As Integer = 0

    ' All horizontal labels share one top, so one label's height is the row height.
    thisHeight = Me.Labels("answer").Height

    Me.InnerHeight = thisHeight

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Given the current left-most x coordinate, dynamically set the width of the exercise
  ''' and left-align all exercise components.
  ''' </summary>
  ''' <param name="left"></param>
  ''' <remarks></remarks>
  Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

    MyBase.SetLocationLeft(left, columnWidth)

    If Me.Orientation = OrientationEnumeration.Vertical Then
      Me.SetLocationLeftVertical(left)
    Else
      Me.SetLocationLeftHorizontal(left, columnWidth)
    End If

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Given the current left-most x coordinate, align all vertical exercise components.
  ''' </summary>
  ''' <param name="left"></param>
  ''' <remarks></remarks>
  Private Sub SetLocationLeftVertical(ByVal left As Integer)

    Dim counter As Integer = 0

    Me.Labels("operand").Left = left + Me.ExerciseNumberingAreaWidth

    ' The answer and numbers are right-aligned to the same edge, left + numbering area +
    ' InnerWidth, so the digits line up in columns.
    Me.Labels("answer").Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - Me.Labels("answer").Width

    Dim label As XLabel

    For Each label In Me.Labels
      If label.Key = "number" Then
        If counter = 0 Then
          label.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width
        Else
          label.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width - CurrencyAlignmentFactor
        End If

        counter += 1
      End If

    Next

    Me.Lines("divider").X1 = left + Me.ExerciseNumberingAreaWidth
    Me.Lines("divider").X2 = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth

    Me.Lines("answerLine").X1 = left + Me.ExerciseNumberingAreaWidth
    Me.Lines("answerLine").X2 = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Given the current left-most x coordinate, align all horizontal exercise components.
  ''' </summary>
  ''' <param name="left"></param>
  ''' <remarks></remarks>
  Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnwidth As Integer)

    Dim thisLeft As Integer = left + Me.ExerciseNumberingAreaWidth

    Dim label As XLabel

    For Each label In Me.Labels
      label.Left = thisLeft
      ' Each label starts 2 pixels after the previous one ends, the same gap
      ' CalculateInnerWidthHorizontal counts.
      thisLeft = thisLeft + (label.Width + 2)
    Next

    Me.Lines("answerLine").X1 = Me.Labels("answer").Left
    ' The answer line runs from the answer to the right edge of the column, not just to the end of
    ' the answer text.
    Me.Lines("answerLine").X2 = left + columnwidth

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Given the current top-most y coordinate, dynamically set the height of the exercise
  ''' and display all exercise components.
  ''' </summary>
  ''' <param name="top"></param>
  ''' <remarks></remarks>
  Public Overrides Sub SetLocationTop(ByVal top As Integer)

    MyBase.SetLocationTop(top)

    If Me.Orientation = OrientationEnumeration.Vertical Then
      Me.SetLocationTopVertical(top)
    Else
      Me.SetLocationTopHorizontal(top)
    End If

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Given the current top-most y coordinate, display all exercise components.
  ''' </summary>
  ''' <param name="top"></param>
  ''' <remarks></remarks>
  Private Sub SetLocationTopVertical(ByVal top As Integer)

    Dim thisTop As Integer = top
    Dim numberTop As Integer

    Dim label As XLabel

    For Each label In Me.Labels

      Select Case label.Key
        Case "number"
          label.Top = thisTop
          numberTop = thisTop
          thisTop = thisTop + label.Height

        Case "operand"
          ' The operand has no height of its own in the stack; it takes the top of the most recent
          ' number.
          label.Top = numberTop

        Case "answer"
          ' The answer sits 2 pixels below the last number, leaving room for the divider drawn at
          ' answer top − 1.
          label.Top = thisTop + 2

      End Select

    Next

    Me.Lines("divider").Y1 = Me.Labels("answer").Top - 1
    Me.Lines("divider").Y2 = Me.Labels("answer").Top - 1

    Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
    Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + Me.Labels("answer").Height


  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Given the current top-most y coordinate, display all horizontal exercise components.
  ''' </summary>
  ''' <param name="top"></param>
  ''' <remarks></remarks>
  Private Sub SetLocationTopHorizontal(ByVal top As Integer)

    Dim label As XLabel

    For Each label In Me.Labels
      label.Top = top
    Next

    Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
    Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + Me.Labels("answer").Height

  End Sub
  '--------------------------------------------------------------------------------------------------------------

  ''' <summary>
  ''' Append the exercise specific xml data.
  ''' </summary>
  ''' <param name="writer"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

    ' A null writer is returned unchanged and nothing is written.
    If writer IsNot Nothing Then

      writer.WriteStartElement("exercise")

      Dim counter As Integer
      For counter = 0 To Me.NumberGroup.Numbers.Count - 1
        writer.WriteStartElement("number")
        ' Invariant culture keeps the saved values the same whatever the user's locale.
        writer.WriteAttributeString("value", Me.NumberGroup.Numbers(counter).GeneratedValue.ToString(CultureInfo.InvariantCulture))
        writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers(counter).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
        writer.WriteEndElement()
      Next

      writer.WriteEndElement()

    End If

    Return writer

  End Function
  '--------------------------------------------------------------------------------------------------------------

  Public Overrides Function Edit() As Boolean

    Dim counter As Integer
    Dim value As Decimal
    Dim result As Boolean
    Using advAdEditor As New AdvancedMultiplicationEditor

    advAdEditor.GroupBox1.Text = Me.ExerciseNumber.Text

    Dim thisNumber As OM.Number
    For Each thisNumber In Me.NumberGroup.Numbers
      ' CStr and the later CDec both use the current culture, so the value read back matches the
      ' one shown. Text boxes are indexed by number position, so the editor must have at least as
      ' many boxes as there are numbers.
      advAdEditor.TextBoxArray(counter).Text = CStr(thisNumber.DecimalValue)
      advAdEditor.TextBoxArray(counter).Enabled = True
      counter += 1
    Next

    ' Prompt for new settings.
    Dim answer As DialogResult = advAdEditor.ShowDialog()

    ' If OK was clicked, store the returned values.
    If answer = DialogResult.OK Then

      counter = 0

      For Each thisNumber In Me.NumberGroup.Numbers
        ' An empty box stores zero. Any other text goes through CDec, which throws if the text is
        ' not a number in the current culture.
        If advAdEditor.TextBoxArray(counter).Text <> String.Empty Then
          value = CDec(advAdEditor.TextBoxArray(counter).Text)
          thisNumber.DecimalPlaces = OM.Utilities.GetNumberOfDecimalPlaces(value)

          ' Currency amounts always keep two decimal places. A value typed with one or no decimals
          ' is scaled by 10 or 100 so its digits fill both places before the decimals are removed.
          If thisNumber.Currency Then
            If thisNumber.DecimalPlaces = 1 Then
              value = value * 10
            End If

            If thisNumber.DecimalPlaces = 0 Then
              value = value * 100
            End If

            thisNumber.DecimalPlaces = 2
          End If

          thisNumber.GeneratedValue = OM.Utilities.RemoveDecimals(value)
        Else
          thisNumber.GeneratedValue = 0
        End If

        ' ModifiedValue is reset to match the new GeneratedValue, and the answer is recalculated
        ' from the edited numbers.
        thisNumber.ModifiedValue = CDec(thisNumber.GeneratedValue)
        thisNumber.SetDecimalFormatting()
        counter += 1

      Next

      Me.CalculateSolution()
      Return True

    End If

    ' The function returns False when the dialog is not closed with OK.
    Return result

    End Using
  End Function
  '--------------------------------------------------------------------------------------------------------------

  Public Overrides Function Clone() As Object

    ' MemberwiseClone alone makes the copy share every reference-type field with this instance, so
    ' the Clone overload is applied to it and its result is returned.
    Dim advAdEx As AdvancedMultiplicationExercise = DirectCast(Me.MemberwiseClone(), AdvancedMultiplicationExercise)

    advAdEx = DirectCast(Me.Clone(advAdEx), AdvancedMultiplicationExercise)

    Return advAdEx

  End Function
  '--------------------------------------------------------------------------------------------------------------

#End Region

End Class
