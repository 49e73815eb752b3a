' Holds the layout and drawing model for section columns and for the element strips placed in
' them. A PageSectionColumn keeps a vertical cursor (CurrentTop) and two space counters. Each
' PageElementSegment is built from a column and a DisplayElement: it starts at the column's cursor
' and reserves its top padding and border before any row. Rows are added with AddItemRow, which
' places each item in page space and moves the segment's own cursor down. Finish then adds the
' bottom padding and border to the height. Drawing runs from column to segment to item: background
' and border first, then any answer-bank box, then the items, then an optional banner when
' printing.
#Region " Imports "

Imports System.Drawing.Graphics
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyDocument

#End Region

Namespace MyDocument

    Public Class PageSectionColumn
    ' This is the display model for the Column object.
    ' There is one PageSectionColumn object for each
    ' column in the section

#Region " Member Variables, Properties, Constructors "

        Public Property Index() As Integer
        Public Property PageNumber() As Integer
        Public Property Width() As Integer
        Public Property Height() As Integer
        Public Property RollbackHeight() As Integer
        ''' <summary>
        ''' Full usable height of the column; ResetVerticalPositioning sets both space counters back
        ''' to this value.
        ''' </summary>
        Public Property MaxHeight() As Integer
        Public Property Left() As Integer
        Public Property Top() As Integer
        ''' <summary>
        ''' Page coordinate where the next segment will start; the PageElementSegment constructor
        ''' copies it as the segment's Top.
        ''' </summary>
        Public Property CurrentTop() As Integer
        ''' <summary>
        ''' SpaceRemaining and SoftSpaceRemaining drop together on every increment, so they differ
        ''' only by their starting values.
        ''' </summary>
        Public Property SpaceRemaining() As Integer
        Public Property SoftSpaceRemaining() As Integer

        ' The model contains a list of PageElementSegments
        Public ReadOnly Property ElementSegments() As New MyCollections.TCollection(Of PageElementSegment)
        ' The column has only one elementSegment that is being filled
        ' at any one time
        Public Property CurrentElementSegment() As PageElementSegment

#End Region

