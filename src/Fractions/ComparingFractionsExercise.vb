' An exercise that shows two mixed numbers side by side, with a centred answer label between them
' holding >, < or =, and an underline beneath that label. The values live in FractionValueGroup:
' UpdateValues copies them into the two drawable fractions and CalculateSolution derives the sign,
' and Edit runs both after a successful dialog. Layout goes in order: CreateStructure builds the
' label and line, RefreshStructureFormat sets fonts and colours, CalculateDimensions measures, and
' SetLocationLeft and SetLocationTop place each part. The Adjust methods then shift everything by
' an offset.
Namespace Fractions
Public Class ComparingFractionsExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Keyed collections holding the single entries "answer" and "answerLine", which
    ''' CreateStructure adds; later methods look these up by key, so CreateStructure must run before
    ''' formatting, layout or drawing.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _lines As New Components.XLineCollection
    Private _fraction1 As New Components.XFraction
    Private _fraction2 As New Components.XFraction
    ''' <summary>
    ''' Holds the comparison sign set by CalculateSolution, and stays empty until that runs.
    ''' </summary>
    Private _solution As String = String.Empty
    Private _fractionValueGroup As FractionGroup

    Public Property Fraction1() As Components.XFraction
        Get
            Return _fraction1
        End Get
        Set(ByVal value As Components.XFraction)
            _fraction1 = value
        End Set
    End Property

    Public Property Fraction2() As Components.XFraction
        Get
            Return _fraction2
        End Get
        Set(ByVal value As Components.XFraction)
            _fraction2 = value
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

    Public Property FractionValueGroup() As FractionGroup
        Get
            Return _fractionValueGroup
        End Get
        Set(ByVal value As FractionGroup)
            _fractionValueGroup = value
        End Set
    End Property

    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Stores the group and pushes its first two fractions into the display fractions; the solution
    ''' is not computed here, so CalculateSolution must still be called.
    ''' </summary>
    Public Sub New(ByVal fractionValueGroup As FractionGroup)

        MyBase.new()

        Me.FractionValueGroup = fractionValueGroup

        Me.UpdateValues(fractionValueGroup)

    End Sub

    Public Overrides Sub CreateStructure()

        ' Clearing first lets the structure be rebuilt without adding a second entry under the
        ' same key.
        _labels.Clear()
        _lines.Clear()

        Dim myLabel As New Components.XLabel
        _labels.Add(myLabel, "answer")

        Dim myLine As New Components.XLine
        _lines.Add(myLine, "answerLine")

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, _
            ByVal reducedFont As Drawing.Font, _
            ByVal color As Drawing.Color, _
            ByVal keyColor As Drawing.Color)

        Me.Fraction1.Update(font, reducedFont, color, keyColor)
        Me.Fraction2.Update(font, reducedFont, color, keyColor)

        ' The label text is copied from Solution only here, so a changed solution appears in the
        ' label once this method runs again.
        _labels("answer").Text = Me.Solution
        _labels("answer").Font = font
        _labels("answer").Color = keyColor
        _labels("answer").Alignment = Drawing.StringAlignment.Center

        ' Lines take the normal colour while the answer label takes the key colour.
        For Each myLine As Components.XLine In _lines
            myLine.Color = color
        Next

    End Sub

    Public Overrides Sub CalculateSolution()

        Dim myFraction1 As Fraction = Me.FractionValueGroup.Fractions(0)
        Dim myFraction2 As Fraction = Me.FractionValueGroup.Fractions(1)

        ' Relies on the > and < operators defined for Fraction; when neither holds, the fractions
        ' count as equal and the sign is =.
        If myFraction1 > myFraction2 Then
            Me.Solution = ">"
        ElseIf myFraction1 < myFraction2 Then
            Me.Solution = "<"
        Else
            Me.Solution = "="
        End If

    End Sub

    ''' <summary>
    ''' Reads only indices 0 and 1, so the group must hold at least two fractions; any further ones
    ''' are ignored here.
    ''' </summary>
    Public Sub UpdateValues(ByVal fractionValueGroup As FractionGroup)

        Dim numerator, denominator, wholeNumber As Integer
        numerator = fractionValueGroup.Fractions(0).Numerator
        denominator = fractionValueGroup.Fractions(0).Denominator
        wholeNumber = fractionValueGroup.Fractions(0).WholeNumber
        Me.Fraction1.SetValues(numerator, denominator, wholeNumber)

        numerator = fractionValueGroup.Fractions(1).Numerator
        denominator = fractionValueGroup.Fractions(1).Denominator
        wholeNumber = fractionValueGroup.Fractions(1).WholeNumber
        Me.Fraction2.SetValues(numerator, denominator, wholeNumber)

    End Sub

    ''' <summary>
    ''' Each part is measured before the inner sizes are summed, because those sums read each part's
    ''' Width and Height.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        Me.Fraction1.CalculateDimensions()
        Me.Fraction2.CalculateDimensions()

        For Each myLabel As Components.XLabel In _labels
            myLabel.CalculateDimensions()
        Next

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Adds the widths of the three parts in a row, with a gap of 4 on each side of the label:
    ''' fractions 30 and 40 wide with a label 10 wide give 30+4+10+4+40 = 88, and the outer width
    ''' adds the numbering area to that.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim innerWidth As Integer

        innerWidth += Me.Fraction1.Width
        innerWidth += 4
        innerWidth += _labels("answer").Width
        innerWidth += 4
        innerWidth += Me.Fraction2.Width

        Me.InnerWidth = innerWidth
        Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        ' The height comes from the first fraction alone; the second fraction's height is not
        ' considered.
        Me.InnerHeight = Me.Fraction1.Height

    End Sub

    ''' <summary>
    ''' Mirrors CalculateInnerWidthHorizontal: starting after the numbering area, each part is
    ''' placed at a running left edge that advances by the part's width plus the gap of 4, so the
    ''' widths from CalculateDimensions must already be current.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        Dim horizontalLeft As Integer = left
        horizontalLeft += Me.ExerciseNumberingAreaWidth

        Me.Fraction1.SetHorizontalLeft(horizontalLeft)

        horizontalLeft += Me.Fraction1.Width + 4
        _labels("answer").Left = horizontalLeft
        horizontalLeft += _labels("answer").Width + 4

        Me.Fraction2.SetHorizontalLeft(horizontalLeft)

        ' The underline spans exactly the answer label's width.
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = _labels("answer").Left + _labels("answer").Width

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        Me.Fraction1.SetLocationTop(top)
        Me.Fraction2.SetLocationTop(top)
        ' Centres the label vertically on the first fraction using integer division: at top 100, a
        ' fraction 40 high and a label 16 high give 100 + 20 - 8 = 112.
        Dim verticalTop As Integer = top + Me.Fraction1.Height \ 2 - _labels("answer").Height \ 2
        _labels("answer").Top = verticalTop

        ' Both ends sit at the label's bottom edge, which gives a horizontal underline.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height

    End Sub

    ''' <summary>
    ''' Every part moves by the same amount, so the relative positions set by SetLocationLeft are
    ''' kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        Me.Fraction1.AdjustLocationLeft(leftAdjustment)
        Me.Fraction2.AdjustLocationLeft(leftAdjustment)

        For Each myLabel As Components.XLabel In _labels
            myLabel.Left += leftAdjustment
        Next

        For Each myLine As Components.XLine In _lines
            myLine.X1 = myLine.X1 + leftAdjustment
            myLine.X2 = myLine.X2 + leftAdjustment
        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        Me.Fraction1.AdjustLocationTop(topAdjustment)
        Me.Fraction2.AdjustLocationTop(topAdjustment)

        For Each myLabel As Components.XLabel In _labels
            myLabel.Top += topAdjustment
        Next

        For Each myLine As Components.XLine In _lines
            myLine.Y1 = myLine.Y1 + topAdjustment
            myLine.Y2 = myLine.Y2 + topAdjustment
        Next

    End Sub

    ''' <summary>
    ''' Only the fractions and lines change here; the answer label keeps its key colour, which
    ''' ApplyKeyColorChange sets.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Drawing.Color)

        Me.Fraction1.SetColor(newColor)
        Me.Fraction2.SetColor(newColor)

        For Each myLine As Components.XLine In _lines
            myLine.Color = newColor
        Next

    End Sub

    ''' <summary>
    ''' When the widths are equal the second is returned, which has the same value, so the result is
    ''' the larger width in every case.
    ''' </summary>
    Public Function AcquireMaxWholeNumberWidth() As Integer

        Dim maxWidth As Integer
        Dim fraction1WholeNumberWidth As Integer = Me.Fraction1.WholeNumber.Width
        Dim fraction2WholeNumberWidth As Integer = Me.Fraction2.WholeNumber.Width
        If fraction1WholeNumberWidth > fraction2WholeNumberWidth Then
            maxWidth = fraction1WholeNumberWidth
        Else
            maxWidth = fraction2WholeNumberWidth
        End If

        Return maxWidth

    End Function

    Public Function AcquireMaxFractionWidth() As Integer

        Dim maxWidth As Integer
        Dim fraction1Width As Integer = Me.Fraction1.MaxFractionWidth()
        Dim fraction2Width As Integer = Me.Fraction2.MaxFractionWidth()
        If fraction1Width >= fraction2Width Then
            maxWidth = fraction1Width
        Else
            maxWidth = fraction2Width
        End If

        Return maxWidth

    End Function

    Public Overrides Function AcquireAnswerLabelWidth() As Integer


    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)

        _lines("answerLine").Visible = visible

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Drawing.Color)

        _labels("answer").Color = keyColor

    End Sub

    ''' <summary>
    ''' The answer label is drawn only when drawKey is set, and any label under another key is
    ''' always drawn; lines are passed to Draw regardless of drawKey, and their Visible flag comes
    ''' from SetAnswerLineVisibility.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        Me.Fraction1.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Me.Fraction2.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)

        For Each myLabel As Components.XLabel In _labels
            If myLabel.Key = "answer" Then
                If drawKey Then
                    myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next

        For Each myLine As Components.XLine In _lines
            myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    Public Overrides Function AcquireFormattedSolution() As String

        Return Me.Solution

    End Function

    ''' <summary>
    ''' A missing writer is returned as it is, with nothing written. Otherwise one exercise element
    ''' wraps the XML of each fraction in group order, and each fraction's WriteXml returns the
    ''' writer to continue with.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Return writer
        End If

        writer.WriteStartElement("exercise")
        For index As Integer = 0 To Me.FractionValueGroup.Fractions.Count - 1
            writer = Me.FractionValueGroup.Fractions(index).WriteXml(writer)
        Next
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Using disposes the dialog on every path. Only on OK are the edited values stored, copied
    ''' into the display fractions and used to recalculate the solution before returning True.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using myEditor As New ComparingFractionsEditor
        myEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        myEditor.Setup(Me.FractionValueGroup)
        Dim result As System.Windows.Forms.DialogResult = myEditor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            Me.FractionValueGroup = myEditor.AcquireEditedValues()
            Me.UpdateValues(Me.FractionValueGroup)
            Me.CalculateSolution()
            Return True
        End If

        End Using
    End Function

    ''' <summary>
    ''' MemberwiseClone copies references, so the group, the fractions, the collections and the
    ''' number label are each replaced with their own clones; otherwise the copy and the original
    ''' would share and change the same objects.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim newObject As ComparingFractionsExercise = CType(Me.MemberwiseClone, ComparingFractionsExercise)

        newObject.FractionValueGroup = CType(Me.FractionValueGroup.Clone, FractionGroup)
        newObject.Fraction1 = CType(Me.Fraction1.Clone(), Components.XFraction)
        newObject.Fraction2 = CType(Me.Fraction2.Clone(), Components.XFraction)
        newObject._labels = CType(Me._labels.Clone, Components.XLabelCollection)
        newObject._lines = CType(Me._lines.Clone, Components.XLineCollection)
        newObject.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)

        Return newObject

    End Function

End Class
End Namespace
