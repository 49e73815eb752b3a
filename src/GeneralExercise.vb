' Provides the shared behaviour for exercises whose keyed labels and lines are built by derived
' classes: shifting, recolouring, drawing, cloning and toggling the answer lines. The answer label
' is drawn only when a key is requested and keeps its own colour when the text colour changes, and
' the lines keyed answerLine, answerLine1 and answerLine2 are shown or hidden together.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items
Imports System.Drawing

Public MustInherit Class GeneralExercise
    Inherits Exercise

#Region " Properties "

    ''' <summary>
    ''' Derived classes supply formatting; as Shadows, calls made through an Exercise-typed
    ''' reference bind to the base member instead.
    ''' </summary>
    Public MustOverride Shadows Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

    Public ReadOnly Property Lines() As XLineCollection
        Get
            Return _lines
        End Get
    End Property
    Private _lines As XLineCollection = New XLineCollection

    Public ReadOnly Property Labels() As XLabelCollection
        Get
            Return _labels
        End Get
    End Property
    Private _labels As XLabelCollection = New XLabelCollection

#End Region

#Region " Constructors "

    Protected Sub New()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Assumes the derived layout has added a label keyed answer.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Me.Labels("answer").Width
    End Function

    ''' <summary>
    ''' Lines with any other key keep their visibility.
    ''' </summary>
    Public Overrides Sub SetAnswerLineVisibility(visible As Boolean)
        For Each line As XLine In Me.Lines
            Select Case line.Key
                Case "answerLine", "answerLine1", "answerLine2"
                    line.Visible = visible
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The answer label keeps its own colour, while every other label and all lines take the new
    ''' one.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each label In Me.Labels
            If label.Key <> "answer" Then
                label.Color = newColor
            End If
        Next
        For Each line In Me.Lines
            line.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        ' After the base shift, every label and both ends of every line move by the same amount.
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label In Me.Labels
            label.Left += leftAdjustment
        Next
        For Each line In Me.Lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        ' Shifts labels and both line ends down by the same amount as the base.
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label In Me.Labels
            label.Top += topAdjustment
        Next
        For Each line In Me.Lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' The answer label is drawn only when drawKey is set; all other labels always are, and lines
    ''' only when visible.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, _
                              ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, _
                              ByVal zoom As Single, _
                              ByVal stringFormat As StringFormat, _
                              ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        For Each label In Me.Labels
            If label.Key = "answer" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next

        For Each line In Me.Lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the supplied instance with cloned labels, lines and exercise number and returns it; a
    ''' null target throws ArgumentNullException.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExercise As GeneralExercise) As GeneralExercise
        If clonedExercise Is Nothing Then
            Throw New ArgumentNullException("clonedExercise")
        End If

        clonedExercise._labels = CType(Me._labels.Clone, XLabelCollection)
        clonedExercise._lines = CType(Me._lines.Clone, XLineCollection)
        clonedExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return clonedExercise
    End Function

#End Region

End Class
