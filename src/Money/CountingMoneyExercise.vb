Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Components

Namespace Money
''' <summary>
''' Draws a row of coin pictures followed by an "=" label and an answer label. Each coin has a line
''' under it, and there is one answer line after the labels.
''' </summary>
Public Class CountingMoneyExercise : Inherits Exercise

    Public Sub New()
    End Sub

    Public Sub New(ByVal valueSet As CountingMoneyValueSet)
        Me.ValueSet = valueSet
    End Sub

#Region " Local Variables "
    Private mLabels As New XLabelCollection
    Private mLines As New XLineCollection
    Private mShowUnitLines As Boolean
#End Region

#Region " Properties "
    Private mMaxCoinHeight As Integer

    Friend Property ValueSet() As New CountingMoneyValueSet
#End Region

#Region " Inherited Methods "
    Public Overrides Sub CreateStructure()
        Dim label As XLabel
        Dim line As XLine

        ' Both collections are cleared first so that calling this again rebuilds the structure
        ' instead of adding duplicate labels and lines.
        mLabels.Clear()
        mLines.Clear()

        ' Add the equals and answer labels.
        label = New XLabel
        ' Labels are laid out left to right in the order they are added, so "equals" must be added
        ' before "answer".
        label.Alignment = StringAlignment.Far
        Me.mLabels.Add(label, "equals")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.mLabels.Add(label, "answer")


        ' One "unit" line is added per coin, before the answer line. This keeps mLines(i) paired
        ' with MoneyUnits(i) in the layout methods, so the coins must not change after this runs.
        For i As Integer = 0 To (Me.ValueSet.MoneyUnits.Count - 1)
            line = New XLine
            mLines.Add(line, "unit")
        Next

        ' Add the answer line.
        line = New XLine
        mLines.Add(line, "answer")
    End Sub

    ''' <summary>
    ''' Set up the controls format value.
    ''' </summary>
    ''' <param name="moneySize">The size diameter of the money being created.</param>
    Public Sub RefreshStructureFormat(ByVal font As Font, _
                                      ByVal color As Color, _
                                      ByVal keyColor As Color, _
                                      ByVal moneySize As Integer, _
                                      ByVal showUnitLines As Boolean)
        Dim label As XLabel
        Dim line As XLine
        Dim moneyItem As MoneyUnit

        ' Ensure the font is set up.
        If (font Is Nothing) Then font = Utilities.GetFullStyleSansSerifFont(12)

        ' Assume these values.
        Me.mShowUnitLines = showUnitLines

        ' Set the size of all the units.
        For Each moneyItem In Me.ValueSet.MoneyUnits
            ' Coin sizes must be set before CalculateDimensions, which reads each coin's Width and
            ' Height.
            moneyItem.SetDimensions(moneySize)
        Next

        ' The "=" symbol.
        label = Me.mLabels("equals")
        label.Text = My.Resources.SymbolEquivalent
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        ' The answer label.
        label = Me.mLabels("answer")
        ' The label shows whatever Solution currently holds, so CalculateSolution has to run
        ' first.
        label.Text = Me.ValueSet.Solution
        label.Font = font
        label.Color = keyColor
        label.CalculateDimensions()

        ' Set the color of all the lines.
        For Each line In Me.mLines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Calculates the dimensions of all the controls on the exercise based upon 
    ''' current font values. DO not apply any positions, only the width and the 
    ''' height of the controls.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        Me.CalculateInnerWidth()
        Me.CalculateInnerHeight()
    End Sub

    ''' <summary>
    ''' Calculates the exercise's internal (question) width.
    ''' </summary>
    Private Sub CalculateInnerWidth()
        Dim sum As Integer
        Dim coin As MoneyUnit
        Dim label As XLabel

        ' Cycle through each unit to get their total width.
        For Each coin In Me.ValueSet.MoneyUnits
            ' Add the width of the unit.
            sum += coin.Width
            ' This 2-unit gap must match the margin in SetLocationLeft. For example, three 40-wide
            ' coins with labels 10 and 30 wide give 3*(40+2) + (10+2) + (30+2) = 170.
            sum += 2
        Next

        ' Cycle through each standard label to get their total width.
        For i As Integer = 0 To (mLabels.Count - 1)
            ' Obtain the label.
            label = Me.mLabels(i)

            ' Add its width.
            sum += label.Width

            ' Add the gap after the label.
            sum += 2
        Next

        ' Assign the value.
        Me.InnerWidth = sum

        ' Assign the outer width to include the exercise numbering area.
        Me.OuterWidth = (sum + Me.ExerciseNumberingAreaWidth)
    End Sub

    ''' <summary>
    ''' Calculates the exercise's internal (question) height.
    ''' </summary>
    Private Sub CalculateInnerHeight()
        Dim maxHeight As Integer
        Dim coin As MoneyUnit

        ' Determine the height of the largest element.
        For Each coin In Me.ValueSet.MoneyUnits
            ' Check the height of the current coin.
            If (coin.Height > maxHeight) Then
                ' With no coins this stays 0, and the coins and labels are centred on top itself.
                maxHeight = coin.Height
            End If
        Next

        ' Store the maximum height.
        Me.mMaxCoinHeight = maxHeight

        ' Add the answer height.
        If (Me.mShowUnitLines) Then
            ' Room for the unit lines, which SetLocationTop draws at top + InnerHeight.
            maxHeight += Me.mLabels("answer").Height
        End If

        ' Assign the maximum height.
        Me.InnerHeight = maxHeight
    End Sub

    ''' <summary>
    ''' Sets all the control's left (X) location values.
    ''' </summary>
    ''' <param name="left">The leftern most value (x).</param>
    ''' <param name="columnWidth">The width of the exercise.</param>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim currentX As Integer ' Holds the value of the current left position.
        Dim x As Integer
        Dim coin As MoneyUnit
        Dim label As XLabel

        ' The beginning X position is offset by the equation-side numbering width.
        MyBase.SetLocationLeft(left, columnWidth)

        ' Set the current X position.
        currentX = (left + Me.ExerciseNumberingAreaWidth)

        ' Set each of the positions.
        For Each coin In Me.ValueSet.MoneyUnits
            coin.Left = currentX
            currentX += coin.Width
            currentX += 2 ' Add the margin.
        Next

        ' Assign the first money line's position.
        For i As Integer = 0 To (Me.ValueSet.MoneyUnits.Count - 1)
            ' Each unit line spans the middle 60% of its coin. For a 50-wide coin at left 100, the
            ' line runs from 110 to 140.
            x = (Me.ValueSet.MoneyUnits(i).Left + CInt(Me.ValueSet.MoneyUnits(i).Width * 0.2))
            Me.mLines(i).X1 = x
            x = (Me.ValueSet.MoneyUnits(i).Left + CInt(Me.ValueSet.MoneyUnits(i).Width * 0.8))
            Me.mLines(i).X2 = x
        Next

        ' Position the standard labels.
        For Each label In Me.mLabels
            ' Labels continue from the end of the coin row, so the total width agrees with
            ' CalculateInnerWidth.
            label.Left = currentX
            currentX += (label.Width + 2)
        Next

        ' Align the answer line underneath the answer textbox.
        Me.mLines("answer").X1 = Me.mLabels("answer").Left
        ' The answer line runs to the right edge of the column, not just to the end of the label.
        Me.mLines("answer").X2 = (left + columnWidth)
    End Sub

    ''' <summary>
    ''' Sets all the controls their top (Y) location values.
    ''' </summary>
    ''' <param name="top">The top most value (y).</param>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        Dim label As XLabel

        ' Sets the control's top which is set in BaseExercise.
        MyBase.SetLocationTop(top)

        ' Set the Vertical positions for all the labels and lines.
        For Each coin As MoneyUnit In Me.ValueSet.MoneyUnits
            ' This centres each coin on the tallest one, using integer division. With a maximum of
            ' 60 and a coin of 40, the coin's top is top + 10.
            coin.Top = (top + (Me.mMaxCoinHeight \ 2) - (coin.Height \ 2))
        Next

        For i As Integer = 0 To (Me.ValueSet.MoneyUnits.Count - 1)
            ' Unit lines sit at the bottom of the inner area, below the tallest coin.
            Me.mLines(i).Y1 = (top + Me.InnerHeight)
            Me.mLines(i).Y2 = (top + Me.InnerHeight)
        Next

        For Each label In Me.mLabels
            label.Top = (top + (Me.mMaxCoinHeight \ 2) - (label.Height \ 2))
        Next

        ' The answer line sits on the bottom edge of the answer label.
        Me.mLines("answer").Y1 = (Me.mLabels("answer").Top + Me.mLabels("answer").Height)
        Me.mLines("answer").Y2 = (Me.mLabels("answer").Top + Me.mLabels("answer").Height)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        ' Only the answer label takes the key colour. ApplyFontColorChange leaves it alone.
        Me.mLabels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' No value is assigned, so this returns False after the message.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
    End Function

    ''' <summary>
    ''' Obtains the formatted solution based upon the XML data for this exercise.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Me.mLines("answer").Visible = visible
    End Sub

    ''' <summary>
    ''' Sets the visibility of all unit lines.
    ''' </summary>
    Public Sub SetUnitLineVisibility(ByVal visible As Boolean)
        For Each line As XLine In mLines
            ' Only lines keyed "unit" are affected; the answer line keeps its own visibility.
            If (line.Key = "unit") Then
                line.Visible = visible
            End If
        Next
    End Sub

    ''' <summary>
    ''' Swap the font's color with the new one listed.
    ''' </summary>
    ''' <param name="newColor">The color of the font.</param>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        ' Assign the new color to the labels.
        Me.mLabels("equals").Color = newColor

        ' This recolours every line, including the answer line.
        For Each line As XLine In Me.mLines
            line.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Adjusts all the controls by the offset values provided.
    ''' </summary>
    ''' <param name="leftAdjustment">Amount to adjust the left position.</param>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Coins, labels and both ends of every line move by the same amount, so their relative
        ' layout is kept.
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each coin As MoneyUnit In Me.ValueSet.MoneyUnits
            coin.Left += leftAdjustment
        Next

        For Each label As XLabel In Me.mLabels
            label.Left += leftAdjustment
        Next

        For Each line As XLine In Me.mLines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Adjusts all the controls by the offset values provided.
    ''' </summary>
    ''' <param name="topAdjustment">Amount to adjust the top position.</param>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each coin As MoneyUnit In Me.ValueSet.MoneyUnits
            coin.Top += topAdjustment
        Next

        For Each label As XLabel In Me.mLabels
            label.Top += topAdjustment
        Next

        For Each line As XLine In Me.mLines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' Clone this exercise.
        Dim exercise As CountingMoneyExercise = DirectCast(Me.MemberwiseClone, CountingMoneyExercise)

        ' Clone this element members properties. Clone the collections they are 
        ' different objects.
        exercise.ValueSet = DirectCast(Me.ValueSet.Clone, CountingMoneyValueSet)
        exercise.mLabels = DirectCast(Me.mLabels.Clone, XLabelCollection)
        exercise.mLines = DirectCast(Me.mLines.Clone, XLineCollection)
        exercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
        Return exercise
    End Function

    ''' <summary>
    ''' "Paints" the control onto the provided graphics surface at the offset
    ''' locations and zoom specified.
    ''' </summary>
    ''' <param name="graphics">The graphics surface to draw upon.</param>
    ''' <param name="offsetLeft">The left offset.</param>
    ''' <param name="offsetTop">The top offset.</param>
    ''' <param name="zoom">The zoom factor of the control.</param>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        ' Draw the money.
        For Each coin As MoneyUnit In Me.ValueSet.MoneyUnits
            coin.Draw(graphics, zoom, offsetLeft, offsetTop)
        Next

        ' Draw the equal sign.
        Me.mLabels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        ' Draw the answer.
        If (drawKey) Then
            ' The answer text is drawn only for the key. The answer line is still drawn whenever
            ' it is visible, giving space to write the answer.
            Me.mLabels("answer").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        End If


        ' Draw the visible lines.
        For Each line As XLine In mLines
            If (line.Visible) Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class
End Namespace
