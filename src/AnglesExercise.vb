Imports System.Xml

Public Class AnglesExercise
    Inherits Items.Exercise

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal valueSet As AnglesValueSet)
        MyBase.New()
        'associate the passed value set with this item
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region "Data Members"

    Private _labels As New Components.XLabelCollection
    Private _lines As New Components.XLineCollection

    ''' <summary>
    ''' Angle drawn by this exercise
    ''' </summary>
    Private Angle As Angle
    ''' <summary>
    ''' Value set associated with this exercise
    ''' </summary>
    Private ValueSet As New AnglesValueSet

#End Region

    ''' <summary>
    ''' Rebuilds the angle from the value set and recreates the parts keyed "answer" and
    ''' "answerLine". Every other member looks them up by these keys, so this must run before
    ''' any formatting, layout or drawing call, and a renamed key must change everywhere.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        'empty array lists
        _labels.Clear()
        _lines.Clear()

        'create new Angle component
        With Me
            .Angle = New Angle(ValueSet.AngleBase, ValueSet.AngleSweep)
        End With

        ' The answer text is filled in later by RefreshStructureFormat, which also measures
        ' it.
        Dim label As New Components.XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "answer")

        'create answer line
        Dim line As New Components.XLine
        _lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' A Nothing font falls back to Arial 12 regular. The angle is made square at angleSize.
    ''' The answer label takes keyColor, while the angle and the answer line take color.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal color As Color, ByVal keyColor As Color, ByVal angleSize As Integer)
        If (font Is Nothing) Then
            font = Utilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
        End If

        With Me.Angle
            'preserve existing dimension
            .Height = angleSize
            .Width = angleSize
        End With
        'preserve existing key text
        _labels("answer").Text = Me.ValueSet.Solution
        'alter properties of labels that are used in all task types
        With _labels("answer")
            ' CalculateDimensions below measures the text assigned just above, so it must stay
            ' after that assignment and this font change.
            .Font = font
            .Color = keyColor
            'recalculate the dimensions based on the change
            .CalculateDimensions()
        End With

        'forward color change to all angle type objects
        Me.Angle.Color = color
        _lines("answerLine").Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer

        With Me
            width += .Angle.Width
        End With

        Me.InnerWidth = width
        ' An angle 120 wide with a 30 pixel numbering area gives InnerWidth 120 and OuterWidth
        ' 150.
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        With Me
            ' The 2 pixel gap must match the one in SetLocationTop. An angle 120 high, a label
            ' 20 high and a line width of 1 give 143.
            .InnerHeight = .Angle.Height + 2 + _labels("answer").Height + _lines("answerLine").Width
        End With
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width
    End Function

    Public Overloads Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        With Me
            ' The angle and the answer label share one left edge after the numbering area. The
            ' answer line spans the angle's width, not the label's.
            .Angle.Left = left + .ExerciseNumberingAreaWidth
            _labels("answer").Left = left + .ExerciseNumberingAreaWidth
            _lines("answerLine").X1 = _labels("answer").Left
            _lines("answerLine").X2 = _labels("answer").Left + .Angle.Width
        End With
    End Sub

    Public Overloads Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        With Me
            .Angle.Top = top
            ' The label sits 2 pixels below the angle, and the line runs level along the
            ' label's bottom edge.
            _labels("answer").Top = top + .Angle.Height + 2
            _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
            _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
        End With
    End Sub

    ''' <summary>
    ''' Used to toggle answer display and the change answer color.
    ''' </summary>
    ''' <remarks>called when toggled by student</remarks>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Using dialog As New AnglesEditor
        With dialog
            ' Only the sweep can be edited here; the base angle keeps the value it was created
            ' with.
            .GroupBox1.Text = Me.ExerciseNumber.Text
            .TextBox1.Text = CStr(ValueSet.AngleSweep)
        End With

        ' Returns False when the dialog is cancelled or the box is left empty. CInt throws on
        ' text that is not a number. The solution is recalculated before the angle is updated
        ' so the key and the drawing agree.
        If dialog.ShowDialog() = DialogResult.OK Then
            'check to make sure a change was made by the user
            If dialog.TextBox1.Text <> String.Empty Then
                'PARSE THE DATA FROM THE popup window
                'angle
                ValueSet.AngleSweep = CInt(dialog.TextBox1.Text)
                'calculate solution
                ValueSet.CalculateSolution()
                'update the angle
                With Me
                    .Angle.Update(ValueSet.AngleSweep)
                End With

                Return True
            End If
        End If
        End Using

    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines("answerLine").Visible = visible
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        'intentionally change this color (only applies to answer)
        'all lines
        For Each _line As Components.XLine In _lines
            ' The answer label is not touched here; its color changes only through
            ' ApplyKeyColorChange.
            _line.Color = newColor
        Next
        'angle
        Me.Angle.Color = newColor
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Labels, both ends of every line and the angle all move by the same amount, so their
        ' layout relative to each other holds.
        MyBase.AdjustLocationLeft(leftAdjustment)

        'intentionally excludes exercise number (a label)
        'labels
        For Each _label As Components.XLabel In _labels
            _label.Left += leftAdjustment
        Next
        'lines
        For Each _line As Components.XLine In _lines
            _line.X1 += leftAdjustment
            _line.X2 += leftAdjustment
        Next
        'angle
        Me.Angle.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' Same as AdjustLocationLeft, but vertical.
        MyBase.AdjustLocationTop(topAdjustment)

        'intentionally excludes exercise number (a label)
        'labels
        For Each _label As Components.XLabel In _labels
            _label.Top += topAdjustment
        Next
        'lines
        For Each _line As Components.XLine In _lines
            _line.Y1 += topAdjustment
            _line.Y2 += topAdjustment
        Next
        'angle
        Me.Angle.Top += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        'allow base class to handle simple copy
        Dim item As AnglesExercise = MyBase.MemberwiseClone()

        'handle clone for value object (at its level)
        With Me
            ' MemberwiseClone copies references only, so each reference member gets its own
            ' clone. Without this, edits to the copy would change the original.
            item.ValueSet = CType(.ValueSet.Clone(), AnglesValueSet)
            'handle clone of local variables
            item.Angle = CType(.Angle.Clone(), Angle)
            item._labels = CType(._labels.Clone(), Components.XLabelCollection)
            item._lines = CType(._lines.Clone(), Components.XLineCollection)
            'redundant to ensure resources are handled properly for this local instance
            item.ExerciseNumber = CType(.ExerciseNumber.Clone(), Components.XLabel)
        End With

        Return item
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        'draw the exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        'draw the angle
        Me.Angle.Draw(graphics, zoom, offsetLeft, offsetTop)

        'draw the labels
        For Each _label As Components.XLabel In _labels
            ' The answer label is drawn only when drawKey is set. Lines follow their own
            ' Visible flag instead.
            If _label.Key = "answer" Then
                If drawKey Then
                    _label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                _label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next

        'draw the answer lines
        For Each _line As Components.XLine In _lines
            If _line.Visible Then
                _line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

End Class
