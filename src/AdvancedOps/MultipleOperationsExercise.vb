' Wraps one multiple-operations expression as a worksheet exercise: it lays the expression out,
' draws an answer line under the solution, and serializes and edits it. Layout runs through
' CalculateDimensions, then SetLocationLeft and SetLocationTop, which place the expression first
' and then read the solution component's position to place the answer line; the Adjust methods
' later shift both by the same amount. Edit rebuilds the expression from the editor's components,
' and Clone deep-copies the expression, line collection and number label so copies can be laid out
' on their own.
Namespace AdvancedOps
    Public Class MultipleOperationsExercise
        Inherits Items.Exercise

        ''' <summary>
        ''' The constructor puts a single line here under the key "answerLine"; the layout and
        ''' visibility methods find it by that key.
        ''' </summary>
        Dim _lines As New Components.XLineCollection
        Private _expression As MultipleOperationsExpression
#Region "Properties"
        Public Property Expression() As MultipleOperationsExpression
            Get
                Return _expression
            End Get
            Set(ByVal Value As MultipleOperationsExpression)
                _expression = Value
            End Set
        End Property

#End Region
        Public Sub New(ByVal expression As MultipleOperationsExpression)
            _expression = expression
            _lines.Clear()
            Dim line As New Components.XLine
            _lines.Add(line, "answerLine")
        End Sub
        Public Overrides Sub CreateStructure()

        End Sub
        ''' <summary>
        ''' Returns the solution component's width, which is 0 until SetDisplayValue has added a
        ''' solution component.
        ''' </summary>
        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return _expression.AcquireSolutionWidth()
        End Function
        Public Overloads Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            ' The keyed lookup may raise NullReferenceException; it is caught, and the call then
            ' changes nothing.
            Try
                _lines.Item("answerLine").Visible = visible
            Catch ex As System.NullReferenceException

            End Try
        End Sub
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
            _expression.ApplyFontColorChange(newColor)
        End Sub
        ''' <summary>
        ''' The expression re-measures its components with the new font; the answer line takes the
        ''' plain color, not keyColor.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
            ' Refresh the display value
            _expression.Refresh(font, color, keyColor)
            Dim line As Components.XLine
            For Each line In _lines
                line.Color = color
            Next
        End Sub
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            _expression.RefreshKeyColor(keyColor)
        End Sub
        Public Overrides Sub CalculateDimensions()
            ' Widths come from the display components, so they must be built and refreshed with a
            ' font first; OuterWidth adds the numbering column.
            InnerWidth = _expression.CalculateWidth()
            OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
            InnerHeight = _expression.CalculateHeight()
        End Sub
        Public Overloads Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' With left 100 and a numbering width of 30, the expression starts at 133. It must be
            ' placed before AcquireSolutionLeft runs, or the line would start at the solution's
            ' old position.
            _expression.SetLocationLeft(left + ExerciseNumberingAreaWidth + 3)
            Dim answerLineLeft As Integer = _expression.AcquireSolutionLeft()
            _lines.Item("answerLine").X1 = answerLineLeft
            ' The line runs from the solution's left edge to the right edge of the column.
            _lines.Item("answerLine").X2 = left + columnWidth
        End Sub
        Public Overloads Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            _expression.SetLocationTop(top)
            ' The line sits at the solution's bottom (Top + Height), and Y1 equals Y2, so it is
            ' horizontal.
            Dim answerLineTop As Integer = _expression.AcquireSolutionBottom()
            _lines.Item("answerLine").Y1 = answerLineTop
            _lines.Item("answerLine").Y2 = answerLineTop
        End Sub
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            _expression.AdjustLocationLeft(leftAdjustment)
            Dim line As Components.XLine
            ' Each end of every line moves by the same amount, so the line stays aligned with the
            ' already shifted expression.
            For Each line In _lines
                line.X1 += leftAdjustment
                line.X2 += leftAdjustment
            Next
        End Sub
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            _expression.AdjustLocationTop(topAdjustment)
            Dim line As Components.XLine
            For Each line In _lines
                line.Y1 += topAdjustment
                line.Y2 += topAdjustment
            Next
        End Sub
        Public Overrides Sub CalculateSolution()
            _expression.CalculateSolution()
        End Sub
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            _expression.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            Dim line As Components.XLine
            ' Hidden lines are skipped; the expression itself decides whether the solution is
            ' drawn, through drawKey.
            For Each line In _lines
                If line.Visible Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
        End Sub
        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' A null writer is handed back unchanged, and nothing is written.
            If Not (writer Is Nothing) Then
                writer.WriteStartElement("Exercise")
                writer = _expression.WriteXml(writer)
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        Public Overrides Function AcquireFormattedSolution() As String
            Return _expression.Solution
        End Function
        Public Overrides Function Edit() As Boolean
            Using editor As New MultipleOperationsEditor
            editor.GroupBox1.Text = ExerciseNumber.Text
            Dim component As ParseComponent

            ' Exponent components are shown with a leading "^" so that the editor text reads as it
            ' was typed.
            For Each component In _expression.ParseComponents
                Select Case component.ParseType
                    Case Is = AdvancedOpsComponentTypeEnumeration.Exponent
                        editor.TextBox1.Text += "^"
                        editor.TextBox1.Text += component.Value
                    Case Else
                        editor.TextBox1.Text += component.Value
                End Select
            Next

            Dim dr As DialogResult = editor.ShowDialog
            ' Order matters: the components are replaced, Process builds ParseValue and the
            ' solution, and SetDisplayValue must come last because it copies Solution into the
            ' display. Returns True only on OK.
            If dr = DialogResult.OK Then

                ' Apply the new parse components
                _expression.AddParseComponents(editor.ParseComponents)
                ' Set the parseValue and the solution
                _expression.Process()
                ' Set the displayValue
                _expression.SetDisplayValue()
                Return True
            Else
                Return False
            End If
            End Using
        End Function
        Public Overrides Function Clone() As Object
            ' MemberwiseClone shares references, so the expression, lines and number label are
            ' cloned to keep layout changes on the copy from moving the original.
            Dim t As MultipleOperationsExercise = CType(MemberwiseClone(), MultipleOperationsExercise)
            t._expression = CType(_expression.Clone(), MultipleOperationsExpression)
            t._lines = CType(_lines.Clone, Components.XLineCollection)
            t.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)

            Return t
        End Function
    End Class
End Namespace
