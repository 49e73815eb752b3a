' Lays out and draws a circle drill: a circle picture with a target number and an operator symbol
' at its centre, ten values on an inner ring and ten answers on an outer ring. CreateStructure
' builds the twenty ring labels. RefreshStructureFormat then fills every label's text, font and
' colour from the value set and measures it. CalculateDimensions and the SetLocationLeft and
' SetLocationTop pair place the circle and the labels, using the measured label sizes to centre
' each one. Draw paints the picture scaled by zoom and shows the outer answers only when it is
' drawing the key.
Imports System.Drawing.Imaging
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components
Imports System.Xml.XPath

Namespace CircleDrills
Public Class CircleDrillExercise
    Inherits Exercise

    ''' <summary>
    ''' The centre labels hold the operator symbol and the target number; SetLocationLeft and
    ''' SetLocationTop position both around the circle's middle.
    ''' </summary>
    Private m_OperandLabel As New XLabel
    Private m_TargetLabel As New XLabel
    ''' <summary>
    ''' Ten labels per ring, matched by index to the value set: the inner ring shows values, and the
    ''' outer ring shows solutions in the key colour.
    ''' </summary>
    Private m_InnerLabels As New XLabelCollection
    Private m_OuterLabels As New XLabelCollection

#Region "StructureConstructor"

    Friend Property ValueSet() As CircleDrillValueSet
        Get
            Return Me._valueSet
        End Get
        Set(ByVal Value As CircleDrillValueSet)
            Me._valueSet = Value
        End Set
    End Property
    Private _valueSet As New CircleDrillValueSet

    Friend Property CircleDrillImage() As Metafile
        Get
            Return Me._circleDrillImage
        End Get
        Set(ByVal Value As Metafile)
            Me._circleDrillImage = Value
        End Set
    End Property
    Private _circleDrillImage As Metafile

    ''' <summary>
    ''' Side of the square the circle picture is drawn into, in layout units; every size and ring
    ''' position in this class is derived from it.
    ''' </summary>
    Friend Property Diameter() As Integer
        Get
            Return Me._diameter
        End Get
        Set(ByVal Value As Integer)
            Me._diameter = Value
        End Set
    End Property
    Private _diameter As Integer

    ''' <summary>
    ''' Compared with Enums.OperationsEnumeration to choose the centre symbol and how the two centre
    ''' labels are stacked.
    ''' </summary>
    Public Property Operation() As Integer
        Get
            Return Me._operation
        End Get
        Set(ByVal Value As Integer)
            Me._operation = Value
        End Set
    End Property
    Private _operation As Integer

    ''' <summary>
    ''' Leaves CircleDrillImage as Nothing; Draw then paints no picture, because it catches the
    ''' exception DrawImage raises.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal valueSet As CircleDrillValueSet, ByVal operation As Integer)
        MyBase.New()
        Me.ValueSet = valueSet
        Me.Operation = operation

        CircleDrillImage = GetMetaImageFromAssembly("circledrill.wmf")
    End Sub

    ''' <summary>
    ''' Must run before SetLocationTop, whose ring loop indexes positions 0 to 9 directly; clearing
    ''' first keeps each ring at exactly ten labels if this runs again.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_TargetLabel.Alignment = StringAlignment.Center
        m_OperandLabel.Alignment = StringAlignment.Center

        m_InnerLabels.Clear()
        Dim label As XLabel
        For c As Integer = 0 To 9
            label = New XLabel
            label.Alignment = StringAlignment.Center
            m_InnerLabels.Add(label)
        Next

        m_OuterLabels.Clear()
        For c As Integer = 0 To 9
            label = New XLabel
            label.Alignment = StringAlignment.Center
            m_OuterLabels.Add(label)
        Next
    End Sub

    ' called to set the font and color of the structure
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal diameter As Integer)
        ' always fallback to default font if any problem.
        If font Is Nothing Then font = GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)

        ' Stored before any layout, because CalculateDimensions, both SetLocation methods and Draw
        ' all read Diameter.
        Me.Diameter = diameter

        Me.Font = font
        Me.Color = color

        ' An Operation outside these four cases leaves the operand label with its previous text.
        Select Case Me.Operation
            Case Enums.OperationsEnumeration.Addition
                m_OperandLabel.Text = My.Resources.SymbolAddition
            Case Enums.OperationsEnumeration.Subtraction
                m_OperandLabel.Text = My.Resources.SymbolSubtraction
            Case Enums.OperationsEnumeration.Multiplication
                m_OperandLabel.Text = My.Resources.SymbolMultiplication
            Case Enums.OperationsEnumeration.Division
                m_OperandLabel.Text = Math.Utilities.GetHorizontalDivisionFormat()
        End Select
        m_OperandLabel.Font = font
        m_OperandLabel.Color = color
        m_OperandLabel.KeyColor = keyColor

        ' Measuring gives the label the Width and Height that SetLocationLeft and SetLocationTop
        ' use to centre it.
        m_OperandLabel.CalculateDimensions()

        ' so the structure can be recalculated
        m_TargetLabel.Text = CStr(ValueSet.Target)
        m_TargetLabel.Font = font
        m_TargetLabel.Color = color
        m_TargetLabel.KeyColor = keyColor

        m_TargetLabel.CalculateDimensions()

        Dim i As Integer
        ' i starts at 0, its default value, so inner label n shows AcquireValue(n).
        For Each value As XLabel In m_InnerLabels
            value.Text = CStr(ValueSet.AcquireValue(i))
            value.Font = font
            value.Color = color

            value.CalculateDimensions()

            i += 1
        Next

        i = 0
        ' Answers take keyColor as their ordinary colour, and Draw paints them only when drawKey
        ' is True.
        For Each solution As XLabel In m_OuterLabels
            solution.Text = CStr(ValueSet.AcquireSolution(i))
            solution.Font = font
            solution.Color = keyColor

            solution.CalculateDimensions()

            i += 1
        Next
    End Sub

