' Base type for exercises: it holds layout measurements, font and colours, and a label for the
' exercise number. Derived types override the empty Calculate and Acquire hooks to work out their
' solution and size. AcquireFormattedSolution is what AnswerBankItem reads to build its answer
' text. The number label travels with the exercise: RefreshExerciseNumber sets its font and
' measures it, SetExerciseNumber sets its text, and the location overrides keep it right-aligned
' within the numbering width and level with the exercise top. SetLocationLeft reads the label's
' current Width, so any call that changes the label's size must come before it.
Imports ZallaLor.MathResourceStudio.Items

Namespace Items
    Public MustInherit Class Exercise
        Inherits Item

#Region " Public Constants "

        Public Const Spacing1 As Integer = 1
        Public Const Spacing2 As Integer = 2
        Public Const Spacing3 As Integer = 3
        Public Const Spacing4 As Integer = 4

#End Region

#Region " State "

        Private _name As String = String.Empty
        Private _orientation As Enums.OrientationEnumeration
        Private _outerWidth As Integer
        Private _maxWidth As Integer
        Private _innerWidth As Integer
        Private _innerWidthSansAnswer As Integer
        Private _innerHeight As Integer
        Private _right As Integer
        Private _first As Boolean
        Private _font As Font
        Private _color As Color
        Private _keyColor As Color
        Private _formatStyle As ExerciseFormatStyleEnumeration

        ''' <summary>
        ''' Created together with the exercise, so RefreshExerciseNumber and the location overrides
        ''' can use it straight away without a null check.
        ''' </summary>
        Private _exerciseNumber As New Components.XLabel
        Private _answerLineWidth As Integer
        Private _answerLineVisible As Boolean
        Private _exerciseNumberingAreaWidth As Integer
        Private _exerciseNumberingWidth As Integer
        Private _operandSpacer As Integer = 2
        Private _exerciseIndex As Integer
        Private _currencyAlignmentFactor As Integer

#End Region 'State

#Region " Public Properties "

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property Orientation() As Enums.OrientationEnumeration
            Get
                Return _orientation
            End Get
            Set(ByVal value As Enums.OrientationEnumeration)
                _orientation = value
            End Set
        End Property

        Public Property OuterWidth() As Integer
            Get
                Return _outerWidth
            End Get
            Set(ByVal value As Integer)
                _outerWidth = value
            End Set
        End Property

        Public Property MaxWidth() As Integer
            Get
                Return _maxWidth
            End Get
            Set(ByVal value As Integer)
                _maxWidth = value
            End Set
        End Property

        Public Property InnerWidth() As Integer
            Get
                Return _innerWidth
            End Get
            Set(ByVal value As Integer)
                _innerWidth = value
            End Set
        End Property

        Public Property InnerWidthSansAnswer() As Integer
            Get
                Return _innerWidthSansAnswer
            End Get
            Set(ByVal value As Integer)
                _innerWidthSansAnswer = value
            End Set
        End Property

        Public Property InnerHeight() As Integer
            Get
                Return _innerHeight
            End Get
            Set(ByVal value As Integer)
                _innerHeight = value
            End Set
        End Property

        Public Property Right() As Integer
            Get
                Return _right
            End Get
            Set(ByVal value As Integer)
                _right = value
            End Set
        End Property

        Public Property First() As Boolean
            Get
                Return _first
            End Get
            Set(ByVal value As Boolean)
                _first = value
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property

        Public Property Color() As System.Drawing.Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        Public Property KeyColor() As System.Drawing.Color
            Get
                Return _keyColor
            End Get
            Set(ByVal value As Color)
                _keyColor = value
            End Set
        End Property

        Public Property FormatStyle() As ExerciseFormatStyleEnumeration
            Get
                Return _formatStyle
            End Get
            Set(ByVal value As ExerciseFormatStyleEnumeration)
                _formatStyle = value
            End Set
        End Property

        Public Property ExerciseNumber() As Components.XLabel
            Get
                Return _exerciseNumber
            End Get
            Set(ByVal value As Components.XLabel)
                _exerciseNumber = value
            End Set
        End Property

        Public Property AnswerLineWidth() As Integer
            Get
                Return _answerLineWidth
            End Get
            Set(ByVal value As Integer)
                _answerLineWidth = value
            End Set
        End Property

        Public Property AnswerLineVisible() As Boolean
            Get
                Return _answerLineVisible
            End Get
            Set(ByVal value As Boolean)
                _answerLineVisible = value
            End Set
        End Property

        Public Property ExerciseNumberingAreaWidth() As Integer
            Get
                Return _exerciseNumberingAreaWidth
            End Get
            Set(ByVal value As Integer)
                _exerciseNumberingAreaWidth = value
            End Set
        End Property

        Public Property ExerciseNumberingWidth() As Integer
            Get
                Return _exerciseNumberingWidth
            End Get
            Set(ByVal value As Integer)
                _exerciseNumberingWidth = value
            End Set
        End Property

        Public Property OperandSpacer() As Integer
            Get
                Return _operandSpacer
            End Get
            Set(ByVal value As Integer)
                _operandSpacer = value
            End Set
        End Property

        Public Property ExerciseIndex() As Integer
            Get
                Return _exerciseIndex
            End Get
            Set(ByVal value As Integer)
                _exerciseIndex = value
            End Set
        End Property

        Public Property CurrencyAlignmentFactor() As Integer
            Get
                Return _currencyAlignmentFactor
            End Get
            Set(ByVal value As Integer)
                _currencyAlignmentFactor = value
            End Set
        End Property

