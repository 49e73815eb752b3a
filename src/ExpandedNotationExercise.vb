' Lays out and draws one expanded-notation exercise: a number label, an expanded label, an answer
' line under the number, and ruled lines for writing out the expanded form. The value set supplies
' both texts, and its SolutionIsNumber flag decides which label is the answer. That flag picks the
' key-colored label, whether the answer line is active, whether ruled lines are built, and which
' label Draw shows only with the key. The expected order is CreateStructure, then
' RefreshStructureFormat to set texts and measure labels, then CalculateDimensions to size the
' area, then SetLocationLeft and SetLocationTop; the Adjust methods shift everything after
' placement.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml

Public Class ExpandedNotationExercise
    Inherits Items.Exercise

#Region "Declarations"
    ''' <summary>
    ''' Labels are stored under the keys "number" and "expanded"; every other method finds them by
    ''' these keys, and Draw compares label.Key against them.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    ''' <summary>
    ''' Holds only "numberLine", which Draw paints only while it is both Visible and Active.
    ''' </summary>
    Private _lines As New Components.XLineCollection
    ''' <summary>
    ''' Ruled lines rebuilt by CreateExpandedLines; this stays empty whenever the number itself is
    ''' the solution.
    ''' </summary>
    Private _expandedLines As New Components.XLineCollection
    Private _valueSet As New ExpandedNotationValueSet
    ''' <summary>
    ''' SetLocationLeft uses this value, not the number label's measured width, to place the
    ''' expanded label and to end the answer line; nothing in this class assigns it.
    ''' </summary>
    Private _numberLabelWidth As Integer
#End Region

#Region "Properties"
    Friend Property ValueSet() As ExpandedNotationValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As ExpandedNotationValueSet)
            _valueSet = value
        End Set
    End Property
    Public Property NumberLabelWidth() As Integer
        Get
            Return _numberLabelWidth
        End Get
        Set(ByVal value As Integer)
            _numberLabelWidth = value
        End Set
    End Property
#End Region