#End Region

#Region "Layout Method Overrides "

    ''' <summary>
    ''' The exercise occupies a Diameter-sized square with the numbering column to its left, so only
    ''' the outer width adds ExerciseNumberingAreaWidth; Diameter 200 with a 30-wide numbering
    ''' column gives an inner size of 200 by 200 and an outer width of 230.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = Me.Diameter
        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = Me.Diameter
        InnerHeight = height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Centres both labels on the circle's middle column: with left 100, a numbering width of 30,
    ''' Diameter 200 and a label 20 wide, Left = 130 + 100 − 10 = 220.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim innerLeft As Integer = left + ExerciseNumberingAreaWidth

        m_TargetLabel.Left = innerLeft + (Me.Diameter \ 2) - (m_TargetLabel.Width \ 2)
        m_OperandLabel.Left = innerLeft + (Me.Diameter \ 2) - (m_OperandLabel.Width \ 2)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Dim innerTop As Integer = top

        ' For division, the symbol sits above the centre line with 10% of its height crossing it,
        ' and the target starts just above the line so it reads below the symbol. Otherwise the
        ' target sits mostly above the centre and the symbol starts at it. CType rounds each
        ' Double result to an Integer.
        If Me.Operation = Enums.OperationsEnumeration.Division Then
            m_OperandLabel.Top = CType(innerTop + (Me.Diameter \ 2) - (m_OperandLabel.Height * 0.9), Integer)
            m_TargetLabel.Top = CType(innerTop + (Me.Diameter \ 2) - (m_TargetLabel.Height * 0.1), Integer)
        Else ' all other functions
            m_TargetLabel.Top = CType(innerTop + (Me.Diameter \ 2) - (m_TargetLabel.Height * 0.8), Integer)
            m_OperandLabel.Top = innerTop + (Me.Diameter \ 2)
        End If


        ' Ring placement happens only here and reads the current Left, so calling SetLocationLeft
        ' after this moves the centre labels but leaves both rings where they were.
        Me.SetInnerLocations()
    End Sub

    ''' <summary>
    ''' Inner values go on a radius of 0.23 × Diameter and outer answers on 0.4 × Diameter around
    ''' the same centre, so inner value n and outer answer n lie on the same spoke.
    ''' </summary>
    Private Sub SetInnerLocations()
        Dim center As Point = New Point( _
            Me.Left + Me.ExerciseNumberingAreaWidth + Me.Diameter \ 2, _
            Me.Top + Me.Diameter \ 2)
        Dim degrees, radius As Double
        Dim p, d As Point

        radius = Me.Diameter * 0.23
        ' Adding 36 before each use gives angles 54, 90, 126 … 378 (that is, 18): ten spokes 36°
        ' apart, with label 1 straight up. With Diameter 200 the inner radius is 46, so label 1's
        ' point is (centre.X, centre.Y − 46).
        degrees = 18
        For i As Integer = 0 To 9
            degrees += 36
            p = GetPoint(degrees, radius, center)
            ' Subtracting half the measured size puts the label's middle, not its top-left corner,
            ' on the spoke point.
            d = New Point(p.X - m_InnerLabels(i).Width \ 2, p.Y - m_InnerLabels(i).Height \ 2)

            m_InnerLabels(i).Left = d.X
            m_InnerLabels(i).Top = d.Y
        Next

        radius = Me.Diameter * 0.4
        degrees = 18
        For i As Integer = 0 To 9
            degrees += 36
            p = GetPoint(degrees, radius, center)
            d = New Point(p.X - m_OuterLabels(i).Width \ 2, p.Y - m_OuterLabels(i).Height \ 2)

            m_OuterLabels(i).Left = d.X
            m_OuterLabels(i).Top = d.Y
        Next
    End Sub

    ''' <summary>
    ''' Converts polar to screen coordinates. Y is subtracted because screen Y grows downward, so
    ''' 90° points up. Each offset is rounded first: radius 80 at 54° gives (+47, −65).
    ''' </summary>
    Private Shared Function GetPoint(ByVal Degrees As Double, ByVal Radius As Double, ByVal Center As Point) As Point
        Dim Angle As Double = Degrees * (System.Math.PI / 180)
        Return New Point With {.X = CInt(Center.X + System.Math.Round(Radius * System.Math.Cos(Angle))), _
                               .Y = CInt(Center.Y - System.Math.Round(Radius * System.Math.Sin(Angle)))}
    End Function

    ' assumes other structure reformating will be done by the containing page
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' The target and operand labels keep the KeyColor they were given in
        ' RefreshStructureFormat.
        For Each solution As XLabel In m_OuterLabels
            solution.Color = keyColor
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog closes with OK and non-empty text; on any other path the
    ''' function reaches End Function without a Return and yields False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New CircleDrillEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        editor.TextBox1.Text = CStr(ValueSet.Target)

        Dim result As DialogResult = editor.ShowDialog()

        If result = Windows.Forms.DialogResult.OK _
            AndAlso editor.TextBox1.Text <> String.Empty Then
            ' CDec throws on text that is not a number, and nothing here catches it. The labels
            ' keep their old text until RefreshStructureFormat runs again.
            ValueSet.Target = CDec(editor.TextBox1.Text.Trim())
            ' Recomputes the solutions from the new target; for division it also recomputes the
            ' shown values.
            Me.ValueSet.CalculateSolution()
            Return True

        End If
        End Using

    End Function

