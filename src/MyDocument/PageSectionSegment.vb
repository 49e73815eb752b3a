' Builds and draws the layout model for one section of a page. The constructor takes the section's
' position from the page's inside area and current cursor and copies style from the
' DisplaySection. It then creates one or two PageSectionColumn objects, depending on the section
' type. The columns start inside the section's padding and border and share the same vertical
' space. Finish sets the section height from the column heights plus padding and borders,
' levelling two-column layouts. Draw then paints the section background and border before each
' column's segments.
Namespace MyDocument

    Public Class PageSectionSegment
    ' This is the display model for the Section object.
    '  There is one PageSectionSegment object for each
    ' section in the page

#Region " Member Variables, Properties, Constructors "

        Public Property Index() As Integer
        Public Property SectionIndex() As Integer
        Public Property SectionType() As Enums.SectionTypeEnumeration
        Public Property PageNumber() As Integer
        Public Property Width() As Integer
        Public Property Height() As Integer
        ''' <summary>
        ''' Page space left when the section began; every column's space counters and MaxHeight are
        ''' derived from it.
        ''' </summary>
        Public Property SpaceRemaining() As Integer
        Public Property Left() As Integer
        Public Property Top() As Integer
        ' The model contains a list of page section columns
        Public ReadOnly Property Columns() As New MyCollections.TCollection(Of PageSectionColumn)
        ' That section tracks the current column being filled
        Public Property CurrentColumn() As PageSectionColumn
        ' Also included are section display model properties
        ' that were used to create the model that can be 
        ' used later for optimization
        Public Property ColumnSpacing() As Integer = 16
        Public Property Padding() As New Properties.Common.PaddingProperties
        Public Property Border() As New Properties.Common.BorderProperties
        Public Property BackgroundColor() As Color = Color.White

        ''' <summary>
        ''' Style is copied before the Select Case because every setup method offsets the columns by
        ''' Padding and Border.LineWidth. A null page or display section fails on first use.
        ''' </summary>
        Public Sub New(ByVal currentPage As MyDocument.Page, ByVal displaySection As DisplaySection)

            Me.PageNumber = currentPage.Index
            Me.Width = currentPage.InsideWidth
            Me.Left = currentPage.InsideLeft
            Me.Top = currentPage.CurrentTop
            Me.ColumnSpacing = displaySection.ColumnSpacing

            Me.BackgroundColor = displaySection.BackgroundColor
            Me.Border = displaySection.Border
            Me.Padding = displaySection.Padding
            Me.Border = displaySection.Border

            Me.SpaceRemaining = currentPage.SpaceRemaining
            Me.SectionIndex = displaySection.Index
            Me.SectionType = displaySection.SectionType

            ' A section type outside these three adds no columns, and Finish then leaves Height at
            ' 0.
            Select Case Me.SectionType
                Case Enums.SectionTypeEnumeration.OneColumn
                    Me.OneColumnSetup(displaySection)
                Case Enums.SectionTypeEnumeration.TwoColumn
                    Me.TwoColumnSetup(displaySection)
                Case Enums.SectionTypeEnumeration.AutoColumn
                    Me.AutoColumnSetup(displaySection)
            End Select

        End Sub
#End Region

