' Lays out and draws one rectangle-measuring exercise: a rectangle with its width fraction centred
' below it, its height fraction to its right, and optional perimeter and area rows centred inside
' it. Sizes and answers come from a MeasuringRectanglesValueSet. UpdateFraction copies those
' answers into the display fractions. A typical sequence is RefreshStructureFormat (fonts and
' rectangle size), then CalculateDimensions (measuring), then SetLocationLeft and SetLocationTop
' (placing), then Draw. Edit reopens the sizes in MeasuringRectanglesEditor and recomputes the
' answers.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components

Namespace Geometry
Public Class MeasuringRectanglesExercise
    Inherits Exercise

#Region " Constructors "
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The value set must already hold its four solution fractions, because UpdateFraction reads
    ''' their parts immediately.
    ''' </summary>
    Public Sub New(ByVal valueSet As MeasuringRectanglesValueSet)
        mValueSet = valueSet
        UpdateFraction()
    End Sub
#End Region

#Region " Private Member Variables "
    'Exercise
    Private mValueSet As New MeasuringRectanglesValueSet
    'Structure
    Private mFractionWidth As New XFraction
    Private mFractionHeight As New XFraction
    Private mFractionPerimeter As New XFraction
    Private mFractionArea As New XFraction
    Private mRectangle As New XRectangle
    Private mLabelPerimeter As New XLabel
    Private mLabelArea As New XLabel
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Copies each solution's numerator, denominator and whole number into the matching display
    ''' fraction. It must run again after any change to the value set's solutions, as Edit does.
    ''' </summary>
    Private Sub UpdateFraction()
        mFractionWidth.SetValues(mValueSet.SolutionWidth.Numerator, mValueSet.SolutionWidth.Denominator, mValueSet.SolutionWidth.WholeNumber)
        mFractionHeight.SetValues(mValueSet.SolutionHeight.Numerator, mValueSet.SolutionHeight.Denominator, mValueSet.SolutionHeight.WholeNumber)
        mFractionPerimeter.SetValues(mValueSet.SolutionPerimeter.Numerator, mValueSet.SolutionPerimeter.Denominator, mValueSet.SolutionPerimeter.WholeNumber)
        mFractionArea.SetValues(mValueSet.SolutionArea.Numerator, mValueSet.SolutionArea.Denominator, mValueSet.SolutionArea.WholeNumber)
    End Sub
    ''' <summary>
    ''' Only the two labels' alignment is fixed here. Texts, fonts and colours are set in
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overloads Overrides Sub CreateStructure()
        mLabelPerimeter.Alignment = StringAlignment.Center
        mLabelArea.Alignment = StringAlignment.Center
    End Sub
    ''' <summary>
    ''' Falls back to 12pt regular Arial when no font is given, but reducedFont is passed on
    ''' unchanged. This must run before CalculateDimensions, because the measuring there uses these
    ''' fonts and the rectangle size copied from the value set.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal keyColor As Color)
        If font Is Nothing Then
            font = Utilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
        End If
        mRectangle.Width = mValueSet.Width
        mRectangle.Height = mValueSet.Height
        mFractionWidth.Update(font, reducedFont, keyColor, keyColor)
        mFractionHeight.Update(font, reducedFont, keyColor, keyColor)
        mFractionPerimeter.Update(font, reducedFont, keyColor, keyColor)
        mFractionArea.Update(font, reducedFont, keyColor, keyColor)
        mLabelPerimeter.Text = My.Resources.LabelPerimeter
        mLabelPerimeter.Font = font
        mLabelPerimeter.Color = keyColor
        mLabelArea.Text = My.Resources.LabelArea
        mLabelArea.Font = font
        mLabelArea.Color = keyColor
    End Sub
    ''' <summary>
    ''' Every child is measured before the inner size is computed, because that computation reads
    ''' the children's widths and heights.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        mFractionWidth.CalculateDimensions()
        mFractionHeight.CalculateDimensions()
        mFractionPerimeter.CalculateDimensions()
        mFractionArea.CalculateDimensions()
        mLabelPerimeter.CalculateDimensions()
        mLabelArea.CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub
    ''' <summary>
    ''' The height fraction sits to the right of the rectangle, so the two widths add. For example,
    ''' a 300-wide rectangle and a 40-wide fraction give an InnerWidth of 340, plus the numbering
    ''' area for OuterWidth.
    ''' </summary>
    Private Sub CalculateInnerWidth()
        'Shape, width/height fraction
        Dim offsetX As Integer = mRectangle.Width
        offsetX += mFractionHeight.Width
        InnerWidth = offsetX
        OuterWidth = offsetX + ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' The width fraction sits directly below the rectangle, so the two heights add.
    ''' </summary>
    Private Sub CalculateInnerHeight()
        InnerHeight = mRectangle.Height + mFractionWidth.Height
    End Sub
    ''' <summary>
    ''' Needs the widths from CalculateDimensions. Each row's width is the label, a 1-unit gap and
    ''' the fraction. The wider row is centred on the rectangle, and both rows share that left edge
    ''' so that labels and fractions line up. For example, rectangle left 100 and width 300 with
    ''' rows 80 and 60 gives 100 + 150 - 40 = 210. When the rows are equal, the area width is used,
    ''' which gives the same result.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim offsetX As Integer = left + ExerciseNumberingAreaWidth
        mRectangle.Left = offsetX
        mFractionHeight.SetHorizontalLeft(offsetX + mRectangle.Width)
        mFractionWidth.SetHorizontalLeft(offsetX + (mRectangle.Width \ 2) - (mFractionWidth.Width \ 2))
        Dim labelWidthPerimeter As Integer = mFractionPerimeter.Width
        labelWidthPerimeter += mLabelPerimeter.ExactWidth + 1
        Dim labelWidthArea As Integer = mFractionArea.Width
        labelWidthArea += mLabelArea.ExactWidth + 1
        ' Despite its name, this ends up holding the shared x position of both rows, not a width.
        Dim labelWidth As Integer
        If labelWidthPerimeter > labelWidthArea Then
            labelWidth = labelWidthPerimeter
            labelWidth = offsetX + (mRectangle.Width \ 2) - (labelWidth \ 2)
        Else
            labelWidth = labelWidthArea
            labelWidth = offsetX + (mRectangle.Width \ 2) - (labelWidth \ 2)
        End If
        mLabelPerimeter.Left = labelWidth
        mFractionPerimeter.SetHorizontalLeft(labelWidth + mLabelPerimeter.ExactWidth + 1)
        mLabelArea.Left = labelWidth
        mFractionArea.SetHorizontalLeft(labelWidth + mLabelArea.ExactWidth + 1)
    End Sub
    ''' <summary>
    ''' Needs the heights from CalculateDimensions. The perimeter row ends at the rectangle's
    ''' vertical middle and the area row starts there. For example, top 50, height 200 and a
    ''' perimeter fraction height of 30 put the perimeter at 120 and the area at 150. The labels
    ''' align with the top of each fraction's whole-number part.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        mRectangle.Top = top
        mFractionHeight.SetLocationTop(mRectangle.Top + (mRectangle.Height \ 2) - (mFractionHeight.Height \ 2))
        mFractionWidth.SetLocationTop(mRectangle.Top + mRectangle.Height)
        mFractionPerimeter.SetLocationTop(mRectangle.Top + (mRectangle.Height \ 2) - mFractionPerimeter.Height)
        mFractionArea.SetLocationTop(mRectangle.Top + (mRectangle.Height \ 2))
        mLabelPerimeter.Top = mFractionPerimeter.WholeNumber.Top
        mLabelArea.Top = mFractionArea.WholeNumber.Top
    End Sub
    ''' <summary>
    ''' Recolours every key element: all four fractions and both labels.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        mFractionHeight.SetColor(keyColor)
        mFractionWidth.SetColor(keyColor)
        mFractionPerimeter.SetColor(keyColor)
        mFractionArea.SetColor(keyColor)
        mLabelPerimeter.Color = keyColor
        mLabelArea.Color = keyColor
    End Sub
    ''' <summary>
    ''' The editor's own closing check keeps the dialog open while values are invalid. After OK, the
    ''' order matters: SetDimensions snaps the sizes and builds width and height,
    ''' CalculatePerimeterArea uses those, and UpdateFraction copies the results for display. Any
    ''' other outcome falls through to the Boolean default, False. Layout is not recomputed here.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim editor As New MeasuringRectanglesEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = CStr(Me.mValueSet.BaseWidth)
        editor.TextBox2.Text = CStr(Me.mValueSet.BaseHeight)
        Dim response As DialogResult = editor.ShowDialog()
        If response = Windows.Forms.DialogResult.OK AndAlso Not editor.TextBox1.Text = String.Empty AndAlso Integer.TryParse(editor.TextBox2.Text, Nothing) Then
            mValueSet.BaseWidth = CInt(editor.TextBox1.Text)
            mValueSet.BaseHeight = CInt(editor.TextBox2.Text)
            mValueSet.SetDimensions()
            mValueSet.CalculatePerimeterArea()
            UpdateFraction()
            Return True
        End If
    End Function
    ''' <summary>
    ''' Produces text such as "W=… H=…", with " P=…" and " A=…" appended only when the value set's
    ''' Perimeter and Area flags are on. Each value is the Fraction's ToString.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Dim perimeterAndArea As String = String.Empty
        perimeterAndArea = "W=" & mValueSet.SolutionWidth.ToString & " H=" & mValueSet.SolutionHeight.ToString
        If mValueSet.Perimeter = True Then perimeterAndArea &= " P=" & mValueSet.SolutionPerimeter.ToString
        If mValueSet.Area = True Then perimeterAndArea &= " A=" & mValueSet.SolutionArea.ToString
        Return perimeterAndArea
    End Function
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
    End Sub
    ''' <summary>
    ''' Shifts the rectangle, all four fractions and both labels by the same amount, so their
    ''' relative layout is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        mFractionHeight.AdjustLocationLeft(leftAdjustment)
        mFractionWidth.AdjustLocationLeft(leftAdjustment)
        mFractionPerimeter.AdjustLocationLeft(leftAdjustment)
        mFractionArea.AdjustLocationLeft(leftAdjustment)
        mLabelPerimeter.Left += leftAdjustment
        mLabelArea.Left += leftAdjustment
        mRectangle.Left += leftAdjustment
    End Sub
    ''' <summary>
    ''' Same vertical shift for every child, mirroring AdjustLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        mFractionHeight.AdjustLocationTop(topAdjustment)
        mFractionWidth.AdjustLocationTop(topAdjustment)
        mFractionPerimeter.AdjustLocationTop(topAdjustment)
        mFractionArea.AdjustLocationTop(topAdjustment)
        mLabelPerimeter.Top += topAdjustment
        mLabelArea.Top += topAdjustment
        mRectangle.Top += topAdjustment
    End Sub
    ''' <summary>
    ''' Starts from a memberwise copy, then replaces the value set, every drawing child and the
    ''' numbering label with the result of their own Clone calls.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim c As MeasuringRectanglesExercise = DirectCast(MemberwiseClone(), MeasuringRectanglesExercise)

        'Exercise
        c.mValueSet = DirectCast(mValueSet.Clone(), MeasuringRectanglesValueSet)

        'Structure
        c.mRectangle = DirectCast(mRectangle.Clone(), XRectangle)
        c.mFractionWidth = DirectCast(mFractionWidth.Clone(), XFraction)
        c.mFractionHeight = DirectCast(mFractionHeight.Clone(), XFraction)
        c.mFractionPerimeter = DirectCast(mFractionPerimeter.Clone(), XFraction)
        c.mFractionArea = DirectCast(mFractionArea.Clone(), XFraction)
        c.mLabelPerimeter = DirectCast(mLabelPerimeter.Clone(), XLabel)
        c.mLabelArea = DirectCast(mLabelArea.Clone(), XLabel)

        'Numbering Label
        c.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)

        'Return
        Return c
    End Function
    ''' <summary>
    ''' The exercise number and the rectangle are always drawn. Width and height fractions appear
    ''' only with drawKey, and the perimeter and area rows additionally need their value-set flags.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        If drawKey = True Then
            mFractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            mFractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            If mValueSet.Perimeter = True Then
                mFractionPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
                mLabelPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
            If mValueSet.Area = True Then
                mFractionArea.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
                mLabelArea.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        End If
        mRectangle.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class
End Namespace