#End Region

#Region "StructureFormat"

    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' The outer answer labels are left alone because they carry the key colour, which changes only
    ''' through ApplyKeyColorChange.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        Me.Color = newColor
        m_TargetLabel.Color = newColor
        m_OperandLabel.Color = newColor

        For Each value As XLabel In m_InnerLabels
            value.Color = newColor
        Next

    End Sub

#End Region

#Region "Placement Adjustment"

    ''' <summary>
    ''' Every label moves by the same amount, so the layout built by SetLocationLeft, SetLocationTop
    ''' and SetInnerLocations keeps its shape without being recomputed.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As System.Int32)
        MyBase.AdjustLocationLeft(leftAdjustment)

        m_TargetLabel.Left += leftAdjustment
        m_OperandLabel.Left += leftAdjustment

        For Each value As XLabel In m_InnerLabels
            value.Left += leftAdjustment
        Next

        For Each solution As XLabel In m_OuterLabels
            solution.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As System.Int32)
        MyBase.AdjustLocationTop(topAdjustment)

        m_TargetLabel.Top += topAdjustment
        m_OperandLabel.Top += topAdjustment

        For Each value As XLabel In m_InnerLabels
            value.Top += topAdjustment
        Next

        For Each solution As XLabel In m_OuterLabels
            solution.Top += topAdjustment
        Next
    End Sub

#End Region

#Region "Clone"

    ''' <summary>
    ''' MemberwiseClone copies references only, so the value set, the picture and every label are
    ''' cloned separately. Without this, moving or recolouring the copy's labels would also move or
    ''' recolour the original's.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim exercise As CircleDrillExercise
        exercise = CType(Me.MemberwiseClone(), CircleDrillExercise)

        exercise.ValueSet = CType(Me.ValueSet.Clone(), CircleDrillValueSet)
        If Me.CircleDrillImage IsNot Nothing Then exercise.CircleDrillImage = CType(Me.CircleDrillImage.Clone(), Metafile)

        exercise.m_OperandLabel = CType(Me.m_OperandLabel.Clone(), XLabel)
        exercise.m_TargetLabel = CType(Me.m_TargetLabel.Clone(), XLabel)
        exercise.m_InnerLabels = CType(Me.m_InnerLabels.Clone(), XLabelCollection)
        exercise.m_OuterLabels = CType(Me.m_OuterLabels.Clone(), XLabelCollection)

        exercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)

        Return exercise
    End Function

#End Region

#Region "Draw"

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If stringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        ' Layout positions are scaled by zoom and then shifted by the offsets: Left 100, a
        ' numbering width of 30, zoom 2 and offsetLeft 50 give x = 130 × 2 − 50 = 210.
        Dim rect As RectangleF = New RectangleF((Me.Left + Me.ExerciseNumberingAreaWidth) * zoom - offsetLeft, _
            Me.Top * zoom - offsetTop, Me.Diameter * zoom, Me.Diameter * zoom)
        ' A failed picture draw, including a Nothing image that DrawImage rejects with an
        ' ArgumentNullException, is ignored so that the numbers are still drawn.
        Try
            graphics.DrawImage(Me.CircleDrillImage, rect)
        Catch ex As Runtime.InteropServices.ExternalException
        Catch ex As ArgumentException
        End Try

        m_TargetLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        m_OperandLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        For Each value As XLabel In m_InnerLabels
            value.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Next

        If drawKey = True Then
            For Each solution As XLabel In m_OuterLabels
                solution.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Next
        End If
    End Sub

#End Region

#Region "WriteToXML"

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

#Region "Dispose"

    ''' <summary>
    ''' The picture is disposed only on an explicit Dispose, not from a finaliser, and only once;
    ''' the base Dispose runs even if this part throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Disposed Then
                If disposing AndAlso Me.CircleDrillImage IsNot Nothing Then
                    Me.CircleDrillImage.Dispose()
                End If
            End If

            Me.Disposed = True

        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region



End Class
End Namespace
