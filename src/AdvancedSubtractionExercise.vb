' Models a subtraction exercise that takes its numbers from a NumberGroup, computes their
' difference and lays out keyed labels and lines either stacked (vertical) or on one row
' (horizontal). CreateStructure must run first to build the labels and lines.
' RefreshStructureFormat then fills their text and font and measures them. CalculateDimensions
' turns those sizes into the inner and outer extents, which SetLocationLeft and SetLocationTop use
' to place every element. Edit rewrites the numbers from a dialog and recomputes the solution, and
' WriteXml saves each number's generated value and decimal places.
Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Components
Imports System.Globalization
Imports System.Xml

Public Class AdvancedSubtractionExercise
   Inherits LabelLineExercise

   Public Sub New(ByVal numberGroup As NumberGroup)
      MyBase.New(numberGroup)
   End Sub

#Region "Cloning"

   ''' <summary>
   ''' Takes a shallow MemberwiseClone and passes it through the inherited Clone overload that
   ''' accepts an object; the cast result of that call is what gets returned.
   ''' </summary>
   Public Overrides Function Clone() As Object
      Dim cloned As AdvancedSubtractionExercise = CType(Me.MemberwiseClone(), AdvancedSubtractionExercise)
      cloned = CType(Clone(cloned), AdvancedSubtractionExercise)
      Return cloned
   End Function

#End Region

#Region "Solution Calculations"

   ''' <summary>
   ''' Only the first two numbers are used, so the group must hold at least two. Currency comes from
   ''' the minuend. Decimal places are measured on the difference itself rather than copied from an
   ''' operand. SetFormatting runs last so it sees the value, currency, places and padding already
   ''' set.
   ''' </summary>
   Public Overrides Sub CalculateSolution()
      Dim minuend As Number = NumberGroup.Numbers.Item(0)
      Dim subtrahend As Number = NumberGroup.Numbers.Item(1)

      NumberGroup.Solution.DecimalValue = minuend.DecimalValue - subtrahend.DecimalValue
      NumberGroup.Solution.Currency = NumberGroup.Numbers.Item(0).Currency
      NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)

      If NumberGroup.VerticalOrientation = True Then
         NumberGroup.Solution.DecimalPadding = True
      Else
         NumberGroup.Solution.DecimalPadding = False
      End If

      NumberGroup.Solution.SetFormatting()
   End Sub

#End Region

