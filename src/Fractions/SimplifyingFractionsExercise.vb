' Lays out and draws one exercise row: the given fraction, an equals sign, the simplified fraction
' as the answer key, and an answer line from the key to the column edge. CreateStructure must run
' before RefreshStructureFormat and the SetLocation methods, which look up the "equals" label and
' "answerLine" by key. CalculateDimensions must run before SetLocationLeft, since positions are
' built from the widths it sets. Edit and CalculateSolution keep Fraction, FractionDisplay and
' Solution consistent.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items
Imports System.Xml

Namespace Fractions
Public Class SimplifyingFractionsExercise
  Inherits Exercise

  Private _labels As New XLabelCollection()
  Private _lines As New XLineCollection()

  Private _fractionDisplay As New XFraction()
  Public Property FractionDisplay() As XFraction
        Get
            Return Me._fractionDisplay
        End Get
        Set(ByVal Value As XFraction)
            Me._fractionDisplay = Value
        End Set
    End Property

  Private _solution As New XFraction()
  Public Property Solution() As XFraction
        Get
            Return Me._solution
        End Get
        Set(ByVal Value As XFraction)
            Me._solution = Value
        End Set
    End Property

  ''' <summary>
  ''' The source value; the parameterless constructor leaves it Nothing, and CalculateSolution,
  ''' WriteXml, Edit and Clone all read it.
  ''' </summary>
  Private _fraction As Fraction
  Public Property Fraction() As Fraction
        Get
            Return Me._fraction
        End Get
        Set(ByVal Value As Fraction)
            Me._fraction = Value
        End Set
    End Property

#Region "Constructors"

  Public Sub New()
  End Sub

  Public Sub New(ByVal fraction As Fraction)
    Me.Fraction = fraction
    Me.UpdateValues(fraction)
  End Sub

#End Region

