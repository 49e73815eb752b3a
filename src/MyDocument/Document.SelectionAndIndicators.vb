Imports System.Drawing.Drawing2D

Namespace MyDocument
Partial Public Class Document

    ''' <summary>
    ''' Hit-tests a click at (x, y) in zoomed pixels against the layout of page pageIndex and makes
    ''' the section, column or element under it active. Layout coordinates are in page units, so
    ''' each is multiplied by DocumentZoom before comparing.
    ''' </summary>
    Private Sub SetActiveItem(ByVal pageIndex As Integer, ByVal x As Integer, ByVal y As Integer)

        ' With no sections there is nothing to select, and the page is not redrawn either.
        If DocumentData.Sections.Count < 1 Then
            Exit Sub
        End If

        ' Set Active Section
        Dim dataSection As DocData.Section

        ' Set Active Column
        Dim dataElementIndex As Integer
        Dim dataElement As DocData.Element = Nothing

        dataSection = AcquireActiveDataSection()
        ' Get the current page.
        Dim currentPage As Page = DocumentPages.Pages(pageIndex)
        ' Is the selection in the margin?
        If x < (currentPage.InsideLeft * DocumentZoom) Then
            For Each sectionSegment As PageSectionSegment In currentPage.SectionSegments
                If y > (sectionSegment.Top * DocumentZoom) And y < ((sectionSegment.Top + sectionSegment.Height) * DocumentZoom) Then
                    DocumentData.ActiveDataSectionIndex = sectionSegment.SectionIndex
                    SelectSection()
                    Exit For
                End If
            Next
        Else
            ' Bounds here are inclusive, so a y on the shared edge of two segments matches the
            ' first one listed.
            For Each sectionSegment As PageSectionSegment In currentPage.SectionSegments
                If y >= (sectionSegment.Top * DocumentZoom) And y <= ((sectionSegment.Top + sectionSegment.Height) * DocumentZoom) Then
                    DocumentData.ActiveDataSectionIndex = sectionSegment.SectionIndex
                    ' Set ActiveDatasection here.
                    dataSection = AcquireActiveDataSection()

                    ' Set the active column of the section segment.
                    SetActiveColumn(sectionSegment, x)

                    ' Were are we on the page?
                    ' If there are no elements in this section, select the section.
                    If dataSection.DataElements.Count < 1 Then
                        SelectSection()
                        Exit For
                    End If

                    ' Do the columns within this segment have any elements?
                    For Each column As PageSectionColumn In sectionSegment.Columns
                        ' Find out if the click was inside of the column.
                        If x > (column.Left * DocumentZoom) And x < ((column.Left + column.Width) * DocumentZoom) Then

                            ' Column was selected, now loop thru each element in the column to 
                            ' see if one is also selected.
                            For Each elementSegment As PageElementSegment In column.ElementSegments
                                ' Find the element. y click must be inside its top and bottom. x click also.
                                If y >= (elementSegment.Top * DocumentZoom) And y <= ((elementSegment.Top + elementSegment.Height) * DocumentZoom) _
                                And x >= (elementSegment.Left * DocumentZoom) And x <= ((elementSegment.Left + elementSegment.Width) * DocumentZoom) Then
                                    ' Element selected.
                                    ' Find the datasection index for the dataelement that is
                                    ' associated with the click.
                                    dataElementIndex = elementSegment.DataElementIndex

                                    ' Set the ActiveDataElementIndex to the dataElementIndex.
                                    dataSection.ActiveDataElementIndex = dataElementIndex

                                    ' Set the DatElement object by pulling the element from
                                    ' the Elements collection.
                                    Try
                                        ' The layout index may not exist in DataElements. Exit For
                                        ' then leaves only this element loop, so the click falls
                                        ' through to SelectSection below. ActiveDataElementIndex
                                        ' has already been set to that index by this point.
                                        dataElement = dataSection.DataElements(dataElementIndex)
                                    Catch ex As ArgumentOutOfRangeException
                                        Exit For
                                    End Try

                                    ' Populate the ElementPropertyGrid if the selected element is different
                                    ' then the element last selected.
                                    If dataElement.Key <> DocumentData.SelectedObject.Key Then
                                        ' If the selected object is different from the object last selected
                                        ' copy the new selected object into the SelectedObject property.
                                        DocumentData.SelectedObject = dataElement
                                        DocInterface.LoadElementPropertyGrid(dataElement)
                                    End If
                                    ' Skips the SelectSection call below, which would replace the
                                    ' element just selected.
                                    GoTo DrawCurrentPage
                                End If
                            Next
                        End If
                    Next
                    ' The click was inside the segment but on no element (a gap, or outside every
                    ' column), so the section is selected.
                    SelectSection()
                    Exit For
                End If
            Next
        End If

' Every path except the early exit ends here. The page redrawn is CurrentPageIndex; pageIndex is
' used only for hit-testing.
DrawCurrentPage:
        DrawPage(CurrentPageIndex)

    End Sub

    Private Sub SelectSection()

        Dim dataSection As DocData.Section = AcquireActiveDataSection()
        DocumentData.SelectedObject = dataSection
        ' The key is rebuilt on every selection from the zero-based Index shown one-based, e.g.
        ' Index 2 gives "Section 3 " followed by ColumnType.
        dataSection.Key = "Section " & CStr(dataSection.Index + 1) & " " & dataSection.ColumnType
        DocInterface.LoadElementPropertyGrid(dataSection)

    End Sub

    ''' <summary>
    ''' Only TwoColumn sections track an active column; other section types keep their
    ''' ActiveSegmentColumnIndex unchanged.
    ''' </summary>
    Private Sub SetActiveColumn(ByVal sectionSegment As PageSectionSegment, ByVal x As Integer)

        Dim dataSection As DocData.Section = AcquireActiveDataSection()
        ' Find the column that was clicked in a two column section.
        If dataSection.SectionType = Enums.SectionTypeEnumeration.TwoColumn Then
            Dim column As PageSectionColumn
            Dim index As Integer
            For index = 0 To sectionSegment.Columns.Count - 1
                column = sectionSegment.Columns(index)
                ' Strict bounds: an x outside every column, or on a column edge, leaves the
                ' previous index in place.
                If x > (column.Left * DocumentZoom) And x < ((column.Left + column.Width) * DocumentZoom) Then
                    dataSection.ActiveSegmentColumnIndex = index
                    Exit For
                End If
            Next
        End If

    End Sub

    Private Sub DrawActiveElementSurround(ByVal graphics As Graphics, ByVal zoom As Single, ByVal page As Integer)

        Dim dataSection As DocData.Section = AcquireActiveDataSection
        If dataSection Is Nothing Then
            Exit Sub
        End If

        ' dataElement is dereferenced for every element segment of the active section on this
        ' page, so it must not be Nothing whenever such segments exist.
        Dim dataElement As DocData.Element = dataSection.AcquireActiveDataElement

        Dim top As Integer
        Dim left As Integer
        Dim width As Integer
        Dim height As Integer

        Dim column As PageSectionColumn

        ' A section may have more than one segment on a page, so every matching segment is
        ' searched.
        For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
            If sectionSegment.SectionIndex = dataSection.Index Then
                ' In an AutoColumn section the element may sit in any column, so all columns are
                ' searched. Exit For leaves only the element loop.
                If dataSection.SectionType = Enums.SectionTypeEnumeration.AutoColumn Then
                    For Each column In sectionSegment.Columns
                        For Each element As PageElementSegment In column.ElementSegments
                            If element.DataElementIndex = dataElement.Index Then
                                top = element.Top
                                left = element.Left
                                width = element.Width
                                height = element.Height
                                DrawBox(left, top, width, height, graphics, zoom)
                                Exit For
                            End If
                        Next
                    Next
                Else
                    ' ActiveSegmentColumnIndex must be a valid index into this segment's Columns.
                    column = sectionSegment.Columns(dataSection.ActiveSegmentColumnIndex)
                    For Each element As PageElementSegment In column.ElementSegments
                        If element.DataElementIndex = dataElement.Index Then
                            top = element.Top
                            left = element.Left
                            width = element.Width
                            height = element.Height
                            DrawBox(left, top, width, height, graphics, zoom)
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        ' Draw the section indicators.
        DrawSectionIndicators(graphics, zoom, page)

    End Sub

    Private Sub DrawInitialActiveElementSurround(ByVal graphics As Graphics, ByVal zoom As Single, ByVal pageIndex As Integer)

        ' If the page has no section, column or element segment, nothing is selected or drawn and
        ' the previous active state stays.
        If DocumentPages.Pages(pageIndex).SectionSegments.Count < 1 Then
            Exit Sub
        End If
        Dim sectionSegment As PageSectionSegment = DocumentPages.Pages(pageIndex).SectionSegments(0)
        If sectionSegment.Columns.Count < 1 Then
            Exit Sub
        End If
        Dim column As PageSectionColumn = sectionSegment.Columns(0)
        If column.ElementSegments.Count < 1 Then
            Exit Sub
        End If
        Dim elementSegment As PageElementSegment = column.ElementSegments(0)

        ' Make the first element of the first section the active element.

        Dim sectionIndex As Integer
        Dim dataSection As DocData.Section
        Dim dataElement As DocData.Element

        ' The first element of the first column of the first segment on the page becomes active,
        ' overwriting ActiveDataSectionIndex. Unlike SetActiveItem, the property grid is not
        ' reloaded.
        sectionIndex = sectionSegment.SectionIndex
        ' Set the ActiveDataSectionIndex because it wasn't set before.
        DocumentData.ActiveDataSectionIndex = sectionIndex

        dataSection = DocumentData.Sections(sectionIndex)
        dataSection.ActiveDataElementIndex = elementSegment.DataElementIndex
        dataElement = dataSection.AcquireActiveDataElement
        ' SelectedObject needs to be the actual element and not just a new instance.
        DocumentData.SelectedObject = dataElement

        Dim elementHeight As Integer
        Dim elementLeft As Integer
        Dim elementTop As Integer
        Dim elementWidth As Integer

        elementTop = elementSegment.Top
        elementLeft = elementSegment.Left
        elementWidth = elementSegment.Width
        elementHeight = elementSegment.Height

        DrawBox(elementLeft, elementTop, elementWidth, elementHeight, graphics, zoom)

        ' Draw the section indicators.
        DrawSectionIndicators(graphics, zoom, pageIndex)

    End Sub

    ''' <summary>
    ''' Draws selection box.
    ''' </summary>
    ''' <param name="x">Left most position.</param>
    ''' <param name="y">Top most position.</param>
    ''' <param name="width">Width of the element.</param>
    ''' <param name="height">Height of the element.</param>
    ''' <param name="graphics">Graphics object.</param>
    ''' <param name="zoom">Zoom.</param>
    Private Sub DrawBox(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal graphics As Graphics, ByVal zoom As Single)

        ' Takes unzoomed page units and applies zoom itself.
        Dim boxPen As Pen
        Dim drawingRect As Rectangle
        Dim myColor As Color
        ' An element selection is drawn at alpha 120 and any other selection at 60, so section
        ' selections read lighter.
        If DocumentData.SelectedObject.ObjectType = Enums.ObjectTypeEnumeration.Element Then
            myColor = Color.FromArgb(120, SystemColors.Highlight)
        Else
            myColor = Color.FromArgb(60, SystemColors.Highlight)
        End If
        boxPen = New Pen(myColor)
        boxPen.Width = 7 * zoom
        x = CInt((x - 3) * zoom)
        y = CInt((y - 3) * zoom)
        width = CInt((width + 6) * zoom)
        height = CInt((height + 6) * zoom)

        drawingRect = New Rectangle(x, y, width, height)
        graphics.DrawRectangle(boxPen, drawingRect)
        boxPen.Dispose()

    End Sub

    ''' <param name="graphics">Reference to graphics area that is drawn onto.</param>
    ''' <param name="zoom">Zoom amount used for the document.</param>
    ''' <param name="page">Page currently being drawn.</param>
    ''' <remarks>This procedure draws the "[" graphic subscripts to the left of the page.
    ''' The "[" graphic indicates the relative position of each section and highlights
    ''' the currently selected section.
    ''' </remarks>
    Public Sub DrawSectionIndicators(ByVal graphics As Graphics, ByVal zoom As Single, ByVal page As Integer)

        ' activeSection is used below before its Nothing check, so it must not be Nothing while
        ' the page has section segments.
        Dim activeSection As DocData.Section = AcquireActiveDataSection()

        ' Draw the lightgray lines.
        For Each ss1 As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
            ' Every segment is drawn first; the active section's segments are then drawn again so
            ' their colour lies over overlapping neighbours.
            DrawSectionIndicator(graphics, zoom, ss1)
        Next
        ' Draw the active section indicators overlapping the lightgray lines.
        For Each vs As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
            If vs.SectionIndex = activeSection.Index Then
                DrawSectionIndicator(graphics, zoom, vs)
            End If
        Next

        ' Draw the ActiveSegmentColumn indicator if the ActiveSection is a TwoColumn Section.
        If activeSection IsNot Nothing Then
            If activeSection.SectionType = Enums.SectionTypeEnumeration.TwoColumn Then

                For Each vs As PageSectionSegment In DocumentPages.Pages(page).SectionSegments
                    If vs.SectionIndex = activeSection.Index Then
                        If vs.Columns.Count > 0 Then

                            ' Only Count > 0 is checked, so ActiveSegmentColumnIndex must be below
                            ' Columns.Count.
                            DrawActiveColumnIndicator(graphics, zoom, vs.Columns(activeSection.ActiveSegmentColumnIndex), activeSection.ActiveSegmentColumnIndex)

                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the section indicators for the left margin.
    ''' </summary>
    ''' <param name="sectionSegment">Contains the data for the section.</param>
    ''' <param name="graphics">Reference to the render area.</param>
    ''' <param name="zoom">Zoom amount (1f,.75f,.5f,.25f)</param>
    Public Sub DrawSectionIndicator(ByVal graphics As Graphics, ByVal zoom As Single, ByVal sectionSegment As PageSectionSegment)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' Acquire a reference to the ActiveSection.
        Dim section As DocData.Section = AcquireActiveDataSection()

        ' Set the color of the section indicator.
        Dim indicatorColor As Color
        ' With a section selected, only that section's segments are SteelBlue. With an element
        ' selected, the active section's segments are Orchid. All others are LightGray.
        If DocumentData.SelectedObject.ObjectType = Enums.ObjectTypeEnumeration.Section Then
            ' If the SelectedObject is a Section.
            If sectionSegment.SectionIndex = DocumentData.SelectedObject.Index Then
                indicatorColor = Color.SteelBlue
            Else
                indicatorColor = Color.LightGray
            End If
        Else
            ' If the SelectedObject is an Element.
            If sectionSegment.SectionIndex = section.Index Then
                indicatorColor = Color.Orchid
            Else
                indicatorColor = Color.LightGray
            End If
        End If

        Dim sectionPen As Pen
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single

        Dim column As PageSectionColumn
        Dim height As Integer
        Dim top As Integer
        Dim left As Integer
        Dim width As Integer

        ' Each column gets a dotted outline on every call, so the active section's outlines are
        ' drawn twice per pass.
        For Each column In sectionSegment.Columns
            left = CInt(column.Left * zoom)
            top = CInt(column.Top * zoom)
            width = CInt(column.Width * zoom)
            height = CInt(column.Height * zoom)

            sectionPen = New Pen(Color.DarkGray, 1)
            ' Dash lengths are in multiples of the pen width: 1 unit on, 2 off.
            sectionPen.DashPattern = New Single() {1.0F, 2.0F}

            Dim drawingRect As New Rectangle(left, top, width, height)
            graphics.DrawRectangle(sectionPen, drawingRect)
            sectionPen.Dispose()
        Next

        sectionPen = New Pen(indicatorColor, 2)

        ' Draw the top line.
        x1 = (6 * zoom)
        x2 = (16 * zoom)
        y1 = (sectionSegment.Top * zoom)
        y2 = (sectionSegment.Top * zoom)
        graphics.DrawLine(sectionPen, x1, y1, x2, y2)
        ' Draw the side line.

        x1 = (6 * zoom)
        x2 = (6 * zoom)
        y1 = (sectionSegment.Top * zoom)
        y2 = ((sectionSegment.Top + sectionSegment.Height) * zoom)
        graphics.DrawLine(sectionPen, x1, y1, x2, y2)
        ' Draw the bottom line.

        x1 = (6 * zoom)
        x2 = (16 * zoom)
        y1 = ((sectionSegment.Top + sectionSegment.Height) * zoom)
        y2 = ((sectionSegment.Top + sectionSegment.Height) * zoom)
        graphics.DrawLine(sectionPen, x1, y1, x2, y2)
        sectionPen.Dispose()

    End Sub

    ''' <summary>
    ''' Coordinates are unzoomed page units; DrawArrow applies zoom. Any columnIndex other than 0 is
    ''' treated as the right-hand column.
    ''' </summary>
    Public Shared Sub DrawActiveColumnIndicator(ByVal graphics As Graphics, ByVal zoom As Single, ByVal column As PageSectionColumn, ByVal columnIndex As Integer)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If column Is Nothing Then
            Throw New ArgumentNullException("column")
        End If

        ' Draw the arrow pointing to the active section column.
        Dim startX As Integer
        Dim startY As Integer
        Dim pointLeft As Boolean
        Dim height As Integer = 9
        Dim base As Integer = 16
        If columnIndex = 0 Then
            ' The arrow sits left of column 0 pointing right, its tip at startX + 9 = column.Left
            ' - 5.
            startX = column.Left - height - 5
        Else
            ' The arrow sits right of the column pointing left, its tip at Left + Width + 5. The
            ' startY set here is overwritten in every branch below.
            startX = column.Left + column.Width + 5 + height
            startY = column.Top
            pointLeft = True
        End If
        Dim h As Integer = column.Height
        ' Under 50 units one centred arrow, e.g. Top 100 Height 40 gives startY 112, so the arrow
        ' spans 112 to 128 around 120. From 50 to 200, top and bottom; above 200, top, middle and
        ' bottom. Division is integer division.
        If h < 50 Then
            ' Draw at the center.
            startY = column.Top + column.Height \ 2 - base \ 2
            DrawArrow(graphics, zoom, startX, startY, height, base, pointLeft)
        ElseIf h >= 50 AndAlso h <= 200 Then
            ' Draw at the top and bottom.
            startY = column.Top
            DrawArrow(graphics, zoom, startX, startY, height, base, pointLeft)
            ' Subtracting base makes the bottom arrow end flush with the column's bottom.
            startY = column.Top + column.Height - base
            DrawArrow(graphics, zoom, startX, startY, height, base, pointLeft)
        ElseIf h > 200 Then
            ' Draw at the top middle and bottom.
            startY = column.Top
            DrawArrow(graphics, zoom, startX, startY, height, base, pointLeft)
            startY = column.Top + column.Height \ 2 - base \ 2
            DrawArrow(graphics, zoom, startX, startY, height, base, pointLeft)
            startY = column.Top + column.Height - base
            DrawArrow(graphics, zoom, startX, startY, height, base, pointLeft)
        End If
    End Sub

    Public Shared Sub DrawArrow(ByVal graphics As Graphics, ByVal zoom As Single, ByVal startX As Integer, ByVal startY As Integer, ByVal triangleHeight As Integer, ByVal triangleBase As Integer, ByVal pointLeft As Boolean)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim brush As SolidBrush = New SolidBrush(Color.SteelBlue)
        ' Integer division: an odd base puts the tip half a unit above the true centre.
        Dim halfBase As Integer = triangleBase \ 2
        Dim fromX As Integer
        Dim fromY As Integer
        Dim toX As Integer
        Dim toY As Integer

        Using gp As GraphicsPath = New GraphicsPath

            If Not pointLeft Then
                ' First line.
                fromX = CInt(startX * zoom)
                fromY = CInt(startY * zoom)
                toX = CInt((startX + triangleHeight) * zoom)
                toY = CInt((startY + halfBase) * zoom)
                gp.AddLine(fromX, fromY, toX, toY)

                ' Second line.
                fromX = CInt((startX + triangleHeight) * zoom)
                fromY = CInt((startY + halfBase) * zoom)
                toX = CInt(startX * zoom)
                toY = CInt((startY + triangleBase) * zoom)
                gp.AddLine(fromX, fromY, toX, toY)
            Else
                ' First line.
                fromX = CInt(startX * zoom)
                fromY = CInt(startY * zoom)
                toX = CInt((startX - triangleHeight) * zoom)
                toY = CInt((startY + halfBase) * zoom)
                gp.AddLine(fromX, fromY, toX, toY)

                ' Second line.
                fromX = CInt((startX - triangleHeight) * zoom)
                fromY = CInt((startY + halfBase) * zoom)
                toX = CInt(startX * zoom)
                toY = CInt((startY + triangleBase) * zoom)
                gp.AddLine(fromX, fromY, toX, toY)
            End If

            ' Draw a line back straight up (closeFigure) which
            ' finishes a triangle.  Then fill the figure.
            gp.CloseFigure()

            ' The triangle is filled only, with no outline.
            graphics.FillPath(brush, gp)
        End Using
        brush.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the editor for whatever is under a double click.
    ''' </summary>
    Private Sub EditExercise(ByVal pageIndex As Integer, ByVal x As Integer, ByVal y As Integer, ByVal shiftDown As Boolean)

        Dim item As Items.Item = Nothing
        Dim dataElement As DocData.Element = Nothing
        Dim sectionSegment As PageSectionSegment = Nothing
        Dim column As PageSectionColumn = Nothing
        Dim elementSegment As PageElementSegment = Nothing

        ' Get a reference to the page that is being clicked.
        Dim currentPage As Page = DocumentPages.Pages(pageIndex)

        ' The coordinates stored in the page object are not zoom adjusted,
        ' so they are multiplied by the zoom before comparing with the click.
        ' Does the user want to edit the header or footer.
        If y < ((currentPage.InsideTop + currentPage.HeaderHeight - 15) * DocumentZoom) Then
            My.Forms.Workspace.OpenHeaderFooterDialog(True)
            Exit Sub
        ElseIf y > ((currentPage.InsideTop + currentPage.InsideHeight - currentPage.FooterHeight + 10) * DocumentZoom) Then
            My.Forms.Workspace.OpenHeaderFooterDialog(False)
            Exit Sub
        End If

        ' Get the SectionDataIndex form the sectionSegement.
        For Each sectionSegment In currentPage.SectionSegments
            ' Was the click within the top and bottom of this sectionsegement.
            If y > (sectionSegment.Top * DocumentZoom) And y < ((sectionSegment.Top + sectionSegment.Height) * DocumentZoom) Then
                ' Find the column that the user clicked in.
                For Each column In sectionSegment.Columns
                    ' Find out if the click was inside of the column.
                    If x > (column.Left * DocumentZoom) And x < ((column.Left + column.Width) * DocumentZoom) Then
                        ' Column was selected, now loop thru each element in the column to 
                        ' see if one is also selected.
                        For Each elementSegment In column.ElementSegments
                            ' Find the element. y click must be inside its top and bottom. x click also.
                            If y >= (elementSegment.Top * DocumentZoom) And y <= ((elementSegment.Top + elementSegment.Height) * DocumentZoom) _
                            And x >= (elementSegment.Left * DocumentZoom) And x <= ((elementSegment.Left + elementSegment.Width) * DocumentZoom) Then
                                ' Element selected.
                                ' With the shift key down an exercise set opens its appearance editor.
                                If shiftDown AndAlso GetActiveElementType() = Enums.ElementTypeEnumeration.ExerciseSet Then
                                    EditAppearance()
                                    Exit Sub
                                End If

                                ' The first item containing the click (strict bounds) is handled.
                                ' Item types not listed fall through to the next item.
                                For Each item In elementSegment.Items
                                    If (x > (item.Left * DocumentZoom) And x < ((item.Left + item.Width) * DocumentZoom)) AndAlso (y > (item.Top * DocumentZoom) And y < ((item.Top + item.Height) * DocumentZoom)) Then

                                        Select Case item.ItemType
                                            Case Enums.ItemTypeEnumeration.Exercise, Enums.ItemTypeEnumeration.Image, Enums.ItemTypeEnumeration.TextLine

                                                ' Set the DatElement object by pulling the element from
                                                ' the Elements collection.
                                                Try
                                                    ' item.ElementIndex is looked up in the active
                                                    ' section, so that section must be the one clicked.
                                                    ' An out-of-range index leaves the Select and the
                                                    ' next item is tried.
                                                    dataElement = AcquireActiveDataSection.DataElements(item.ElementIndex)
                                                Catch ex As ArgumentOutOfRangeException
                                                    Exit Select
                                                End Try

                                                Dim handled As Boolean
                                                ' Design elements open their own element editor
                                                ' instead of an editor for the single item.
                                                If dataElement.ElementType = Enums.ElementTypeEnumeration.DesignElement Then
                                                    handled = dataElement.EditItem(Enums.PropertyIdEnumeration.ButtonEditElement)
                                                Else
                                                    handled = dataElement.EditItem(item)
                                                End If

                                                ' Rebuild the element if necessary.
                                                If handled Then
                                                    RefreshActiveElementAndBuild()
                                                    DocInterface.ElementPropertyGrid.Refresh()
                                                End If
                                                Exit Sub
                                            Case Enums.ItemTypeEnumeration.Instructions
                                                EditInstructions()
                                                Exit Sub
                                            Case Enums.ItemTypeEnumeration.AnswerBank
                                                EditAnswerBank()
                                                Exit Sub
                                        End Select
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next

    End Sub

    Private Function GetActiveElementType() As Enums.ElementTypeEnumeration

        Dim dataSection As DocData.Section = AcquireActiveDataSection()
        If dataSection Is Nothing Then
            ' DesignElement is the fallback when no section or element is active, so a shift-click
            ' then never opens the appearance editor.
            Return Enums.ElementTypeEnumeration.DesignElement
        End If

        Dim dataElement As DocData.Element = dataSection.AcquireActiveDataElement
        If dataElement Is Nothing Then
            Return Enums.ElementTypeEnumeration.DesignElement
        End If
        Return dataElement.ElementType

    End Function

    ''' <summary>
    ''' Changes every element in every section, whatever its type, then refreshes all elements.
    ''' </summary>
    Public Overloads Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As Font)

        IncrementProgressBar(2)
        ' Loop thru each dataelement and change the font.

        Dim dataElement As DocData.Element
        Dim section As DocData.Section
        For Each section In DocumentData.Sections
            For Each dataElement In section.DataElements
                dataElement.ApplyFontChange(applyChangeTo, newFont)
            Next
        Next

        ' Do the rendering of the document.
        RefreshAllElementsAndBuild()

    End Sub

    Public Overloads Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As Color)

        Dim dataElement As DocData.Element
        Dim section As DocData.Section

        For Each section In DocumentData.Sections
            For Each dataElement In section.DataElements
                dataElement.ApplyFontColorChange(applyChangeTo, newColor)
            Next
        Next

        ' Uses RefreshNoElementsAndBuild, unlike ApplyFontChange, which refreshes all elements.
        RefreshNoElementsAndBuild()

    End Sub

    Public Overloads Sub ApplyKeyColorChange(ByVal newColor As Color)

        Dim dataElement As DocData.Element
        Dim section As DocData.Section

        For Each section In DocumentData.Sections
            For Each dataElement In section.DataElements
                ' Only exercise sets carry a key colour; other element types are skipped.
                If dataElement.ElementType = Enums.ElementTypeEnumeration.ExerciseSet Then
                    dataElement.ApplyKeyColorChange(newColor)
                End If
            Next
        Next

        RefreshNoElementsAndBuild()

    End Sub

    Private Sub OnDocumentRefresh(ByVal sender As Object, ByVal e As EventArgs.MyEventArgs)
        IncrementProgressBar(2)
        RefreshActiveElementAndBuild()
    End Sub

    Private Sub OnExerciseSetGenerate(ByVal sender As Object, ByVal e As EventArgs.MyEventArgs)
        GenerateSet()
    End Sub

    Private Sub OnExerciseSetUpdate(ByVal sender As Object, ByVal e As EventArgs.MyEventArgs)
        UpdateSet()
    End Sub

    Private Sub OnExerciseSetUpdateSecondary(ByVal sender As Object, ByVal e As EventArgs.MyEventArgs)
        UpdateSetSecondary()
    End Sub

    Private Sub OnEdit(ByVal sender As Object, ByVal e As EventArgs.EditEventArgs)

        Select Case e.PropertyId
            Case Enums.PropertyIdEnumeration.ButtonEditAnswerBank
                EditAnswerBank()
            Case Enums.PropertyIdEnumeration.ButtonEditAppearance
                EditAppearance()
            Case Enums.PropertyIdEnumeration.ButtonEditBorder
                EditBorder()
            Case Enums.PropertyIdEnumeration.ButtonEditInstructions
                EditInstructions()
            Case Enums.PropertyIdEnumeration.ButtonEditNumbering
                EditNumbering()
            Case Enums.PropertyIdEnumeration.ButtonEditElement
                ' The three element buttons pass their PropertyId so EditElement can tell them
                ' apart. Other ids are ignored.
                EditElement(e.PropertyId)
            Case Enums.PropertyIdEnumeration.ButtonEditElementExtra1
                EditElement(e.PropertyId)
            Case Enums.PropertyIdEnumeration.ButtonEditElementExtra2
                EditElement(e.PropertyId)
        End Select

    End Sub

End Class
End Namespace