#Region " Public Subs and Functions "
        ''' <summary>
        ''' Moves the cursor down and charges the same amount to both space counters and the height.
        ''' If only this method and ResetVerticalPositioning change these values, CurrentTop - Top
        ''' stays equal to Height. E.g. Top 100, MaxHeight 900, increment 40: CurrentTop 140,
        ''' SpaceRemaining 860, Height 40.
        ''' </summary>
        Public Sub IncrementVerticalPositioning(ByVal increment As Integer)
            Me.CurrentTop += increment
            Me.SpaceRemaining -= increment
            Me.SoftSpaceRemaining -= increment
            Me.Height += increment
        End Sub
        ''' <summary>
        ''' Returns the column to its empty state: the cursor goes back to Top, both counters go to
        ''' MaxHeight and the height goes to 0.
        ''' </summary>
        Public Sub ResetVerticalPositioning()
            Me.CurrentTop = Me.Top
            Me.SpaceRemaining = Me.MaxHeight
            Me.SoftSpaceRemaining = Me.MaxHeight
            Me.Height = 0
        End Sub

        ''' <summary>
        ''' Draws only the segments; the column paints no background or border of its own, so the
        ''' section drawn behind it shows through. Segments paint in list order, so a later one
        ''' covers an earlier one where they overlap.
        ''' </summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Decimal, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            For Each segment As PageElementSegment In Me.ElementSegments
                segment.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey, toPrinter)
            Next

        End Sub
#End Region

    End Class

    Public Class PageElementSegment
    ' This is the display model for the ElementSegment object.
    ' An element segment contains a list of items and takes up
    ' a strip of vertical space. In a single column document, the
    ' strip would be the width of the column. In multi-column
    ' sections, the element gets split across two or more columns
    ' to fill up column space. Each chunk (strip) is an elemntSegment.

#Region " Member Variables, Properties, Constructors "
        ''' <summary>
        ''' Index of the source element, copied from the DisplayElement, so every strip split from
        ''' one element carries the same value.
        ''' </summary>
        Public Property DataElementIndex() As Integer
        Public Property PageNumber() As Integer
        Public Property Width() As Integer
        Public Property Left() As Integer
        Public Property Top() As Integer
        ''' <summary>
        ''' Cursor for the next row, in page coordinates; it starts below the top padding and border
        ''' line.
        ''' </summary>
        Public Property CurrentTop() As Integer
        Public Property Height() As Integer
        Public Property OutsidePadding() As Integer
        Public Property SpaceRemaining() As Integer
        Public Property SoftSpaceRemaining() As Integer
        ''' <summary>
        ''' Holds the items after AddItemRow has positioned them; Draw and the answer-bank bounds
        ''' both read item positions from here.
        ''' </summary>
        Public ReadOnly Property Items() As New Items.ItemCollection
        ' Also included in the model is the elements display information
        ' that was or will be collected and processed into the display
        ' object to be used to create this segment
        Public Property BackgroundColor() As System.Drawing.Color = Color.White
        Public Property Border() As New Properties.Common.BorderProperties
        Public Property Padding() As New Properties.Common.PaddingProperties
        Public Property AnswerBankBackgroundColor() As System.Drawing.Color = Color.White
        Public Property AnswerBankBorder() As New Properties.Common.BorderProperties
        Public Property AnswerBankPadding() As New Properties.Common.PaddingProperties
        ''' <summary>
        ''' When False, printer output in evaluation or light mode lays the banner over this
        ''' segment.
        ''' </summary>
        Public Property OkToPrintForEvaluation() As Boolean


        ''' <summary>
        ''' Places the segment at the column's cursor and reserves the top padding plus one border
        ''' line before any row. E.g. column CurrentTop 200, SpaceRemaining 600, Padding.Top 8,
        ''' LineWidth 2 give Top 200, CurrentTop 210, Height 10, SpaceRemaining 590. A null argument
        ''' throws before any property is read.
        ''' </summary>
        Public Sub New(ByVal sectionColumn As PageSectionColumn, ByVal displayElement As DisplayElement)
            If sectionColumn Is Nothing Then
                Throw New ArgumentNullException("sectionColumn")
            End If
            If displayElement Is Nothing Then
                Throw New ArgumentNullException("displayElement")
            End If
            Me.DataElementIndex = displayElement.DataElementIndex
            Me.PageNumber = sectionColumn.PageNumber
            ' Style values are taken before the geometry below, because Height, CurrentTop and the
            ' space counters all read Padding.Top and Border.LineWidth.
            Me.Padding = displayElement.Padding
            Me.BackgroundColor = displayElement.BackgroundColor
            Me.Border = displayElement.Border
            Me.AnswerBankBackgroundColor = displayElement.AnswerBankBackgroundColor
            Me.AnswerBankBorder = displayElement.AnswerBankBorder
            Me.AnswerBankPadding = displayElement.AnswerBankPadding
            Me.OkToPrintForEvaluation = displayElement.OkToPrintForEvaluation

            ' The segment spans the column's full left edge and width; its own padding is not
            ' subtracted from either here.
            Me.Left = sectionColumn.Left
            Me.Width = sectionColumn.Width
            Me.Height = Me.Padding.Top + Me.Border.LineWidth
            Me.Top = sectionColumn.CurrentTop
            Me.CurrentTop = sectionColumn.CurrentTop + Me.Padding.Top + Me.Border.LineWidth
            Me.SpaceRemaining = sectionColumn.SpaceRemaining - Me.Padding.Top - Me.Border.LineWidth
            Me.SoftSpaceRemaining = sectionColumn.SoftSpaceRemaining - Me.Padding.Top - Me.Border.LineWidth

        End Sub

#End Region

#Region " Public Subs and Functions "
        ''' <summary>
        ''' Stamps each item with pageIndex and passes the segment's Left and the current cursor to
        ''' the item's AdjustLocation methods. Only then does it advance the cursor by the row
        ''' height, so each row starts where the previous one ended. E.g. CurrentTop 210 and row
        ''' height 30: the next row starts at 240.
        ''' </summary>
        Public Sub AddItemRow(ByVal displayRow As DisplayRow, ByVal pageIndex As Integer)

            For Each rowItem As Item In displayRow.MyItems
                rowItem.PageNumber = pageIndex
                rowItem.AdjustLocationLeft(Me.Left)
                rowItem.AdjustLocationTop(Me.CurrentTop)
                Me.Items.Add(rowItem)
            Next
            Me.IncrementVerticalPositioning(displayRow.Height)
        End Sub
        ''' <summary>
        ''' Same bookkeeping as the column's public version; the segment's counters change only
        ''' through AddItemRow.
        ''' </summary>
        Private Sub IncrementVerticalPositioning(ByVal increment As Integer)
            Me.CurrentTop += increment
            Me.Height += increment
            Me.SpaceRemaining -= increment
            Me.SoftSpaceRemaining -= increment
        End Sub
        ''' <summary>
        ''' Closes the segment, so Height becomes top padding + border + rows + bottom padding +
        ''' border. Call it once, after the last row: each call adds the amount again, and
        ''' CurrentTop and the space counters are left unchanged.
        ''' </summary>
        Public Sub Finish()
            Me.Height += (Me.Padding.Bottom + Me.Border.LineWidth)
        End Sub
        ''' <summary>
        ''' Paints in layers, each over the one before: the element background and border, then the
        ''' answer-bank box if any item is an answer bank, then the items, and last the banner when
        ''' printing.
        ''' </summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Decimal, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            Me.DrawBackgroundAndBorder(graphics, offsetLeft, offsetTop, zoom)

            Dim hasAnswerBank As Boolean

            ' Only whether an answer-bank item exists matters here;
            ' DrawAnswerBankBackgroundAndBorder finds its bounds again.
            For Each segmentItem As Item In Me.Items
                If segmentItem.ItemType = ItemTypeEnumeration.AnswerBank Then
                    hasAnswerBank = True
                    Exit For
                End If
            Next

            If hasAnswerBank Then
                Me.DrawAnswerBankBackgroundAndBorder(graphics, offsetLeft, offsetTop, zoom)
            End If

            For Each segmentItem As Item In Me.Items
                segmentItem.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            Next

            ' The banner is drawn only for printer output in evaluation or light mode, only when
            ' the segment is not cleared for evaluation printing, and only when offsetLeft is
            ' positive.
            If toPrinter Then
                If GlobalSettings.Evaluation OrElse GlobalSettings.Light Then
                    ' draw evaluation banner if necessary
                    If Not Me.OkToPrintForEvaluation AndAlso offsetLeft > 0 Then
                        Me.DrawEvaluationBanner(graphics, offsetLeft, offsetTop, zoom)
                    End If
                End If

            End If

        End Sub
        ''' <summary>
        ''' Fills and outlines the rectangle from (Left, Top) to (Left + Width, Top + Height) in
        ''' page units, passing zoom and the offsets to the Utilities routines. Height includes the
        ''' bottom padding and border only after Finish, so drawing before Finish leaves them out.
        ''' </summary>
        Private Sub DrawBackgroundAndBorder(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Decimal)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim endTop As Integer = Me.Top + Me.Height
            Dim endLeft As Integer = Me.Left + Me.Width