#Region "Public Methods"

  Public Overrides Sub CreateStructure()
      Me._lines.Clear()
      Me._labels.Clear()

      Me._labels.Add(New XLabel(), "equals")

      Me._lines.Add(New XLine(), "answerLine")
  End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        Me.FractionDisplay.Update(font, reducedFont, color, keyColor)
        ' The key is drawn entirely in keyColor, so both of its colour arguments get keyColor.
        Me.Solution.Update(font, reducedFont, keyColor, keyColor)

        Me._labels("equals").Text = My.Resources.SymbolEquivalent
        Me._labels("equals").Font = font
        Me._labels("equals").Color = color
        Me._labels("equals").Alignment = StringAlignment.Center

        For Each _
            line As XLine In Me._lines
            line.Color = color
        Next
    End Sub

  Public Overrides Sub CalculateSolution()
      ' The copy is normalised so the stored Fraction keeps the form the user entered.
      Dim _simplifiedFraction As Fraction = Fraction.Clone()
      _simplifiedFraction.Normalize(True)
      Me.Solution.SetValues(_simplifiedFraction.Numerator, _simplifiedFraction.Denominator, _simplifiedFraction.WholeNumber)
  End Sub

    Public Sub UpdateValues(ByVal fraction As Fraction)
        If fraction Is Nothing Then
            Throw New ArgumentNullException("fraction")
        End If
        Dim _numerator, _denominator, _wholeNumber As Integer
        _numerator = fraction.Numerator
        _denominator = fraction.Denominator
        _wholeNumber = fraction.WholeNumber
        FractionDisplay.SetValues(_numerator, _denominator, _wholeNumber)
    End Sub

  Public Overrides Sub CalculateDimensions()
    FractionDisplay.CalculateDimensions()
    Me.Solution.CalculateDimensions()

    For Each _
        label As XLabel In Me._labels
        label.CalculateDimensions()
    Next

    Me.CalculateInnerWidthHorizontal()
    Me.CalculateInnerHeightHorizontal()
  End Sub

  ''' <summary>
  ''' Row width is fraction, 2px gap, equals sign, 2px gap, key. Example: widths 30, 10 and 20 give
  ''' 64, and OuterWidth adds the numbering area.
  ''' </summary>
  Private Sub CalculateInnerWidthHorizontal()
        Dim _innerWidth As Integer
        _innerWidth += Me.FractionDisplay.Width
        _innerWidth += 2
        _innerWidth += Me._labels("equals").Width
        _innerWidth += 2
        _innerWidth += Me.Solution.Width
        Me.InnerWidth = _innerWidth
        Me.OuterWidth = _innerWidth + Me.ExerciseNumberingAreaWidth
    End Sub

  ''' <summary>
  ''' Only the given fraction's height is used; the key is placed at the same top.
  ''' </summary>
  Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = FractionDisplay.Height
  End Sub

  ''' <summary>
  ''' Example: left 100, numbering width 20 and the widths above put the fraction at 120, the equals
  ''' sign at 152 and the key at 164. The answer line then runs from 164 to left+columnWidth.
  ''' </summary>
  Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim _x As Integer = left
        _x += Me.ExerciseNumberingAreaWidth

        Me.FractionDisplay.SetHorizontalLeft(_x)

        _x += Me.FractionDisplay.Width + 2
        Me._labels("equals").Left = _x

        _x += Me._labels("equals").Width + 2
        Me.Solution.SetHorizontalLeft(_x)

        Me._lines("answerLine").X1 = _x
        Me._lines("answerLine").X2 = left + columnWidth
    End Sub

  Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Me.FractionDisplay.SetLocationTop(top)
        Me.Solution.SetLocationTop(top)

        ' Centres the equals sign on the fraction. For example, top 50, fraction height 40 and
        ' label height 14 give 63.
        Dim _y As Integer = top + Me.FractionDisplay.Height \ 2 - Me._labels("equals").Height \ 2
        Me._labels("equals").Top = _y

        ' Both ends use the same y, so the line is horizontal, 1px below the key's bottom.
        Me._lines("answerLine").Y1 = Me.Solution.Top + Me.Solution.Height + 1
        Me._lines("answerLine").Y2 = Me.Solution.Top + Me.Solution.Height + 1
    End Sub

  ''' <summary>
  ''' Moves every part by the same amount, keeping the layout from SetLocationLeft intact.
  ''' </summary>
  Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Me.FractionDisplay.AdjustLocationLeft(leftAdjustment)
        Me.Solution.AdjustLocationLeft(leftAdjustment)

        For Each _
            label As XLabel In Me._labels
            label.Left += leftAdjustment
        Next

        For Each _
            line As XLine In Me._lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub

  Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Me.FractionDisplay.AdjustLocationTop(topAdjustment)
        Me.Solution.AdjustLocationTop(topAdjustment)

        For Each _
            label As XLabel In Me._labels
            label.Top += topAdjustment
        Next

        For Each _
            line As XLine In Me._lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub

  ''' <summary>
  ''' The key keeps its own colour; ApplyKeyColorChange is the only path that recolours it.
  ''' </summary>
  Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        FractionDisplay.SetColor(newColor)

        For Each _
            label As XLabel In Me._labels
            label.Color = newColor
        Next

        For Each _
            line As XLine In Me._lines
            line.Color = newColor
        Next
    End Sub

  ''' <summary>
  ''' On equal widths the key's width is returned, which is the same value.
  ''' </summary>
  Public Function AcquireMaxWholeNumberWidth() As Integer
        Dim _wholeNumberWidthUserAnswer As Integer = Me.FractionDisplay.WholeNumber.Width
        Dim _wholeNumberWidthKey As Integer = Me.Solution.WholeNumber.Width
        If _wholeNumberWidthUserAnswer > _wholeNumberWidthKey Then
            Return _wholeNumberWidthUserAnswer
        Else
            Return _wholeNumberWidthKey
        End If
    End Function

  Public Function AcquireMaxFractionWidth() As Integer
        Dim _fractionWidthUserAnswer As Integer = Me.FractionDisplay.MaxFractionWidth()
        Dim _fractionWidthKey As Integer = Me.Solution.MaxFractionWidth()
        If _fractionWidthUserAnswer >= _fractionWidthKey Then
            Return _fractionWidthUserAnswer
        Else
            Return _fractionWidthKey
        End If
    End Function

  Public Overrides Function AcquireAnswerLabelWidth() As Integer
  End Function

  Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Me._lines("answerLine").Visible = visible
    End Sub

  Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.Solution.SetColor(keyColor)
    End Sub

  ''' <summary>
  ''' The key is drawn only when drawKey is set, but the answer line is always drawn unless hidden
  ''' by SetAnswerLineVisibility.
  ''' </summary>
  Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)

        If drawKey Then
            Me.Solution.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End If

        For Each _
            label As XLabel In Me._labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Next

        For Each _
            line As XLine In Me._lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

  Public Overrides Function AcquireFormattedSolution() As String
        Return Me.Solution.ToString()
    End Function

  ''' <summary>
  ''' Only the source fraction is written, inside an "exercise" element; with a Nothing writer
  ''' nothing is written and Nothing is returned.
  ''' </summary>
  Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("exercise")

            writer = Me.Fraction.WriteXml(writer)

            writer.WriteEndElement()
        End If
        Return writer
    End Function

  ''' <summary>
  ''' On OK the new fraction replaces the old one and both the display and the key are rebuilt. The
  ''' editor is disposed on both outcomes, and True is returned only when OK was chosen.
  ''' </summary>
  Public Overrides Function Edit() As Boolean
        Dim _changed As Boolean
        Dim _editor As New SimplifyingFractionsEditor()
        _editor.GroupBox1.Text = Me.ExerciseNumber.Text
        _editor.Setup(Me.Fraction)

        Dim _result As DialogResult = _editor.ShowDialog()
        If _result = Windows.Forms.DialogResult.OK Then
            Me.Fraction = _editor.AcquireEditedValues()
            Me.UpdateValues(Me.Fraction)
            Me.CalculateSolution()
            _changed = True
        End If
        _editor.Dispose()
        Return _changed
    End Function

  ''' <summary>
  ''' MemberwiseClone alone would leave the fraction, both displays, the collections and the number
  ''' label shared. Each is cloned so that moving or editing the copy leaves this exercise
  ''' unchanged.
  ''' </summary>
  Public Overrides Function Clone() As Object
        Dim _clone As SimplifyingFractionsExercise = Me.MemberwiseClone()

        _clone.Fraction = CType(Me.Fraction.Clone(), Fraction)
        _clone.FractionDisplay = CType(Me.FractionDisplay.Clone(), XFraction)
        _clone.Solution = CType(Me.Solution.Clone(), XFraction)

        _clone._labels = CType(Me._labels.Clone(), XLabelCollection)
        _clone._lines = CType(Me._lines.Clone(), XLineCollection)

        _clone.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)

        Return _clone
    End Function

#End Region

End Class
End Namespace
