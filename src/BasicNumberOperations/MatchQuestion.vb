Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math

Namespace BasicNumberOperations
    ''' <summary>
    ''' One problem in the question column: a lettered index, two values with their operator, an
    ''' equals sign, and an answer line with a connection dot at its right end. The answer label
    ''' holds the match letter and is drawn only on the key.
    ''' </summary>
    Public Class MatchQuestion

        Private _labels As New XLabelCollection
        Private _line As New XLine
        Private _operationValues As New OperationValues
        Private _left As Int32, _right As Int32
        Private _color As Color = Color.Black
        Private _width, _height, _top As Int32
        Private _connectionPoint As Point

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

        Public Property Top() As Int32
            Get

                '*****
                'DOMAIN:    QuizzWing
                'DATE:      12.08.14
                'NOTE:      Top position in pixels
                '*****

                Return _top

            End Get
            Set(ByVal value As Int32)

                '*****
                'DOMAIN:    QuizzWing
                'DATE:      12.08.14
                'NOTE:      Top position in pixels
                '*****

                _top = value

            End Set
        End Property

        Public Property ConnectionPoint() As System.Drawing.Point
            Get

                '*****
                'DOMAIN:    QuizzWing
                'DATE:      12.11.29
                'NOTE:      The connection point that is used to connect 
                '           with the line
                '*****

                Return _connectionPoint

            End Get
            Set(ByVal value As System.Drawing.Point)

                '*****
                'DOMAIN:    QuizzWing
                'DATE:      12.11.29
                'NOTE:      The connection point that is used to connect 
                '           with the line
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
            'Generate the various labels
            '*****

            '*****
            'Order of the point
            '*****
            xlabel = New XLabel
            xlabel.Alignment = StringAlignment.Near
            ' Labels are stored in this order, but SetLocationLeft places them by key as index,
            ' value1, operand, value2, equals. The order here only sets the drawing order.
            _labels.Add(xlabel, "index")

            '*****
            'First value
            '*****
            xlabel = New XLabel
            xlabel.Alignment = StringAlignment.Far
            _labels.Add(xlabel, "value1")

            '*****
            'Second value
            '*****
            xlabel = New XLabel
            xlabel.Alignment = StringAlignment.Near
            _labels.Add(xlabel, "value2")

            '*****
            'Operand
            '*****
            xlabel = New XLabel
            xlabel.Alignment = StringAlignment.Center
            _labels.Add(xlabel, "operand")

            '*****
            'The equals sign
            '*****
            xlabel = New XLabel
            xlabel.Alignment = StringAlignment.Near
            _labels.Add(xlabel, "equals")

            '*****
            'Answer
            '*****
            xlabel = New XLabel
            xlabel.Alignment = StringAlignment.Near
            _labels.Add(xlabel, "answer")

        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Font, _
            ByVal color As Color, ByVal keyColor As Color)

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
                Select Case xlabel.Key
                    ' Index is turned into a letter, lower-cased in the current culture, and given
                    ' a trailing full stop.
                    Case "index"

                        '*****
                        'Index value
                        '*****
                        xlabel.Text = Utilities.GetLetterForNumber( _
                            _operationValues.Index).ToLower( _
                            System.Globalization.CultureInfo.CurrentCulture) & "."

                    Case "value1"

                        '*****
                        'First value
                        '*****
                        xlabel.Text = Utilities.NumberToCurrentCultureFormat( _
                            _operationValues.Value1)

                    Case "value2"

                        '*****
                        'Second value
                        '*****
                        xlabel.Text = Utilities.NumberToCurrentCultureFormat( _
                            _operationValues.Value2)

                    Case "operand"

                        '*****
                        'Operand
                        '*****
                        xlabel.Text = GetOperand()

                    Case "equals"

                        '*****
                        'The equals sign
                        '*****
                        xlabel.Text = My.Resources.SymbolEquivalent

                    Case "answer"

                        '*****
                        'Letter of the matching answer
                        '*****
                        xlabel.Text = _operationValues.MatchLetter

                End Select

                '*****
                'format of the label
                '*****
                xlabel.Font = font
                ' After this loop the answer label's colour is overwritten with keyColor, so that
                ' assignment must stay after the loop.
                xlabel.Color = color

                '*****
                'Calculate the dimensions
                '*****
                xlabel.CalculateDimensions()

            Next

            '*****
            'Set the key color
            '*****
            _labels("answer").Color = keyColor

            '*****
            'Set the line color
            '*****
            _line.Color = color

        End Sub

        Private Function GetOperand() As String

            '*****
            'DOMAIN:    MRS
            'DATE:      02.25.08
            'NOTE:      Convert the current operation to a mathematic 
            '           operand string
            '*****

            Select Case _operationValues.Operation

                Case OperationEnumeration.Addition
                    Return My.Resources.SymbolAddition

                Case OperationEnumeration.Subtraction
                    Return My.Resources.SymbolSubtraction

                Case OperationEnumeration.Multiplication
                    Return My.Resources.SymbolMultiplication

                Case OperationEnumeration.Division
                    Return Utilities.GetHorizontalDivisionFormat()

                ' Any other operation leaves the operator label empty.
                Case Else
                    Return String.Empty

            End Select

        End Function

        Public Sub CalculateDimensions()

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()

        End Sub

        Private Sub CalculateInnerWidthHorizontal()

            Dim totalWidth As Int32
            Dim xlabel As XLabel

            '*****
            'We need to set this global variable for quick 
            'reference in other calculations
            '*****
            For Each xlabel In _labels

                '*****
                'Add up the width of the labels
                '*****
                totalWidth += xlabel.Width
                ' The 2 pixels per label match the gaps in SetLocationLeft. Example: six labels 10
                ' wide give 6 × 12 + 50 = 122.
                totalWidth += 2

            Next

            '*****
            'Add some padding
            '*****
            _width = totalWidth + 50

        End Sub

        Private Sub CalculateInnerHeightHorizontal()

            ' Height follows the first value only. The connection dot is centred on this height.
            _height = _labels("value1").Height

        End Sub

        ''' <summary>
        ''' The dot is centred 3 pixels right of rightAlign, so its 6-pixel circle begins at the
        ''' column edge. Example: rightAlign 300 gives a dot centre at X 303.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal leftAlign As Int32, ByVal rightAlign As Int32)

            Dim posX As Int32

            _left = leftAlign
            _right = rightAlign

            '*****
            'Start at the left alignment
            '*****
            posX = leftAlign

            '*****
            'Position the labels
            '*****
            _labels("index").Left = posX
            ' Each label is followed by a 2-pixel gap. Example: leftAlign 0 with widths 10, 20, 8,
            ' 20, 8 for index, value1, operand, value2 and equals leaves posX at 76, where the
            ' answer line starts.
            posX += _labels("index").Width + 2

            _labels("value1").Left = posX
            posX += _labels("value1").Width + 2

            _labels("operand").Left = posX
            posX += _labels("operand").Width + 2

            _labels("value2").Left = posX
            posX += _labels("value2").Width + 2

            _labels("equals").Left = posX
            posX += _labels("equals").Width + 2

            '*****
            'Set the top, left, right, bottom placement of the line 
            '    to the center of the group
            '*****
            _labels("answer").Left = rightAlign - _labels("answer").Width

            '*****
            'Align the line 
            '*****
            _line.X1 = posX
            ' The line runs from after the equals sign to rightAlign, and the answer letter is
            ' right-aligned above its end. A wider column lengthens the line and keeps the letter
            ' at the right.
            _line.X2 = rightAlign

            '*****
            'The various connection points
            '*****
            _connectionPoint.X = _right + 3

        End Sub

        Public Sub SetLocationTop(ByVal top As Int32)

            Dim xlabel As XLabel

            ' Setting Top updates _top, which the connection point uses together with _height.
            ' Example: top 200 with height 15 gives Y 207.
            Me.Top = top

            '*****
            'Position the top of the labels
            '*****
            For Each xlabel In _labels
                xlabel.Top = top
            Next

            '*****
            'Position the line
            '*****
            _line.Y1 = (_labels("answer").Top + _labels("answer").Height)
            _line.Y2 = _line.Y1

            '*****
            'Connection point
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
        ''' Every label and the line take newColor, including the answer label that
        ''' RefreshStructureFormat gave the key colour. The dot keeps _color.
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

            '*****
            'Set the line color
            '*****
            _line.Color = newColor

        End Sub

        ''' <summary>
        ''' Labels, both ends of the line, the connection point and _right all move together, so the
        ''' dot stays at the end of the line.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)

            Dim xlabel As XLabel

            _left += leftAdjustment
            _right += leftAdjustment

            For Each xlabel In _labels
                xlabel.Left += leftAdjustment
            Next

            With _line
                .X1 += leftAdjustment
                .X2 += leftAdjustment
            End With

            '*****
            'Save the connection point for drawing purposes
            '*****
            _connectionPoint.X += leftAdjustment

        End Sub

        ''' <summary>
        ''' Both line ends move with the labels, keeping the line flat under the answer letter.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Int32)

            Dim xlabel As XLabel

            _top += topAdjustment

            For Each xlabel In _labels
                xlabel.Top += topAdjustment
            Next

            With _line
                .Y1 += topAdjustment
                .Y2 += topAdjustment
            End With

            '*****
            'Save the connection point for drawing purposes
            '*****
            _connectionPoint.Y += topAdjustment

        End Sub

        ''' <summary>
        ''' The line is cloned as well as the labels and values, so moving the copy does not move
        ''' the source's line.
        ''' </summary>
        Public Function Clone() As Object

            '*****
            'DOMAIN:    MRS
            'DATE:      02.23.08
            'NOTE:      Duplicate the individual match question
            '*****

            Dim obj As MatchQuestion = CType(Me.MemberwiseClone(), MatchQuestion)

            '*****
            'Clone reference types so that they can be handled separately
            '*****
            obj._operationValues = CType(_operationValues.Clone(), OperationValues)
            obj._labels = CType(_labels.Clone(), XLabelCollection)
            obj._line = CType(_line.Clone(), XLine)

            Return obj

        End Function

        ''' <summary>
        ''' The line is drawn only when its Visible flag is set, which this class never changes. The
        ''' dot is drawn last, after the labels and the line.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, _
                        ByVal offsetLeft As Int32, _
                        ByVal offsetTop As Int32, _
                        ByVal zoom As Single, _
                        ByVal stringFormat As StringFormat, _
                        ByVal drawKey As Boolean)

            '*****
            'DOMAIN:    MRS
            'DATE:      02.23.08
            'NOTE:      Draw the question
            '*****

            Dim xlabel As XLabel

            '*****
            'Labels:
            '   Draw the index, operands and result
            '*****
            For Each xlabel In _labels
                Select Case xlabel.Key
                    Case "answer"

                        '*****
                        'Draw the answers
                        '*****
                        If drawKey And MatchingOptions <> MatchingEnumeration.Lines Then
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
            'Line
            '*****
            If _line.Visible Then _line.Draw(graphics, offsetLeft, offsetTop, zoom)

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

            ' Example: a dot centred at (303, 207) at zoom 2 with offsetLeft 10 gives a 12 by 12
            ' ellipse at (590, 408).
            x = CInt((_connectionPoint.X - 3) * zoom) - offsetLeft
            y = CInt((_connectionPoint.Y - 3) * zoom) - offsetTop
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
