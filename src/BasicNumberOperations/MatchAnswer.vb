Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math

Namespace BasicNumberOperations
    ''' <summary>
    ''' One item in the answer column of a matching exercise: the match letter, an equals sign and
    ''' the solution, with a filled connection dot at its left edge. Call CreateStructure,
    ''' RefreshStructureFormat and CalculateDimensions before SetLocationLeft and SetLocationTop,
    ''' because the layout reads label sizes and _height.
    ''' </summary>
    Public Class MatchAnswer

        Private _labels As New XLabelCollection
        Private _operationValues As New OperationValues
        Private _left As Int32
        Private _top As Int32
        Private _color As Color = Color.Black
        Private _width, _height As Int32
        Private _connectionPoint As New Point

        '*****
        'Public Properties
        '*****
        Public Property Width() As Int32
            Get

                '*****
                'DOMAIN:    QuizzWing
                'DATE:      12.05.07
                'NOTE:      Width in pixels
                '*****

                Return _width

            End Get
            Set(ByVal value As Int32)

                '*****
                'DOMAIN:    QuizzWing
                'DATE:      12.05.07
                'NOTE:      Width in pixels
                '*****

                _width = value

            End Set
        End Property

        Public Property Height() As Int32
            Get

                '*****
                'DOMAIN:    QuizzWing
                'DATE:      12.05.07
                'NOTE:      Height in pixels
                '*****

                Return _height

            End Get
            Set(ByVal value As Int32)

                '*****
                'DOMAIN:    QuizzWing
                'DATE:      12.05.07
                'NOTE:      Height in pixels
                '*****

                _height = value

            End Set
        End Property

        Public Property ConnectionPoint() As Point
            Get

                '*****
                'DOMAIN:    QuizzWing
                'DATE:      12.05.31
                'NOTE:      Connection point used to draw single line
                '*****

                Return _connectionPoint

            End Get
            Set(ByVal value As Point)

                '*****
                'DOMAIN:    QuizzWing
                'DATE:      12.05.31
                'NOTE:      Connection point used to draw single line
                '*****

                _connectionPoint = value

            End Set
        End Property

        Private _matchingOptions As MatchingEnumeration
        Public Property MatchingOptions() As MatchingEnumeration
            Get

                '*****
                'DOMAIN:    MRS
                'DATE:      03.02.08
                'NOTE:      Matching option enumeration
                '*****

                Return _matchingOptions

            End Get
            Set(ByVal value As MatchingEnumeration)

                '*****
                'DOMAIN:    MRS
                'DATE:      03.02.08
                'NOTE:      Matching option enumeration
                '*****

                _matchingOptions = value

            End Set
        End Property

        '*****
        'Public Constructor
        '*****
        Public Sub New(ByVal operationValues As OperationValues)

            '*****
            'DOMAIN:    MRS
            'DATE:      02.27.08
            'NOTE:      Constructor
            '*****

            _operationValues = operationValues

        End Sub

        '*****
        'Public Methods
        '*****
        Public Sub CreateStructure()

            '*****
            'DOMAIN:    MRS
            'DATE:      02.23.08
            'NOTE:      The little xlabels that make up a lower part of a quesiton component
            '*****

            Dim xlabel As XLabel

            '*****
            'Clear the existing xlabels in the collection before generating
            '*****
            _labels.Clear()

            '*****
            'The letter of the match
            '*****
            xlabel = New XLabel
            xlabel.Alignment = StringAlignment.Near
            _labels.Add(xlabel, "answerLetter")

            '*****
            'The equals sign
            '*****
            xlabel = New XLabel
            xlabel.Alignment = StringAlignment.Near
            _labels.Add(xlabel, "equals")

            '*****
            'The answer to the match question
            '*****
            xlabel = New XLabel
            xlabel.Alignment = StringAlignment.Near
            _labels.Add(xlabel, "answer")

        End Sub

        ''' <summary>
        ''' Stores _color for the dot, fills each label from the operation values and measures it.
        ''' Run it after CreateStructure and before CalculateDimensions.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color)

            '*****
            'DOMAIN:    MRS
            'DATE:      02.23.08
            'NOTE:      Set the color, text and format/alignment for the various parts
            '*****

            Dim xlabel As XLabel

            '*****
            'Set this line's color globally so that it may be used more easily
            '*****
            _color = color

            '*****
            'Cycle through the XLabels and set the front, alignment 
            '   and color
            '*****
            For Each xlabel In _labels
                ' These keys must match the ones given in CreateStructure, because the layout
                ' methods look labels up by key and fail on a missing one.
                Select Case xlabel.Key
                    Case "answerLetter"

                        '*****
                        'The letter of the match, to the left 
                        '   (regardless of alignment)
                        '*****
                        xlabel.Text = _operationValues.MatchLetter

                    Case "equals"

                        '*****
                        'The equals sign
                        '*****
                        xlabel.Text = My.Resources.SymbolEquivalent

                    Case "answer"

                        '*****
                        'The answer to the match quesiton
                        '*****
                        xlabel.Text = Utilities.NumberToCurrentCultureFormat(_operationValues.Solution)

                End Select

                '*****
                'format of the label
                '*****
                xlabel.Font = font
                ' The font has to be set before the label measures itself on the next step.
                xlabel.Color = color

                '*****
                'Calculate the dimensions
                '*****
                xlabel.CalculateDimensions()

            Next

        End Sub

        Public Sub CalculateDimensions()

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()

        End Sub

        ''' <summary>
        ''' The sum covers all three labels even in Lines mode, where the letter and equals sign are
        ''' hidden, so the item has the same width in every mode. Example: widths 10, 8 and 20 give
        ''' 38 + 12 = 50.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()

            Dim totalWidth As Int32
            Dim xlabel As XLabel

            '*****
            'We need to set this global variable for quick reference 
            '   in other calculations
            '*****
            For Each xlabel In _labels

                '*****
                'Add up the width of the labels
                '*****
                totalWidth += xlabel.Width

            Next

            '*****
            'Add some padding
            '*****
            _width = totalWidth + 12

        End Sub

        Private Sub CalculateInnerHeightHorizontal()

            ' Height comes from the answer label alone. SetLocationTop uses it to centre the dot
            ' vertically.
            _height = _labels("answer").Height

        End Sub

        Public Sub SetLocationLeft(ByVal leftAlign As Int32)

            Dim posX As Int32

            ' The first 12 pixels right of leftAlign are kept free for the connection dot, which
            ' is why CalculateInnerWidthHorizontal adds 12 of padding. Example: leftAlign 100 with
            ' a letter 10 wide and an equals sign 8 wide puts the answer at 130 in Letters mode
            ' and at 112 in Lines mode. In both modes the dot is centred at X 103.
            _left = leftAlign

            '*****
            'Start at the left alignment
            '*****
            posX = leftAlign + 12

            '*****
            'Position the labels
            '*****
            If MatchingOptions = MatchingEnumeration.Letters _
                Or MatchingOptions = MatchingEnumeration.LettersAndLines Then

                ' In Lines mode the letter and equals labels keep whatever Left they had before.
                ' They are not drawn in that mode, so only the answer position matters.
                _labels("answerLetter").Left = posX
                posX += _labels("answerLetter").Width

                _labels("equals").Left = posX
                posX += _labels("equals").Width

            End If

            '*****
            'Finally, position the answer
            '*****
            _labels("answer").Left = posX

            '*****
            'Set the connection point (adding 3 because 
            '   the radius is 1/2 the diameter)
            '*****
            _connectionPoint.X = _left + 3

        End Sub

        Public Sub SetLocationTop(ByVal top As Int32)

            Dim xlabel As XLabel

            ' _height must already be set. Integer division drops the remainder, so top 200 with
            ' height 15 puts the dot at Y 207.
            _top = top

            '*****
            'Position the top of the labels
            '*****
            For Each xlabel In _labels
                xlabel.Top = top
            Next

            '*****
            'Set the connection point (the 1/2 height of the 
            '   circle is the radius and get the points)
            '*****
            _connectionPoint.Y = _top + (_height \ 2)

        End Sub

        '*****
        'Public Methods
        '*****
        Public Sub RefreshKeyColor(ByVal keyColor As Color)

            '*****
            'DOMAIN:    MRS
            'DATE:      02.23.08
            'NOTE:      Set the answer color
            '*****

            Dim xlabel As XLabel

            '*****
            'Cycle through the XLabels and set the key color
            '*****
            For Each xlabel In _labels

                '*****
                'format of the answer label
                '*****
                xlabel.KeyColor = keyColor

            Next

        End Sub

        ''' <summary>
        ''' Only the labels change colour here. The dot keeps the _color set by
        ''' RefreshStructureFormat.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

            '*****
            'DOMAIN:    MRS
            'DATE:      02.23.08
            'NOTE:      Set the color for the entire question
            '*****

            Dim xlabel As XLabel

            '*****
            'set the labels and group
            '*****
            For Each xlabel In _labels
                xlabel.Color = newColor
            Next

        End Sub

        ''' <summary>
        ''' Labels and dot are shifted by the same amount instead of being laid out again, so the
        ''' spacing from SetLocationLeft holds. Example: an adjustment of -20 moves the dot from X
        ''' 103 to 83.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)

            Dim xlabel As XLabel

            _left += leftAdjustment

            For Each xlabel In _labels
                xlabel.Left += leftAdjustment
            Next

            '*****
            'Move the connection point along with the labels
            '*****
            _connectionPoint.X += leftAdjustment

        End Sub

        ''' <summary>
        ''' The labels and the dot's Y move together, keeping the dot centred on the answer.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Int32)

            Dim xlabel As XLabel

            _top += topAdjustment

            For Each xlabel In _labels
                xlabel.Top += topAdjustment
            Next

            '*****
            'Move the connection point along with the labels
            '*****
            _connectionPoint.Y += topAdjustment

        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the value fields, including the connection point, colour and
        ''' matching option. Labels and operation values are cloned, so moving or recolouring the
        ''' copy leaves the source alone.
        ''' </summary>
        Public Function Clone() As Object

            '*****
            'DOMAIN:    MRS
            'DATE:      02.23.08
            'NOTE:      Duplicate the individual match question
            '*****

            Dim obj As MatchAnswer = CType(Me.MemberwiseClone(), MatchAnswer)

            '*****
            'Clone reference types so that they can be 
            '   handled separately
            '*****
            obj._operationValues = CType(_operationValues.Clone(), OperationValues)
            obj._labels = CType(_labels.Clone(), XLabelCollection)

            Return obj

        End Function

        Public Sub Draw(ByVal graphics As Graphics, _
                        ByVal offsetLeft As Int32, _
                        ByVal offsetTop As Int32, _
                        ByVal zoom As Single, _
                        ByVal stringFormat As StringFormat)

            '*****
            'DOMAIN:    MRS
            'DATE:      02.23.08
            'NOTE:      Draw the question
            '*****

            Dim xlabel As XLabel

            '*****
            'Labels:
            '   Draw the letter, the equals sign, the answer
            '*****
            For Each xlabel In _labels
                Select Case xlabel.Key
                    ' The letter and equals sign are skipped only in Lines mode. The answer is
                    ' always drawn, and the dot follows the labels.
                    Case "answerLetter", "equals"

                        '*****
                        'Only draw these if we need to
                        '*****
                        If MatchingOptions <> MatchingEnumeration.Lines Then

                            '*****
                            'Draw the answers
                            '*****
                            xlabel.Draw(graphics, offsetLeft, offsetTop, _
                                zoom, stringFormat)

                        End If


                    Case Else

                        '*****
                        'Draw the answers
                        '*****
                        xlabel.Draw(graphics, offsetLeft, offsetTop, _
                            zoom, stringFormat)

                End Select

            Next

            '*****
            'Circle of connection
            '*****
            DrawCircle(graphics, zoom, offsetLeft, offsetTop)

        End Sub

        Public Sub DrawCircle(ByVal graphics As Graphics, ByVal zoom As Single, _
                  ByVal offsetLeft As Int32, ByVal offsetTop As Int32)

            Dim rect As Rectangle
            Dim x, y, width, height As Integer

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            '*****
            'Solid brush
            '*****
            Dim solidBrush As New SolidBrush(_color)

            ' Layout coordinates are scaled first, and the offsets, already in screen pixels, are
            ' subtracted afterwards. Example: a dot centred at (103, 207) at zoom 1.5 with no
            ' offset becomes a 9 by 9 ellipse at (150, 306). CInt rounds halves to even.
            x = CInt((_connectionPoint.X - 3) * zoom) - offsetLeft
            y = CInt((_connectionPoint.Y - 3) * zoom) - offsetTop
            ' 6 is the dot diameter and the 3 subtracted above is its radius, so the ellipse is
            ' centred on the connection point at every zoom.
            width = CInt(6 * zoom)
            height = CInt(6 * zoom)

            '*****
            'Ellipse rect to block the line so it is not jaggled
            '*****
            rect = New Rectangle(x, y, width, height)

            '*****
            'Fill the ellipse
            '*****
            graphics.FillEllipse(solidBrush, rect)

            '*****
            'Dispose of the brush object
            '*****
            solidBrush.Dispose()

        End Sub

    End Class
End Namespace
