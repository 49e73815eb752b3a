' Wraps a single EquationsExpression as an exercise and forwards nearly every formatting, layout,
' drawing and serialization call to it. The base Exercise keeps the numbering label and the
' exercise's own geometry, while the expression holds the equation content and its answer.
' Positioning and adjustment methods update the base first and then move the expression by the
' same values, so the two stay aligned. Editing is not supported and only shows a message.
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components
Imports System.Xml

Namespace Algebra

#Region " Algebra.EquationsIExercise "

    Public Class EquationsIExercise
        Inherits Exercise

#Region " Shared Fields/Properties/Methods "

#End Region

#Region " Constructors "

        Public Sub New(ByVal expression As EquationsExpression)
            Me.Expression = expression
        End Sub

#End Region

#Region " Fields / Properties "

        Private _expression As EquationsExpression
        Public Property Expression() As EquationsExpression
            Get
                Return _expression
            End Get
            Set(ByVal Value As EquationsExpression)
                _expression = Value
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' The expression arrives whole through the constructor, so there is no structure to build
        ''' here.
        ''' </summary>
        Public Overrides Sub CreateStructure()

            ' Nothing to do.

        End Sub
        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return Me.Expression.AcquireAnswerWidth
        End Function
        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            Me.Expression.SetAnswerLineVisibility(visible)
        End Sub
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            Me.Expression.ApplyFontColorChange(newColor)
        End Sub
        Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
            Me.Expression.Refresh(font, color, keyColor)
        End Sub
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            Me.Expression.RefreshKeyColor(keyColor)
        End Sub
        Public Overrides Sub CalculateDimensions()
            ' The expression width gets 4 units of padding on each side; for example, an
            ' expression 100 wide gives InnerWidth 108, and with a numbering area of 30,
            ' OuterWidth becomes 138.
            Me.InnerWidth = Me.Expression.CalculateWidth + 4 + 4
            Me.OuterWidth = Me.InnerWidth + MyBase.ExerciseNumberingAreaWidth
            Me.InnerHeight = Me.Expression.CalculateHeight
        End Sub
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' Passes the numbering area width and the same 4-unit padding used in
            ' CalculateDimensions, so the expression can place itself inside the column.
            Me.Expression.SetLocationLeft(left, MyBase.ExerciseNumberingAreaWidth, 4, columnWidth)
        End Sub
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            Me.Expression.SetLocationTop(top)
        End Sub
        ''' <summary>
        ''' The same delta goes to the base and to the expression; applying it to only one would
        ''' leave the number and the equation out of line.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Me.Expression.AdjustLocationLeft(leftAdjustment)
        End Sub
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Me.Expression.AdjustLocationTop(topAdjustment)
        End Sub
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            ' The number is drawn first and the expression after it; drawKey is passed only to the
            ' expression.
            MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Me.Expression.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End Sub
        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As XmlTextWriter
            ' A null writer is returned unchanged and nothing is written.
            If writer IsNot Nothing Then
                writer.WriteStartElement("Exercise")
                ' The expression writes its content inside the Exercise element and returns the
                ' writer to continue with.
                writer = Me.Expression.WriteXml(writer)
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        Public Overrides Function AcquireFormattedSolution() As String
            Dim solution As String = String.Empty
            ' An empty answer is reported as the text "None" rather than a blank solution.
            If Me.Expression.Answer = String.Empty Then
                solution = "None"
            Else
                solution = Me.Expression.Answer
            End If
            Return solution
        End Function
        Public Overrides Function Edit() As Boolean
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
            ' Nothing converts to False for a Boolean, so callers see the edit as not made.
            Return Nothing
        End Function
        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references, so the expression and number label are replaced
            ' with their own clones to keep copies independent.
            Dim duplicate As EquationsIExercise = DirectCast(MemberwiseClone(), EquationsIExercise)
            duplicate.Expression = DirectCast(Me.Expression.Clone, EquationsExpression)
            duplicate.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
            Return duplicate
        End Function

#End Region

    End Class

#End Region

End Namespace
