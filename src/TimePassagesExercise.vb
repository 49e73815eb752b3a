' Lays out, draws, edits and copies one clock-arithmetic exercise: a starting-time clock beside a
' result clock, with a question label underneath. All values come from a TimePassagesValueSet.
' CreateStructure builds both clocks from its current and result times, and RefreshStructureFormat
' then applies font, colors and face. After SetClockDiameter, CalculateDimensions derives every
' size from the diameters, and SetLocationLeft and SetLocationTop place the parts using the same
' gaps. Edit passes the four inputs through a TimePassagesEditor dialog, recomputes the solution
' and refreshes both clocks.
#Region " Imports directives "

Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing.Printing

#End Region    ' Imports directives

Public Class TimePassagesExercise
    Inherits Items.Exercise

#Region " Variables Declarations "


    ''' <summary>
    ''' AnalogClock1 shows the current time and is always drawn without the key. AnalogClock2 shows
    ''' the result time and is the only part that takes the key color and the drawKey flag.
    ''' </summary>
    Private AnalogClock1 As AnalogClock
    Private AnalogClock2 As AnalogClock
    Private QuestionLabel As New Components.XLabel
    ''' <summary>
    ''' Created with a default value set, so the properties are readable after the parameterless
    ''' constructor; the other constructor replaces it.
    ''' </summary>
    Private _valueSet As New TimePassagesValueSet
    Friend Property ValueSet() As TimePassagesValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal Value As TimePassagesValueSet)
            _valueSet = Value
        End Set
    End Property

#End Region    ' Variables Declarations

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal valueSet As TimePassagesValueSet)
        MyBase.New()
        Me.ValueSet = valueSet
    End Sub

#End Region    ' Constructors

#Region " Exercise Structure "

    ''' <summary>
    ''' Must run before RefreshStructureFormat and the sizing and layout methods, which all
    ''' dereference both clocks. AnalogClock takes minutes before hours.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        'Create primary components
        Me.AnalogClock1 = New AnalogClock(Me.ValueSet.CurrentMinutes, Me.ValueSet.CurrentHours)
        Me.AnalogClock2 = New AnalogClock(Me.ValueSet.ResultMinutes, Me.ValueSet.ResultHours)

    End Sub

    'RefreshStructureFormat: This function sets properties after the components have been created.
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        'Set the font
        If font Is Nothing Then
            ' A missing font falls back to a 12-point face, so the clocks and the label always get
            ' a font.
            font = GetFullStyleSansSerifFont(12.0!)
        End If
        Me.AnalogClock1.Font = font

        With Me.AnalogClock1
            .Color = color
            .KeyColor = keyColor
            ' Both clocks share the 12-hour type and the value set's face. Only Active differs:
            ' True for the starting clock, False for the result clock.
            .ClockType = TimeClockEnumeration.Hour12
            .ClockFace = Me.ValueSet.ClockFace
            .Active = True
            .Refresh()
        End With

        With Me.AnalogClock2
            .Font = font
            .Color = color
            .KeyColor = keyColor
            .ClockType = TimeClockEnumeration.Hour12
            .ClockFace = Me.ValueSet.ClockFace
            .Active = False
            .Refresh()
        End With

        'QuestionLabel
        Me.QuestionLabel.Alignment = StringAlignment.Near
        Me.QuestionLabel.Text = Me.ValueSet.Question
        Me.QuestionLabel.Font = font
        ' Runs after Text and Font are assigned, so it sees the final question text and font.
        Me.QuestionLabel.CalculateDimensions()
        Me.QuestionLabel.Color = color

    End Sub

    ''' <summary>
    ''' Reads both diameters, so SetClockDiameter must run first. Example: two 100-pixel clocks give
    ''' a 202-wide label, and its height is calculated before the inner height uses it.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        'Set width and height for components that depend on other components
        Me.QuestionLabel.Width = AnalogClock1.Diameter + 2 + AnalogClock2.Diameter
        Me.QuestionLabel.CalculateHeight()
        Me.CalculateInnerWidth()
        Me.CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        Dim tmpWidth As Integer
        ' The clocks sit 4 pixels apart. With 100-pixel diameters the row is 204 wide, which beats
        ' a 202-wide label, giving InnerWidth 204 and OuterWidth 204 plus the numbering area.
        tmpWidth += AnalogClock1.Diameter + 4 + AnalogClock2.Diameter
        If tmpWidth < QuestionLabel.Width Then tmpWidth = QuestionLabel.Width
        Me.InnerWidth = tmpWidth
        Me.OuterWidth = tmpWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        ' Clock height (the first diameter), plus a 2-pixel gap, plus the label height.
        ' SetLocationTop uses the same diameter + 2 offset to place the label.
        Me.InnerHeight = Me.AnalogClock1.Diameter + 2 + Me.QuestionLabel.Height
    End Sub

    ''' <summary>
    ''' Both clocks get the same size, which the layout relies on, since the height and the label
    ''' top use only AnalogClock1's diameter.
    ''' </summary>
    Public Sub SetClockDiameter(ByVal diameter As Integer)
        Me.AnalogClock1.Diameter = diameter
        Me.AnalogClock2.Diameter = diameter
    End Sub

#End Region    ' Exercise Structure