#Region " Public Subs and Functions "
        ''' <summary>
        ''' Puts the single column inside the section's left and top padding and border. Its space
        ''' is the section's remaining space minus top and bottom padding and two border lines. E.g.
        ''' Top 100, SpaceRemaining 800, padding 10/10, LineWidth 2: column Top 112, MaxHeight 776.
        ''' </summary>
        Private Sub OneColumnSetup(ByVal displaySection As DisplaySection)
            ' set up a one column section
            Dim firstWidth As Integer = displaySection.Columns(0).Width

            Dim firstColumn As New PageSectionColumn
            firstColumn.Index = 0
            firstColumn.PageNumber = Me.PageNumber
            firstColumn.Width = firstWidth
            firstColumn.Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth
            firstColumn.Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            firstColumn.CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            firstColumn.SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            firstColumn.MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)

            Me.Columns.Add(firstColumn)

        End Sub

        ''' <summary>
        ''' Both columns get the same Top and space, so they fill side by side. The second starts
        ''' one first-column width plus ColumnSpacing to the right of the first. E.g. Left 40,
        ''' padding left 10, LineWidth 2, width 300, spacing 16: columns at 52 and 368. The display
        ''' section needs at least two columns.
        ''' </summary>
        Private Sub TwoColumnSetup(ByVal displaySection As DisplaySection)
            Dim firstWidth As Integer = displaySection.Columns(0).Width
            Dim secondWidth As Integer = displaySection.Columns(1).Width

            Dim firstColumn As New PageSectionColumn
            firstColumn.Index = 0
            firstColumn.PageNumber = Me.PageNumber
            firstColumn.Width = firstWidth
            firstColumn.Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth
            firstColumn.Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            firstColumn.CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            firstColumn.SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            firstColumn.MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            Me.Columns.Add(firstColumn)

            Dim secondColumn As New PageSectionColumn
            secondColumn.Index = 1
            secondColumn.PageNumber = Me.PageNumber
            secondColumn.Width = secondWidth
            secondColumn.Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth + firstWidth + Me.ColumnSpacing
            secondColumn.Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            secondColumn.CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            secondColumn.SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            secondColumn.MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            Me.Columns.Add(secondColumn)

        End Sub
        ''' <summary>
        ''' Like the two-column setup, but both columns take the first display column's width, so
        ''' only Columns(0) of the display section is read. Unlike the other setups, it also sets
        ''' SoftSpaceRemaining.
        ''' </summary>
        Private Sub AutoColumnSetup(ByVal displaySection As DisplaySection)
            Dim firstWidth As Integer = displaySection.Columns(0).Width

            Dim firstColumn As New PageSectionColumn
            firstColumn.Index = 0
            firstColumn.PageNumber = Me.PageNumber
            firstColumn.Width = firstWidth
            firstColumn.Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth
            firstColumn.Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            firstColumn.CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            firstColumn.SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            firstColumn.SoftSpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            firstColumn.MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            Me.Columns.Add(firstColumn)

            Dim secondColumn As New PageSectionColumn
            secondColumn.Index = 1
            secondColumn.PageNumber = Me.PageNumber
            secondColumn.Width = firstWidth
            secondColumn.Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth + firstWidth + Me.ColumnSpacing
            secondColumn.Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            secondColumn.CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
            secondColumn.SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            secondColumn.SoftSpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            secondColumn.MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
            Me.Columns.Add(secondColumn)
        End Sub

        ''' <summary>
        ''' Dispatches on the same SectionType as the constructor, so each finisher reads only the
        ''' columns its setup created.
        ''' </summary>
        Public Sub Finish()
            Select Case Me.SectionType
                Case Enums.SectionTypeEnumeration.OneColumn
                    Me.FinishOneColumn()
                Case Enums.SectionTypeEnumeration.TwoColumn
                    Me.FinishTwoColumn()
                Case Enums.SectionTypeEnumeration.AutoColumn
                    Me.FinishAutoColumn()
            End Select
        End Sub
        ''' <summary>
        ''' Section height = column height + top and bottom padding + two border lines. E.g. column
        ''' 400, padding 10/10, LineWidth 2: 424.
        ''' </summary>
        Private Sub FinishOneColumn()

            Me.Height = Me.Columns(0).Height
            Me.Height += (Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2))
        End Sub
        ''' <summary>
        ''' Sets both columns to the taller height so they end level, then adds padding and borders.
        ''' E.g. heights 300 and 420 with padding 10/10 and LineWidth 2: both columns become 420 and
        ''' the section 444.
        ''' </summary>
        Public Sub FinishTwoColumn()

            If Me.Columns(0).Height > Me.Columns(1).Height Then
                Me.Height = Me.Columns(0).Height
                Me.Columns(1).Height = Me.Columns(0).Height
            Else
                Me.Height = Me.Columns(1).Height
                Me.Columns(0).Height = Me.Columns(1).Height
            End If
            Me.Height += (Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2))
        End Sub
        ''' <summary>
        ''' Same levelling and padding arithmetic as FinishTwoColumn, applied to the auto-column
        ''' pair.
        ''' </summary>
        Private Sub FinishAutoColumn()

            If Me.Columns(0).Height > Me.Columns(1).Height Then
                Me.Height = Me.Columns(0).Height
                Me.Columns(1).Height = Me.Columns(0).Height
            Else
                Me.Height = Me.Columns(1).Height
                Me.Columns(0).Height = Me.Columns(1).Height
            End If
            Me.Height += (Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2))
        End Sub

        ''' <summary>
        ''' Paints the section rectangle from Top to Top + Height, so it gives the full box only
        ''' after Finish. Columns draw afterwards, so their segments lie over the section
        ''' background.
        ''' </summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Decimal, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim endTop As Integer = Me.Top + Me.Height
            Dim endLeft As Integer = Me.Left + Me.Width

#Region " Draw background and border rectangle "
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

            If Not Me.Border.Rounded Then
                Utilities.DrawBackgroundRectangular(graphics, Me.BackgroundColor, startLeft, startTop, backgroundWidth, backgroundHeight, CType(zoom, Single), offsetLeft, offsetTop)
                Utilities.DrawBorderRectangular(graphics, startLeft, endLeft, startTop, endTop, CType(zoom, Single), offsetLeft, offsetTop, leftLine, rightLine, topLine, bottomLine, lineWidth, lineColor)
            Else
                Utilities.DrawBackgroundRounded(graphics, Me.BackgroundColor, startLeft, startTop, backgroundWidth, backgroundHeight, lineWidth, CType(zoom, Single), offsetLeft, offsetTop)
                Utilities.DrawBorderRounded(graphics, startLeft, endLeft, startTop, endTop, backgroundHeight, CType(zoom, Single), offsetLeft, offsetTop, leftLine, rightLine, topLine, bottomLine, lineWidth, lineColor)
            End If
#End Region

            ' Columns draw in index order; only their segments produce output.
            For Each column As PageSectionColumn In Me.Columns
                column.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey, toPrinter)
            Next
        End Sub
#End Region

    End Class
End Namespace