#Region "Structure Handling"

   ''' <summary>
   ''' Clearing first lets the structure be rebuilt, for example on an orientation change, without
   ''' old labels and lines piling up.
   ''' </summary>
   Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
      Me.Orientation = orientation
      Me.Labels.Clear()
      Me.Lines.Clear()
      If Me.Orientation = OrientationEnumeration.Vertical Then
         CreateNewStructureVertical()
      Else
         CreateNewStructureHorizontal()
      End If
   End Sub

   ''' <summary>
   ''' Label order matters: RefreshStructureFormat pairs "number" labels with Numbers by position,
   ''' and SetLocationTopVertical relies on the numbers coming before "answer" and "operand". The
   ''' operand keeps the default alignment, unlike the right-aligned numbers and answer.
   ''' </summary>
   Private Sub CreateNewStructureVertical()
      Dim iterator As Integer = 0
      Dim controlLabel As XLabel
      Dim controlLine As XLine

      For iterator = 0 To Me.NumberGroup.Numbers.Count - 1
         controlLabel = New XLabel
         controlLabel.Alignment = StringAlignment.Far
         Me.Labels.Add(controlLabel, "number")
      Next

      controlLabel = New XLabel
      controlLabel.Alignment = StringAlignment.Far
      Me.Labels.Add(controlLabel, "answer")

      controlLabel = New XLabel
      Me.Labels.Add(controlLabel, "operand")

      controlLine = New XLine
      Me.Lines.Add(controlLine, "divider")

      controlLine = New XLine
      Me.Lines.Add(controlLine, "answerLine")
   End Sub

   ''' <summary>
   ''' Builds the row in reading order, so two numbers give number, operand, number, equals, answer.
   ''' Only an answer line is made, with no divider.
   ''' </summary>
   Private Sub CreateNewStructureHorizontal()
      Dim iterator As Integer = 0
      Dim controlLabel As XLabel
      Dim controlLine As XLine

      For iterator = 0 To Me.NumberGroup.Numbers.Count - 1
         controlLabel = New XLabel
         controlLabel.Alignment = StringAlignment.Far
         Me.Labels.Add(controlLabel, "number")

         If iterator = Me.NumberGroup.Numbers.Count - 1 Then
            controlLabel = New XLabel
            controlLabel.Alignment = StringAlignment.Far
            Me.Labels.Add(controlLabel, "equals")
         Else
            controlLabel = New XLabel
            controlLabel.Alignment = StringAlignment.Far
            Me.Labels.Add(controlLabel, "operand")
         End If

      Next

      controlLabel = New XLabel
      controlLabel.Alignment = StringAlignment.Far
      Me.Labels.Add(controlLabel, "answer")

      controlLine = New XLine
      Me.Lines.Add(controlLine, "answerLine")
   End Sub

#End Region

#Region "Format"

   ''' <summary>
   ''' numericCounter starts at 0 and advances only on "number" labels, so the Nth number label
   ''' shows Numbers(N). The answer alone takes keyColor, so the key can be coloured apart from the
   ''' rest.
   ''' </summary>
   Public Overrides Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)
      Dim numericCounter As Integer
      Dim label As XLabel
      Dim line As XLine
      For Each label In Me.Labels
         Select Case label.Key

            Case "number"
               label.Text = Me.NumberGroup.Numbers.Item(numericCounter).FormattedValue
               numericCounter += 1
               label.Font = font
               label.CalculateDimensions()
               label.Color = color

            Case "operand"
               label.Text = My.Resources.SymbolSubtraction
               label.Font = font
               label.Color = color
               label.CalculateDimensions()

            Case "equals"
               label.Text = My.Resources.SymbolEquivalent
               label.Font = font
               label.Color = color
               label.CalculateDimensions()

            Case "answer"
               label.Text = Me.NumberGroup.Solution.FormattedValue
               label.Font = font
               label.Color = keyColor
               label.CalculateDimensions()

         End Select
      Next

      For Each line In Me.Lines
         line.Color = color
      Next

   End Sub

   ''' <summary>
   ''' Recolours only the answer label, which must already exist from CreateStructure.
   ''' </summary>
   Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
      Me.Labels.Item("answer").Color = keyColor
   End Sub

#End Region

#Region "Location"

   Public Overrides Sub CalculateDimensions()
      If Me.Orientation = OrientationEnumeration.Vertical Then
         CalculateInnerWidthVertical()
         CalculateInnerHeightVertical()
      Else
         CalculateInnerWidthHorizontal()
         CalculateInnerHeightHorizontal()
      End If
   End Sub

   ''' <summary>
   ''' The first number sets the width. Each later number must fit after being shifted left by
   ''' CurrencyAlignmentFactor. With a first width of 40 and a factor of 5, a second label 38 wide
   ''' exceeds 35 and gives 43, while one 30 wide leaves 40. The operand's width is then added for
   ''' its column.
   ''' </summary>
   Private Sub CalculateInnerWidthVertical()
      Dim iterator As Integer = 0
      Dim label As XLabel
      Dim tempWidth As Integer = 0

      For Each label In Me.Labels
         If label.Key = "number" Then
            If iterator = 0 Then
               tempWidth = label.Width
            Else
               If label.Width > (tempWidth - CurrencyAlignmentFactor) Then
                  tempWidth = label.Width + CurrencyAlignmentFactor
               End If
            End If
            iterator += 1
         End If
      Next

      tempWidth += Me.Labels.Item("operand").Width

      Me.InnerWidth = tempWidth
      Me.OuterWidth = tempWidth + ExerciseNumberingAreaWidth

   End Sub

   ''' <summary>
   ''' Adds every label's width plus a 2-pixel gap after each, matching the spacing used by
   ''' SetLocationLeftHorizontal.
   ''' </summary>
   Private Sub CalculateInnerWidthHorizontal()
      Dim iterator As Integer = 0
      Dim tempWidth As Integer = 0

      For iterator = 0 To Me.Labels.Count - 1
         tempWidth += Me.Labels.Item(iterator).Width
         tempWidth += 2
      Next

      Me.InnerWidth = tempWidth
      Me.OuterWidth = tempWidth + ExerciseNumberingAreaWidth
   End Sub

   ''' <summary>
   ''' Stacks the number heights, adds the answer height with its 2-pixel gap, and counts the answer
   ''' line's Width as its vertical extent.
   ''' </summary>
   Private Sub CalculateInnerHeightVertical()
      Dim iterator As Integer = 0
      Dim tempHeight As Integer = 0

      For iterator = 0 To Me.Labels.Count - 1
         If Me.Labels.Item(iterator).Key = "number" Then
            tempHeight += Me.Labels.Item(iterator).Height
         End If
      Next

      tempHeight += (Me.Labels.Item("answer").Height + 2)
      tempHeight += Me.Lines.Item("answerLine").Width

      Me.InnerHeight = tempHeight

   End Sub


   ''' <summary>
   ''' All labels share one row, so the answer's height alone sets the height.
   ''' </summary>
   Private Sub CalculateInnerHeightHorizontal()
      Dim tempHeight As Integer = 0

      tempHeight = Me.Labels.Item("answer").Height

      Me.InnerHeight = tempHeight

   End Sub

   Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
      MyBase.SetLocationLeft(left, columnWidth)

      If Me.Orientation = OrientationEnumeration.Vertical Then
         SetLocationLeftVertical(left)
      Else
         SetLocationLeftHorizontal(left, columnWidth)
      End If

   End Sub

   ''' <summary>
   ''' Numbers and the answer are right-aligned against InnerWidth, so CalculateDimensions must run
   ''' first. Numbers after the first move left by CurrencyAlignmentFactor, as in
   ''' CalculateInnerWidthVertical. The operand sits at the left edge, and both lines span the full
   ''' inner width.
   ''' </summary>
   Private Sub SetLocationLeftVertical(ByVal left As Integer)
      Me.Labels.Item("operand").Left = left + ExerciseNumberingAreaWidth
      Me.Labels.Item("answer").Left = left + ExerciseNumberingAreaWidth + Me.InnerWidth - Me.Labels.Item("answer").Width

      Dim iterator As Integer
      Dim label As XLabel
      For Each label In Me.Labels
         If label.Key = "number" Then
            If iterator = 0 Then
               label.Left = left + ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width
            Else
               label.Left = left + ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width - CurrencyAlignmentFactor
            End If
            iterator += 1
         End If
      Next

      Me.Lines.Item("divider").X1 = left + ExerciseNumberingAreaWidth
      Me.Lines.Item("divider").X2 = left + ExerciseNumberingAreaWidth + Me.InnerWidth

      Me.Lines.Item("answerLine").X1 = left + ExerciseNumberingAreaWidth
      Me.Lines.Item("answerLine").X2 = left + ExerciseNumberingAreaWidth + Me.InnerWidth

   End Sub

   ''' <summary>
   ''' Labels are placed left to right with the same 2-pixel gap used in the width calculation. The
   ''' answer line runs from the answer's left edge to the right edge of the column.
   ''' </summary>
   Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)

      Dim tempLeft As Integer = left + ExerciseNumberingAreaWidth

      For Each label As XLabel In Me.Labels
         label.Left = tempLeft
         tempLeft += label.Width + 2
      Next

      Me.Lines.Item("answerLine").X1 = Me.Labels.Item("answer").Left
      Me.Lines.Item("answerLine").X2 = left + columnWidth

   End Sub

   Public Overrides Sub SetLocationTop(ByVal top As Integer)
      MyBase.SetLocationTop(top)
      If Me.Orientation = OrientationEnumeration.Vertical Then
         SetLocationTopVertical()
      Else
         SetLocationTopHorizontal()
      End If

   End Sub

   ''' <summary>
   ''' Each number sits below the previous one. The operand comes after all numbers in the
   ''' collection, so it takes savedTop and lines up with the last number. The answer sits 2 pixels
   ''' under the stack, the divider 1 pixel above the answer, and the answer line along its bottom.
   ''' </summary>
   Private Sub SetLocationTopVertical()

      Dim tempTop As Integer = Me.Top
      Dim savedTop As Integer = 0

      For Each label As XLabel In Me.Labels
         Select Case label.Key
            Case "number"
               label.Top = tempTop
               savedTop = tempTop
               tempTop += label.Height
            Case "operand"
               label.Top = savedTop
            Case "answer"
               label.Top = tempTop + 2
         End Select
      Next

      Me.Lines.Item("divider").Y1 = Me.Labels.Item("answer").Top - 1
      Me.Lines.Item("divider").Y2 = Me.Labels.Item("answer").Top - 1

      Me.Lines.Item("answerLine").Y1 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
      Me.Lines.Item("answerLine").Y2 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height

   End Sub

   ''' <summary>
   ''' Puts every label on one row at the exercise top and draws the answer line under the answer.
   ''' </summary>
   Private Sub SetLocationTopHorizontal()

      For Each label As XLabel In Me.Labels
         label.Top = Me.Top
      Next

      Me.Lines.Item("answerLine").Y1 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
      Me.Lines.Item("answerLine").Y2 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height

   End Sub

