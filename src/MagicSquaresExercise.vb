' Lays out and draws a magic-square exercise. It has a grid filled from a MagicSquaresValueSet, a
' caption below the grid, and an answer label beside the caption showing the magic number.
' CreateStructure must run first to build the grid. RefreshStructureFormat then fills the cells
' and measures the labels, and CalculateDimensions and the SetLocation methods depend on those
' measurements. Moves and colour changes are passed on to the parts they concern, so those parts
' stay aligned.
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math

Public Class MagicSquaresExercise
    Inherits Exercise

    ''' <summary>
    ''' The grid's Width and Height set the exercise size and where the labels sit.
    ''' </summary>
    Private MyFlexTable As New FlexTable
    ''' <summary>
    ''' The caption under the grid; its measured width pushes the answer label to the right.
    ''' </summary>
    Private MagicNumberLabel As New XLabel
    ''' <summary>
    ''' Shown in the key colour and drawn only when the key is drawn.
    ''' </summary>
    Private AnswerLabel As New XLabel

#Region "Properties"

    Friend Property ValueSet() As MagicSquaresValueSet

#End Region

    ''' <summary>
    ''' Only stores the value set; the grid is not built until CreateStructure runs.
    ''' </summary>
    Sub New(ByVal valueSet As MagicSquaresValueSet)
        Me.ValueSet = valueSet
    End Sub

#Region "Setup Structure"

    Public Overrides Sub CreateStructure()
        Select Case Me.ValueSet.SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                Me.MyFlexTable.Build(3, 3)

            Case MagicSquaresSizeEnumeration.FourXFour
                Me.MyFlexTable.Build(4, 4)

        End Select
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer, ByVal magicNumberLabelText As String)
        If font Is Nothing Then font = Utilities.GetFullStyleSansSerifFont(12)
        Me.Color = color

        ' Values go into cells in collection order, so Numbers must not hold more entries than the
        ' grid built by CreateStructure has cells (9 or 16).
        For index As Integer = 0 To Me.ValueSet.Numbers.Count - 1
            Me.MyFlexTable.Cells(index).Text = CStr(Me.ValueSet.Numbers(index).Value)
        Next
        Me.ApplyHints()

        Me.MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)

        Me.MagicNumberLabel.Text = magicNumberLabelText
        Me.MagicNumberLabel.Font = font
        ' Measured only after text and font are set, because CalculateDimensions and
        ' SetLocationLeft read these widths.
        Me.MagicNumberLabel.CalculateDimensions()
        Me.MagicNumberLabel.Color = color
        Me.MagicNumberLabel.Alignment = StringAlignment.Near

        Me.AnswerLabel.Text = CStr(Me.ValueSet.MagicNumber)
        Me.AnswerLabel.Font = font
        Me.AnswerLabel.CalculateDimensions()
        Me.AnswerLabel.Color = keyColor
        Me.AnswerLabel.Alignment = StringAlignment.Near
    End Sub

    ''' <summary>
    ''' Index advances column by column, with rows inside each column, so on a three by three grid
    ''' index 1 is row 1, column 0. Hint numbers become non-answer cells and all others become
    ''' answer cells.
    ''' </summary>
    Private Sub ApplyHints()
        Dim index As Integer
        For column As Integer = 0 To Me.MyFlexTable.Columns.Count - 1
            For row As Integer = 0 To Me.MyFlexTable.Rows.Count - 1
                If Me.ValueSet.Numbers(index).IsHint Then
                    Me.MyFlexTable.Rows(row).Cells(column).Answer = False
                Else
                    Me.MyFlexTable.Rows(row).Cells(column).Answer = True
                End If
                index += 1
            Next
        Next
    End Sub

#End Region

#Region "Dimensions"

    Public Overrides Sub CalculateDimensions()
        ' Takes the larger of the two labels side by side and the grid: labels of 80 and 20 beside
        ' a 120-wide grid give 120.
        Dim width As Integer = Me.MagicNumberLabel.Width + Me.AnswerLabel.Width
        If width < Me.MyFlexTable.Width Then width = Me.MyFlexTable.Width

        Me.InnerWidth = width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
        ' The 2 is the gap between grid and caption that SetLocationTop also applies.
        Me.InnerHeight = Me.MyFlexTable.Height + 2 + Me.MagicNumberLabel.Height
    End Sub

#End Region

#Region "Positioning"

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Me.MyFlexTable.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
        Me.MagicNumberLabel.Left = left + Me.ExerciseNumberingAreaWidth
        ' Relies on the caption width measured in RefreshStructureFormat.
        Me.AnswerLabel.Left = left + Me.ExerciseNumberingAreaWidth + Me.MagicNumberLabel.Width
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Me.MyFlexTable.SetLocationTop(Me.Top)
        ' Labels sit 2 below the grid, matching CalculateDimensions.
        Me.MagicNumberLabel.Top = top + Me.MyFlexTable.Height + 2
        Me.AnswerLabel.Top = top + Me.MyFlexTable.Height + 2
    End Sub

#End Region

#Region "Change Property"

    ''' <summary>
    ''' The caption keeps the font colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.MyFlexTable.RefreshKeyColor(keyColor)
        Me.AnswerLabel.Color = keyColor
    End Sub

#End Region

#Region "Edit"

    Public Overrides Function Edit() As Boolean
        ' With no Return, the function yields the default False.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, _
            MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' The answer label stays in the key colour.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Me.MyFlexTable.ApplyFontColorChange(newColor)
        Me.MagicNumberLabel.Color = newColor
    End Sub

    ''' <summary>
    ''' Every part shifts by the same amount, so the layout is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Me.MyFlexTable.AdjustLocationLeft(leftAdjustment)
        Me.MagicNumberLabel.Left += leftAdjustment
        Me.AnswerLabel.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me.MyFlexTable.AdjustLocationTop(topAdjustment)
        Me.MagicNumberLabel.Top += topAdjustment
        Me.AnswerLabel.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' The memberwise copy still points at the original's grid, labels, number and value set, so
    ''' each is replaced with its own clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim target As MagicSquaresExercise = CType(Me.MemberwiseClone, MagicSquaresExercise)
        target.ValueSet = CType(Me.ValueSet.Clone, MagicSquaresValueSet)
        target.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        target.MyFlexTable = CType(Me.MyFlexTable.Clone, FlexTable)
        target.MagicNumberLabel = CType(Me.MagicNumberLabel.Clone, XLabel)
        target.AnswerLabel = CType(Me.AnswerLabel.Clone, XLabel)
        Return target
    End Function

    ''' <summary>
    ''' Draws the number, grid and caption, then the answer only for the key.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Me.MyFlexTable.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Me.MagicNumberLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        If drawKey Then Me.AnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
    End Sub

#Region "Read/Write XML"

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