#Region "Methods"
    'Constructor
    Public Sub New(ByVal valueSet As ExpandedNotationValueSet)
        Me.ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' Must run before RefreshStructureFormat and the layout methods, because they look up
    ''' "number", "expanded" and "numberLine" by key and would fail if these were missing.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        _lines.Clear()
        'Labels
        Dim label As New Components.XLabel
        'number label
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "number")
        'expanded label
        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "expanded")

        'Lines
        Dim line As New Components.XLine 'line below the answer
        _lines.Add(line, "numberLine")
    End Sub

    ''' <summary>
    ''' A missing font falls back to a 12-point sans-serif font. Texts and font are set before
    ''' CalculateDimensions so each label is measured with its final content. The answer label gets
    ''' keyColor after the loop so it overrides the shared color, and the answer line is active only
    ''' when the number is the answer.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        If font Is Nothing Then
            'use the default font
            font = Utilities.GetFullStyleSansSerifFont(12.0F)
        End If

        'apply format to object
        Me.Color = color

        'apply format to components
        _labels.Item("number").Text = Me.ValueSet.NumberSolution
        _labels.Item("expanded").Text = Me.ValueSet.ExpandedSolution

        For Each label As Components.XLabel In _labels
            label.Font = font
            label.CalculateDimensions()
            label.Color = color
        Next

        If Me.ValueSet.SolutionIsNumber Then
            _labels.Item("number").Color = keyColor
            _lines.Item("numberLine").Active = True
        Else
            _labels.Item("expanded").Color = keyColor
            _lines.Item("numberLine").Active = False
        End If

        'lines
        For Each line As Components.XLine In _lines
            line.Color = color
        Next

    End Sub

    ''' <summary>
    ''' Integer division truncates; for example, a number label 20 high gives a step of 21, and an
    ''' expanded label 100 high gives 100 \ 21 = 4.
    ''' </summary>
    Public Function CalculateNumberOfLines() As Integer
        'calculate the number of lines needed for expanded (number and add signs) 
        Dim h As Integer = _labels.Item("number").Height + _
                           1 'line height is the number label height plus one

        Return (_labels.Item("expanded").Height \ h)
    End Function

    ''' <summary>
    ''' The expanded label's height is recalculated from the new width before the ruled lines and
    ''' the inner size are derived from it.
    ''' </summary>
    Public Overloads Sub CalculateDimensions(ByVal expandedWidth As Integer, ByVal numberOfLines As Integer)
        'Description: Calculate height and width of answer area
        'note: label height already calculated

        _labels.Item("expanded").Width = expandedWidth
        _labels.Item("expanded").CalculateHeight()

        CreateExpandedLines(numberOfLines)
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CreateExpandedLines(ByVal numberOfLines As Integer)
        'clear lines
        _expandedLines.Clear()

        If Me.ValueSet.SolutionIsNumber = False Then
            ' The inclusive bounds create numberOfLines + 1 lines, so 4 yields five lines and a
            ' negative count yields none.
            For i As Integer = 0 To numberOfLines
                Dim line As New Components.XLine
                line.Color = Color
                _expandedLines.Add(line)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Widths are summed rather than maximized, with 2 added per label; labels 60 and 200 wide give
    ''' 60+2+200+2 = 264 inner, and the outer width adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        'get max width
        Dim maxW As Integer
        For Each label As Components.XLabel In _labels
            Dim width As Integer = label.Width
            maxW += width
            maxW += 2 'add for spacing between components
        Next

        Me.InnerWidth = maxW
        Me.OuterWidth = maxW + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the expanded label sets the height, because it is the label that can wrap across
        ' several lines.
        Me.InnerHeight = _labels.Item("expanded").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        If Me.ValueSet.SolutionIsNumber Then
            'left answer
            Return _labels.Item("number").Width
        Else
            'right answer
            Return _labels.Item("expanded").Width
        End If
    End Function

    Public Function AcquireNumberLabelWidth() As Integer
        Return _labels.Item("number").Width
    End Function

    ''' <summary>
    ''' For example, with left 100, a numbering area 30 wide and NumberLabelWidth 50, the number
    ''' label starts at 130 and the expanded label at 184. The answer line runs from 130 to 180, and
    ''' each ruled line runs from 184 to left + columnWidth.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim newLeft As Integer = left + ExerciseNumberingAreaWidth
        'number label
        _labels.Item("number").Left = newLeft

        'add the number label's width
        newLeft += Me.NumberLabelWidth + 4

        'expanded label
        _labels.Item("expanded").Left = newLeft

        'note: label width already accounts for padding

        'answer line
        _lines.Item("numberLine").X1 = _labels.Item("number").Left
        _lines.Item("numberLine").X2 = _labels.Item("number").Left + NumberLabelWidth

        'expanded lines
        For Each line As Components.XLine In _expandedLines
            line.X1 = _labels.Item("expanded").Left
            line.X2 = left + columnWidth 'extends to the end of the column
        Next

    End Sub

    ''' <summary>
    ''' Both labels take Me.Top as set by the base call. The answer line sits at the bottom edge of
    ''' the number label. Ruled lines start one step below top, with each step 95% of the number
    ''' label height; a height of 20 gives steps of 19, so lines fall at top+19, top+38, and so on.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        'components
        For Each label As Components.XLabel In _labels
            label.Top = Me.Top
        Next

        'answer line
        _lines.Item("numberLine").Y1 = _labels.Item("number").Top + _
                                                  _labels.Item("number").Height
        _lines.Item("numberLine").Y2 = _labels.Item("number").Top + _
                                                  _labels.Item("number").Height

        'expanded lines
        Dim h As Integer = CInt(_labels.Item("number").Height * 0.95) 'lines are slightly closer than regular line spacing
        Dim t As Integer = top + h
        For Each line As Components.XLine In _expandedLines
            line.Y1 = t
            line.Y2 = t
            t += h
        Next

    End Sub

    ''' <summary>
    ''' Only the label holding the answer changes color; the other label and all lines keep the font
    ''' color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        If Me.ValueSet.SolutionIsNumber Then
            _labels.Item("number").Color = keyColor
        Else
            _labels.Item("expanded").Color = keyColor
        End If
    End Sub

    ''' <summary>
    ''' The editor's closing handler keeps the dialog open on OK until the text parses as a
    ''' non-negative decimal with a short fraction. If the dialog returns anything else, or the text
    ''' is empty, control leaves the Using block and the function returns the default False, leaving
    ''' the value set unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        'get number
        Using editor As New ExpandedNotationEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = CType(Me.ValueSet.Number, String)
        Dim dr As DialogResult = editor.ShowDialog()
        If dr = DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
            ' The new number replaces the old one before CalculateSolution, so the solution texts
            ' reflect the edit; RefreshStructureFormat must run again to show them.
            Me.ValueSet.Number = CType(editor.TextBox1.Text, Decimal)
            'recalculate answer
            Me.ValueSet.CalculateSolution()
            Return True
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.Solution
    End Function

    ''' <summary>
    ''' Covers both the answer line and the ruled lines; Draw still skips the answer line while it
    ''' is inactive.
    ''' </summary>
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        For Each line As Components.XLine In _lines
            line.Visible = visible
        Next
        For Each expLine As Components.XLine In _expandedLines
            expLine.Visible = visible
        Next
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        'labels
        For Each label As Components.XLabel In _labels
            label.Color = newColor
        Next
        'lines
        For Each line As Components.XLine In _lines
            line.Color = newColor
        Next
        'expanded lines
        For Each expLine As Components.XLine In _expandedLines
            expLine.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Every component moves by the same offset, so relative positions worked out by
    ''' SetLocationLeft are kept without repeating the layout.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As Components.XLabel In _labels
            label.Left += leftAdjustment
        Next
        For Each line As Components.XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
        For Each expLine As Components.XLine In _expandedLines
            expLine.X1 += leftAdjustment
            expLine.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Same as the left adjustment, but shifting vertical coordinates of labels, the answer line
    ''' and the ruled lines.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As Components.XLabel In _labels
            label.Top += topAdjustment
        Next
        For Each line As Components.XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
        For Each expLine As Components.XLine In _expandedLines
            expLine.Y1 += topAdjustment
            expLine.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies only references, so the value set, the three collections and the
    ''' exercise number are each replaced by what their own Clone returns; otherwise the copy would
    ''' point at the same objects as the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'clone exercise
        Dim ex As ExpandedNotationExercise = CType(Me.MemberwiseClone, ExpandedNotationExercise)

        'value set
        ex.ValueSet = CType(ValueSet.Clone, ExpandedNotationValueSet)

        'components
        ex._labels = CType(_labels.Clone, Components.XLabelCollection)
        ex._lines = CType(_lines.Clone, Components.XLineCollection)
        ex._expandedLines = CType(_expandedLines.Clone, Components.XLineCollection)

        'exercise number
        ex.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)

        Return ex
    End Function

    ''' <summary>
    ''' The exercise number always draws. The label holding the answer draws only when drawKey is
    ''' set, so printing without the key leaves a blank to fill in. Lines draw only when Visible,
    ''' and the answer line must also be Active.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        'exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        'determine which label to draw
        Dim key As String = String.Empty
        If Me.ValueSet.SolutionIsNumber Then
            key = "number"
        Else
            key = "expanded"
        End If
        'labels
        For Each label As Components.XLabel In _labels
            If label.Key = key Then
                'label contains the answer
                If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next

        For Each line As Components.XLine In _lines
            If line.Visible And line.Active Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each expLine As Components.XLine In _expandedLines
            If expLine.Visible Then expLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