#End Region 'Public Properties

#Region "New"

        ''' <summary>
        ''' Protected, so only derived exercises construct it; it tags the item as an exercise, and
        ''' a derived constructor may still change the tag afterwards.
        ''' </summary>
        Protected Sub New()
            ItemType = Enums.ItemTypeEnumeration.Exercise
        End Sub

#End Region 'New

#Region " Abstract Methods "

        ''' <summary>
        ''' These hooks have empty bodies, so a derived type overrides only the ones it needs; a
        ''' call to one that is not overridden does nothing.
        ''' </summary>
        Public Overridable Sub CalculateSolution()
        End Sub

        Public Overridable Sub CalculateDimensions()
        End Sub

        Public Overridable Sub CalculateDimensions(ByVal width As Integer)
        End Sub

        ''' <summary>
        ''' If not overridden this returns 0, because the body never assigns a result.
        ''' </summary>
        Public Overridable Function AcquireAnswerLabelWidth() As Integer
        End Function

        ''' <summary>
        ''' Returns an empty string unless overridden; AnswerBankItem stores whatever this returns
        ''' as its FormattedValue.
        ''' </summary>
        Public Overridable Function AcquireFormattedSolution() As String
            Return String.Empty
        End Function

        Public Overridable Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        End Sub

        Public Overridable Sub ApplyFontColorChange(ByVal newColor As Color)
        End Sub

        ''' <summary>
        ''' Unlike the hooks above, every concrete exercise must implement this one.
        ''' </summary>
        Public MustOverride Sub ApplyKeyColorChange(ByVal keyColor As Color)

#End Region 'Abstract Methods

#Region " Public Methods "

        ''' <summary>
        ''' Font and colour are applied before CalculateDimensions, so the label is measured with
        ''' the new font. Both alignments are set to Center, which centres the text in the label's
        ''' box horizontally and vertically.
        ''' </summary>
        Public Sub RefreshExerciseNumber(ByVal numberingFont As Font, ByVal numberingColor As Color)
            ExerciseNumber.Font = numberingFont
            ExerciseNumber.Color = numberingColor
            ExerciseNumber.CalculateDimensions()
            ExerciseNumber.Alignment = StringAlignment.Center
            ExerciseNumber.LineAlignment = StringAlignment.Center
        End Sub

#End Region 'Public Methods

#Region " Overridden Methods "

        ''' <summary>
        ''' Right-aligns the number inside the numbering width. With left 100,
        ''' ExerciseNumberingWidth 30 and a label 12 wide, the label starts at 118 and ends at 130.
        ''' columnWidth is not used.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
            ExerciseNumber.Left = left + ExerciseNumberingWidth - ExerciseNumber.Width
        End Sub

        ''' <summary>
        ''' The number label takes the same top as the exercise, keeping the two level.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            ExerciseNumber.Top = Me.Top
        End Sub

        ''' <summary>
        ''' Shifts the label by the same delta instead of recomputing its place, so its offset from
        ''' the exercise's left edge is kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left = Left + leftAdjustment
            ExerciseNumber.Left += leftAdjustment
        End Sub

        ''' <summary>
        ''' Same idea vertically: the label moves with the exercise and stays level with its top.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment
            ExerciseNumber.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' The condition reads as (number Is Nothing) = False. A Nothing number therefore leaves
        ''' both the text and the circle setting unchanged.
        ''' </summary>
        Public Sub SetExerciseNumber(ByVal number As String, ByVal drawInCircle As Boolean)
            If number Is Nothing = False Then
                ExerciseNumber.Text = number
                ExerciseNumber.DrawInCircle = drawInCircle
            End If
        End Sub

#End Region 'Overridden Methods

    End Class
End Namespace