#End Region

#Region "Serialization"
   ''' <summary>
   ''' Writes nothing when the writer is Nothing and returns the same writer either way. Invariant
   ''' culture keeps the numbers readable under any locale. Only the numbers are stored; the
   ''' solution is not.
   ''' </summary>
   Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If Not writer Is Nothing Then
         writer.WriteStartElement("exercise")
         For iterator As Integer = 0 To Me.NumberGroup.Numbers.Count - 1
            writer.WriteStartElement("number")
            writer.WriteAttributeString("value", Me.NumberGroup.Numbers.Item(iterator).GeneratedValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers.Item(iterator).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
         Next
         writer.WriteEndElement()
      End If
      Return writer
   End Function
#End Region

#Region "Editor"

   ''' <summary>
   ''' Returns True only when the dialog is confirmed; on cancel the numbers stay untouched. Each
   ''' number fills the text box at its index, so the editor needs at least as many boxes as there
   ''' are numbers.
   ''' </summary>
   Public Overrides Function [Edit]() As Boolean

      Dim iterator As Integer
      Dim decimalValue As Decimal
      Dim returnStatus As Boolean

      Dim editor As New AdvancedSubtractionEditor

      editor.GroupBox1.Text = Me.ExerciseNumber.Text

      For Each currentNumber As Number In Me.NumberGroup.Numbers
         editor.TextBoxArray(iterator).Text = CStr(currentNumber.DecimalValue)
         editor.TextBoxArray(iterator).Enabled = True
         iterator += 1
      Next

      Dim resultOK As DialogResult = editor.ShowDialog()

      If resultOK = DialogResult.OK Then

         iterator = 0

         For Each currentNumber As Number In Me.NumberGroup.Numbers
            ' A blank box sets the value to zero. Any other text goes through CDec, which parses
            ' with the current culture.
            If editor.TextBoxArray(iterator).Text <> String.Empty Then

               decimalValue = CDec(editor.TextBoxArray(iterator).Text)
               currentNumber.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(decimalValue)

               ' Currency values are scaled to two decimal places before RemoveDecimals. Entering
               ' 3.5 gives 1 place, so the value becomes 35; entering 3 gives 0 places, so it
               ' becomes 300. DecimalPlaces is then forced to 2.
               If currentNumber.Currency = True Then

                  If currentNumber.DecimalPlaces = 1 Then
                     decimalValue = decimalValue * 10
                  End If

                  If currentNumber.DecimalPlaces = 0 Then
                     decimalValue = decimalValue * 100
                  End If

                  currentNumber.DecimalPlaces = 2

               End If

               currentNumber.GeneratedValue = Utilities.RemoveDecimals(decimalValue)

            Else
               currentNumber.GeneratedValue = 0
            End If

            ' ModifiedValue is reset to the edited GeneratedValue so the formatting reflects the
            ' new entry.
            currentNumber.ModifiedValue = currentNumber.GeneratedValue
            currentNumber.SetDecimalFormatting()

            iterator += 1
         Next

         ' Recomputing here keeps the answer in step with the edited numbers.
         Me.CalculateSolution()

         returnStatus = True

      End If

      editor.Dispose()

      Return returnStatus

   End Function

#End Region


End Class