#Region " Draw background and border rectangle "
        ' endtop is bottom of elment;
            ' notice that we don't draw a background and border around the
            ' answer bank. the answer bank has its own border, but the element
            ' is larger than the answer bank and is part of the document background
            Dim startTop As Integer = Me.Top
            Dim startLeft As Integer = Me.Left
            Dim backgroundWidth As Integer = Me.Width
            Dim backgroundHeight As Integer = Me.Height
            Dim leftLine, rightLine, topLine, bottomLine As Boolean
            Dim lineWidth As Integer
            Dim lineColor As Color
            leftLine = Me.Border.Left
            rightLine = Me.Border.Right
            topLine = Me.Border.Top
            bottomLine = Me.Border.Bottom
            lineWidth = Me.Border.LineWidth
            lineColor = Me.Border.MyColor

            ' Rounded borders switch to the rounded fill and outline. The rounded fill also takes
            ' the line width, and the rounded outline also takes the height.
            If Not Me.Border.Rounded Then
                Utilities.DrawBackgroundRectangular(graphics, Me.BackgroundColor, startLeft, startTop, backgroundWidth, backgroundHeight, CType(zoom, Single), offsetLeft, offsetTop)
                Utilities.DrawBorderRectangular(graphics, startLeft, endLeft, startTop, endTop, CType(zoom, Single), offsetLeft, offsetTop, leftLine, rightLine, topLine, bottomLine, lineWidth, lineColor)
            Else
                Utilities.DrawBackgroundRounded(graphics, Me.BackgroundColor, startLeft, startTop, backgroundWidth, backgroundHeight, lineWidth, CType(zoom, Single), offsetLeft, offsetTop)
                Utilities.DrawBorderRounded(graphics, startLeft, endLeft, startTop, endTop, backgroundHeight, CType(zoom, Single), offsetLeft, offsetTop, leftLine, rightLine, topLine, bottomLine, lineWidth, lineColor)
            End If
