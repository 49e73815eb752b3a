' Wraps an EquationsDefinedVariableExpression as a worksheet exercise, forwarding sizing, styling,
' drawing and XML writing to that expression while the base Exercise keeps its own position and
' numbering label. CalculateDimensions derives the widths from the expression before any
' placement. The location methods pass ExerciseNumberingAreaWidth and a 4-unit padding so the
' expression sits to the right of the number. Each location change updates the base first, then
' moves the expression by the same amount so the two stay in step.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Xml

Imports ZallaLor.MathResourceStudio.Components

Namespace Algebra

Public Class EquationsDefinedVariableExercise
    Inherits Items.Exercise

    Private _expression As EquationsDefinedVariableExpression
    Public Property Expression() As EquationsDefinedVariableExpression
        Get
            Return _expression
        End Get
        Set(ByVal value As EquationsDefinedVariableExpression)
            _expression = value
        End Set
    End Property

#Region "Constructor"
    Public Sub New(ByVal expression As EquationsDefinedVariableExpression)
        Me.Expression = expression
    End Sub
#End Region

#Region "Structure"
    Public Overrides Sub CreateStructure()
        'Width and Height Overrides
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Expression.AcquireAnswerWidth()
    End Function
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Expression.SetAnswerLineVisibility(visible)
    End Sub
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        Expression.ApplyFontColorChange(newColor)
    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Expression.Refresh(font, color, keyColor)
    End Sub
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Expression.RefreshKeyColor(keyColor)
    End Sub
#End Region

#Region "Dimensions and Location"
    Public Overrides Sub CalculateDimensions()
        ' The expression width is padded by 4 on each side; for example, a width of 100 gives
        ' InnerWidth 108, and with a numbering area of 20 the OuterWidth is 128.
        InnerWidth = Expression.CalculateWidth() + 4 + 4
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
        InnerHeight = Expression.CalculateHeight()
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The expression gets the same left edge plus the numbering area width and the 4-unit
        ' padding used in CalculateDimensions, so it can offset itself past the exercise number.
        Expression.SetLocationLeft(left, ExerciseNumberingAreaWidth, 4, columnWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Expression.SetLocationTop(top)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Expression.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Expression.AdjustLocationTop(topAdjustment)
    End Sub
#End Region

#Region "Drawing"
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        ' The number label and the expression share the same offsets and zoom so they stay
        ' aligned, but only the expression receives drawKey.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Expression.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
    End Sub
#End Region

#Region "Writing"
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' A Nothing writer is returned unchanged with nothing written; otherwise the expression's
        ' output is nested inside an Exercise element.
        If writer IsNot Nothing Then
            writer.WriteStartElement("Exercise")

            writer = Expression.WriteXml(writer)

            writer.WriteEndElement() 'Exercise
        End If
        Return writer
    End Function
#End Region

#Region "Miscellaneous"
    Public Overrides Function AcquireFormattedSolution() As String
        Dim result As String = String.Empty
        ' An empty Answer is reported as "None" instead of returning the Solution text.
        If Expression.Answer = String.Empty Then
            result = "None"
        Else
            result = Expression.Solution
        End If
        Return result
    End Function

    Public Overrides Function Edit() As Boolean
        ' No value is assigned, so the function returns the Boolean default of False after showing
        ' the message.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references only, so the expression and the number label are
        ' cloned separately to keep the copy from sharing them with the original.
        Dim newExercise As EquationsDefinedVariableExercise = CType(Me.MemberwiseClone(), EquationsDefinedVariableExercise)
        newExercise.Expression = CType(Me.Expression.Clone, EquationsDefinedVariableExpression)
        newExercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return newExercise
    End Function
#End Region
End Class

End Namespace