#Region " Exercise Layout "

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        'This function sets the left of all components
        MyBase.SetLocationLeft(left, columnWidth)
        Me.AnalogClock1.Left = left + ExerciseNumberingAreaWidth
        ' Starts after the first clock plus the same 4-pixel gap used in CalculateInnerWidth, so
        ' the row matches InnerWidth.
        Me.AnalogClock2.Left = left + ExerciseNumberingAreaWidth + 4 + AnalogClock1.Diameter
        Me.QuestionLabel.Left = left + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        'This function sets the top of all components
        MyBase.SetLocationTop(top)
        Me.AnalogClock1.Top = top
        Me.AnalogClock2.Top = top
        Me.QuestionLabel.Top = top + AnalogClock1.Diameter + 2
    End Sub

#End Region    ' Exercise Layout

#Region " Exercise Shapes Color Change "

    ''' <summary>
    ''' Only the result clock carries the key, so the starting clock keeps its font color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        'This function applies a color change to objects based on KeyColor
        Me.AnalogClock2.KeyColor = keyColor
    End Sub

#End Region   ' Exercise Shapes Color Change

#Region " Exercise Font Color Change "

    ''' <summary>
    ''' On any result other than OK the value set stays unchanged and the function returns False,
    ''' the Visual Basic default for a Boolean function.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using editor As New TimePassagesEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.NumericUpDown1.Value = CType(Me.ValueSet.CurrentHours, Decimal)
        editor.NumericUpDown2.Value = CType(Me.ValueSet.CurrentMinutes, Decimal)
        editor.NumericUpDown3.Value = CType(Me.ValueSet.NextHours, Decimal)
        editor.NumericUpDown4.Value = CType(Me.ValueSet.NextMinutes, Decimal)

        Dim result As DialogResult = editor.ShowDialog()

        If result = System.Windows.Forms.DialogResult.OK Then
            Me.ValueSet.CurrentHours = Convert.ToInt32(editor.NumericUpDown1.Value)
            Me.ValueSet.CurrentMinutes = Convert.ToInt32(editor.NumericUpDown2.Value)
            Me.ValueSet.NextHours = Convert.ToInt32(editor.NumericUpDown3.Value)
            Me.ValueSet.NextMinutes = Convert.ToInt32(editor.NumericUpDown4.Value)
            ' Must follow the four assignments, because ResultMinutes, ResultHours and Question
            ' are derived from them.
            Me.ValueSet.CalculateSolution()
            Me.AnalogClock1.Update(Me.ValueSet.CurrentMinutes, Me.ValueSet.CurrentHours)
            Me.AnalogClock2.Update(Me.ValueSet.ResultMinutes, Me.ValueSet.ResultHours)
            Return True
        End If
        End Using
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        'This function applies a color change to components based on Font Color
        Me.AnalogClock1.Color = newColor
        Me.AnalogClock2.Color = newColor
        Me.QuestionLabel.Color = newColor
    End Sub

#End Region    ' Exercise Font Color

#Region " Exercise Location Adjustments "

    ''' <summary>
    ''' Shifts every part by the same delta, keeping the relative layout set by SetLocationLeft and
    ''' SetLocationTop.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Me.AnalogClock1.Left += leftAdjustment
        Me.AnalogClock2.Left += leftAdjustment
        Me.QuestionLabel.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me.AnalogClock1.Top += topAdjustment
        Me.AnalogClock2.Top += topAdjustment
        Me.QuestionLabel.Top += topAdjustment
    End Sub

#End Region    ' Exercise Location Adjustments

#Region " Exercise Cloning "

    ''' <summary>
    ''' MemberwiseClone shares references, so the value set, both clocks and both labels are
    ''' replaced by their own clones. Without this, editing or moving the copy would change the
    ''' original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'This function clones the exercise
        Dim exercise As TimePassagesExercise = MyBase.MemberwiseClone
        exercise.ValueSet = CType(Me.ValueSet.Clone, TimePassagesValueSet)
        exercise.AnalogClock1 = CType(Me.AnalogClock1.Clone, AnalogClock)
        exercise.AnalogClock2 = CType(Me.AnalogClock2.Clone, AnalogClock)
        exercise.QuestionLabel = CType(Me.QuestionLabel.Clone, Components.XLabel)
        exercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)
        Return exercise
    End Function

#End Region    ' Exercise Cloning

#Region " Exercise Drawing "

    Public Overrides Sub Draw(ByVal graphics As Graphics, _
                              ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, _
                              ByVal zoom As Single, _
                              ByVal stringFormat As StringFormat, _
                              ByVal drawKey As Boolean)
        'This function draws the object based on its structure, format, and layout

        'Draw exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        'Draw the clock faces
        Me.AnalogClock1.Draw(graphics, zoom, offsetLeft, offsetTop, stringFormat, False)
        ' The starting clock always gets drawKey False; only the result clock follows the caller's
        ' flag.
        Me.AnalogClock2.Draw(graphics, zoom, offsetLeft, offsetTop, stringFormat, drawKey)

        'Draw the question
        Me.QuestionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

    End Sub

#End Region    ' Exercise Drawing

#Region " Exercise XML "

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region    ' Exercise XML

#Region " Exercise Disposal "

    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        'This function is called when the object is disposed.
        Try
            ' The Disposed flag makes repeated calls do nothing more. The clocks are released only
            ' when disposing is True, and the base Dispose runs in Finally even if a clock throws.
            If Not Me.Disposed Then
                If disposing Then
                    'Dispose any other undisposed objects here
                    Me.AnalogClock1.Dispose()
                    Me.AnalogClock2.Dispose()
                End If
            End If
            Me.Disposed = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region    ' Exercise Disposal

End Class
