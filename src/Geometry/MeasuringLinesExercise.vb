Imports System.Xml
Imports System.Math
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components
Imports System.Drawing
Imports ZallaLor


Namespace Geometry

''' <summary>
''' One line to measure, with its answer shown above it on the key only.
''' </summary>
Public Class MeasuringLinesExercise
    Inherits Exercise

    Private Line As New XLine
    Private ValueSet As New MeasuringLinesValueSet
    Private SolutionDisplay As New XFraction

    Public Sub New()
    End Sub

    Public Sub New(ByVal valueSet As MeasuringLinesValueSet)
        Me.ValueSet = valueSet

        UpdateFraction()

    End Sub

    ''' <summary>
    ''' SolutionDisplay holds its own copy of the numbers. Run this after every CalculateSolution,
    ''' or the key shows the old answer.
    ''' </summary>
    Private Sub UpdateFraction()
        SolutionDisplay.SetValues(ValueSet.Solution.Numerator, ValueSet.Solution.Denominator, ValueSet.Solution.WholeNumber)
    End Sub

    Public Overrides Sub CreateStructure()
        'For this exercise, there is nothing to create.

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Drawing.Color, ByVal keyColor As Color)
        'Is run when the document is created and opened and also
        'whenever we change the font of the worksheet.


        If font Is Nothing Then font = Global.ZallaLor.MathResourceStudio.Math.Utilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)

        SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)
        SolutionDisplay.Unit.Text = Me.ValueSet.Unit
        Line.Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()
        'Called when we generate new data as well as when we refresh the data.
        'You will need to reset the height and width of your exercise in the subs below.

        SolutionDisplay.CalculateDimensions()

        'Reset the exercise width
        CalculateInnerWidth()

        CalculateInnerHeight()

    End Sub

    Private Sub CalculateInnerWidth()

        Dim exeWidth As Integer

        ' The width equals the drawn line length, since X2 is X1 plus LineLength. For example, a
        ' 400 line with a 30 numbering area gives an outer width of 430.
        exeWidth += Me.ValueSet.LineLength

        Me.InnerWidth = exeWidth
        Me.OuterWidth = exeWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeight()

        ' The line is drawn at the bottom edge of the solution display, so the height is that
        ' display plus the pen width.
        Me.InnerHeight = SolutionDisplay.Height + Line.Width

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        'The caller determines the location.
        'Here is where the control will be drawn and where we
        'set the boundaries for when it is selected, moved, resized, etc.

        MyBase.SetLocationLeft(left, columnWidth)

        'Move the main objects to the proper location
        Dim exeLeft As Integer = left + ExerciseNumberingAreaWidth

        'Set the left for the solution display
        SolutionDisplay.SetHorizontalLeft(exeLeft)

        'Move the line to the right location
        Line.X1 = exeLeft
        Line.X2 = Line.X1 + Me.ValueSet.LineLength

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        'The caller determines the location.
        'Here is where the control will be drawn and where we
        'set the boundaries for when it is selected, moved, resized, etc.

        MyBase.SetLocationTop(top)

        SolutionDisplay.SetLocationTop(top)

        Line.Y1 = SolutionDisplay.Top + SolutionDisplay.Height
        Line.Y2 = Line.Y1

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        ' Only the solution belongs to the key; the line keeps the font color.
        SolutionDisplay.SetColor(keyColor)

    End Sub

    Public Overrides Function Edit() As Boolean

        Using frmEditor As New MeasuringLinesEditor

        frmEditor.GroupBox1.Text = ExerciseNumber.Text

        ' The editor shows and edits the raw length, not the derived LineLength.
        frmEditor.TextBox1.Text = CStr(ValueSet.RawLineLength)

        Dim dr As DialogResult = frmEditor.ShowDialog()

        If dr = Windows.Forms.DialogResult.OK AndAlso frmEditor.TextBox1.Text <> String.Empty Then
            ' The editor only closes with OK once the text parses to 25..1300, so CInt gets a
            ' valid number.
            ValueSet.RawLineLength = CInt(frmEditor.TextBox1.Text)

            ' The solution must be recalculated before UpdateFraction copies it to the display.
            ValueSet.CalculateSolution()
            UpdateFraction()

            Return True

        End If
        End Using

    End Function

    Public Overrides Function AcquireFormattedSolution() As String

        Return ValueSet.Solution.ToString

    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        'Only thing is the line.
        Line.Color = newColor

    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        'Used for when a "master" component is resized via the mouse.
        'Actions:
        '      Moves all part of the exercise

        MyBase.AdjustLocationLeft(leftAdjustment)

        'Offset the solution
        SolutionDisplay.AdjustLocationLeft(leftAdjustment)

        'Offset the line
        Line.X1 += leftAdjustment
        ' Both ends move by the same amount, so the length is kept.
        Line.X2 += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        'Used for when a "master" component is resized via the mouse.
        'Actions:
        '       Moves the exercise number
        '       Moves the problem and solution

        MyBase.AdjustLocationTop(topAdjustment)

        SolutionDisplay.AdjustLocationTop(topAdjustment)

        'Offset the line
        Line.Y1 += topAdjustment
        Line.Y2 += topAdjustment

    End Sub

    Public Overrides Function Clone() As Object

        Dim newEx As MeasuringLinesExercise

        'Shallow copy
        newEx = CType(MemberwiseClone, MeasuringLinesExercise)

        'Deep copy
        newEx.SolutionDisplay = CType(SolutionDisplay.Clone, XFraction)
        newEx.ValueSet = CType(ValueSet.Clone, MeasuringLinesValueSet)
        newEx.Line = CType(Me.Line.Clone, XLine)
        newEx.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return newEx

    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, _
                               ByVal offsetTop As Integer, ByVal zoom As Single, _
                               ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        'X and Y are the top/left locations of the item
        'zoom is the current zoom level
        'drawKey is a boolean designation for whether to take the drawKey variable into
        'account when rendering. If True, we are to draw the key (the red) color) if we
        'had declared any items as being part of the key.

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        ' The student copy shows only the line; the measured answer appears on the key.
        If drawKey = True Then
            SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End If

        Line.Draw(graphics, offsetLeft, offsetTop, zoom)

    End Sub

    ''' <summary>
    ''' Exercises are not written. The set saves its value sets, and SetupAfterOpen rebuilds the
    ''' exercises from them.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        Return Nothing

    End Function

End Class

End Namespace