#End Region

        End Sub

        ''' <summary>
        ''' Draws one box around all of the segment's answer-bank items. Across, it lies inside the
        ''' element padding; down, it runs from the first such item's top to the last one's bottom,
        ''' widened by the answer-bank border and padding. E.g. Left 50, Width 500, padding 10 on
        ''' each side: the box runs from 60 to 540, width 480.
        ''' </summary>
        Private Sub DrawAnswerBankBackgroundAndBorder(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Decimal)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim answerBankEndTop As Integer
            Dim answerBankEndLeft As Integer
            Dim answerBankStartLeft As Integer
            Dim answerBankStartTop As Integer
            Dim answerBankHeight As Integer
            Dim answerBankWidth As Integer
            Dim answerBankLeftLine, answerBankRightLine, answerBankTopLine, answerBankBottomLine As Boolean
            Dim answerBankLineWidth As Integer
            Dim answerBankLineColor As Color
            answerBankStartLeft = Me.Left + Me.Padding.Left
            answerBankEndLeft = Me.Left + Me.Width - Me.Padding.Right
            answerBankWidth = Me.Width - Me.Padding.Left - Me.Padding.Right
            answerBankLeftLine = Me.AnswerBankBorder.Left
            answerBankRightLine = Me.AnswerBankBorder.Right
            answerBankTopLine = Me.AnswerBankBorder.Top
            answerBankBottomLine = Me.AnswerBankBorder.Bottom
            answerBankLineWidth = Me.AnswerBankBorder.LineWidth
            answerBankLineColor = Me.AnswerBankBorder.MyColor
            ' get the top of the first answer bank item (for the element that contains this
            ' display element)
            For Each segmentItem As Item In Me.Items
                If segmentItem.ItemType = ItemTypeEnumeration.AnswerBank Then
                    answerBankStartTop = segmentItem.Top
                    Exit For
                End If
            Next
            ' E.g. first answer-bank item top 300, answer-bank LineWidth 2, padding top 6: the box
            ' starts at 292.
            answerBankStartTop -= (Me.AnswerBankBorder.LineWidth + Me.AnswerBankPadding.Top)
            ' now get the bottom of the last answer bank item
            ' loop backwards because we want the last occurence
            For index As Integer = Me.Items.Count - 1 To 0 Step -1
                If Me.Items(index).ItemType = ItemTypeEnumeration.AnswerBank Then
                    answerBankEndTop = Me.Items(index).Top + Me.Items(index).Height
                    Exit For
                End If
            Next
            ' Same widening at the bottom. E.g. last item top 400, height 50, LineWidth 2, padding
            ' bottom 6: the end is 458, so with start 292 the height is 166.
            answerBankEndTop += (Me.AnswerBankBorder.LineWidth + Me.AnswerBankPadding.Bottom)
            answerBankHeight = answerBankEndTop - answerBankStartTop

            If Not Me.AnswerBankBorder.Rounded Then
                ' The rectangular fill is moved in by one unit on each side (+1 origin, -2 size)
                ' so it sits inside the outline drawn next; the rounded fill keeps the full width
                ' and height.
                Utilities.DrawBackgroundRectangular(graphics, Me.AnswerBankBackgroundColor, answerBankStartLeft + 1, answerBankStartTop + 1, answerBankWidth - 2, answerBankHeight - 2, CType(zoom, Single), offsetLeft, offsetTop)
                Utilities.DrawBorderRectangular(graphics, answerBankStartLeft, answerBankEndLeft, answerBankStartTop, answerBankEndTop, CType(zoom, Single), offsetLeft, offsetTop, answerBankLeftLine, answerBankRightLine, answerBankTopLine, answerBankBottomLine, answerBankLineWidth, answerBankLineColor)
            Else
                Utilities.DrawBackgroundRounded(graphics, Me.AnswerBankBackgroundColor, answerBankStartLeft + 1, answerBankStartTop + 1, answerBankWidth, answerBankHeight, answerBankLineWidth, CType(zoom, Single), offsetLeft, offsetTop)
                Utilities.DrawBorderRounded(graphics, answerBankStartLeft, answerBankEndLeft, answerBankStartTop, answerBankEndTop, answerBankHeight, CType(zoom, Single), offsetLeft, offsetTop, answerBankLeftLine, answerBankRightLine, answerBankTopLine, answerBankBottomLine, answerBankLineWidth, answerBankLineColor)
            End If

        End Sub
        ''' <summary>
        ''' Writes a gray, centred text block over the segment. Unlike the other drawing here, it
        ''' scales and shifts coordinates itself (page value × zoom − offset). E.g. Left 100, zoom
        ''' 1.5, offsetLeft 20: banner left 130.
        ''' </summary>
        Private Sub DrawEvaluationBanner(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Decimal)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            ' not sure about this
            Dim format As New System.Drawing.StringFormat
            format = System.Drawing.StringFormat.GenericTypographic
            ' NoClip lets lines that run past the rectangle still render.
            format.FormatFlags = StringFormatFlags.NoClip

            Dim backBrush As New SolidBrush(Color.DimGray)
            Dim backgroundText As String
            Dim backFont As System.Drawing.Font = Utilities.GetFullStyleSansSerifFont(24)

            Dim bannerLeft As Integer = CType(Me.Left * zoom - offsetLeft, Integer)
            Dim bannerTop As Integer = CType(Me.Top * zoom - offsetTop, Integer)
            Dim bannerWidth As Integer = CType(Me.Width * zoom, Integer)
            Dim bannerHeight As Integer = CType(Me.Height * zoom, Integer)
            Dim drawUnitRectangle As New Rectangle(bannerLeft, bannerTop, bannerWidth, bannerHeight)

            backgroundText = String.Empty
            ' The text repeats more times as the zoomed height grows: below 500 it appears once,
            ' from 500 to 1000 twice, above 1000 three times, with blank lines between copies.
            Select Case bannerHeight
                Case Is < 500
                    backgroundText = "NORTHWIND LEARNING EVALUATION"
                Case 500 To 1000
                    backgroundText = "NORTHWIND LEARNING EVALUATION" & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "NORTHWIND LEARNING EVALUATION"
                Case Is > 1000
                    backgroundText = "NORTHWIND LEARNING EVALUATION" & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "NORTHWIND LEARNING EVALUATION" & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "NORTHWIND LEARNING EVALUATION"
                Case Else
                    backgroundText = "NORTHWIND LEARNING EVALUATION"
            End Select

            ' not sure about this
            format.Alignment = System.Drawing.StringAlignment.Center
            format.LineAlignment = System.Drawing.StringAlignment.Center

            ' With both alignments set to Center, the block is centred on both axes within the
            ' segment's rectangle.
            graphics.DrawString(backgroundText, backFont, backBrush, drawUnitRectangle, format)

            backBrush.Dispose()
            backFont.Dispose()
            format.Dispose()
        End Sub

#End Region

    End Class
End Namespace
