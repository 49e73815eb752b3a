Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.MyDocument
Imports ZallaLor.MathResourceStudio.Properties.Common

Namespace MyDocument

'===========================================================================
' Imbedded Class: DocumentPages: goal - is to receive a displayed document, 
' build the pages, receive headers and footers, and to write the display
' information - text, graphics ... to the pages.
'
'
'NOTES: All positions are with respect to the upper left corner
'
'
'===========================================================================
Public Class DocumentPages

    ''' <summary>
    ''' m_currentPage is assigned only by AddNewPage. AddNewPage must therefore run before the first
    ''' section is added, because AddNewSectionSegment reads m_currentPage.SpaceRemaining.
    ''' </summary>
    Private m_currentPage As Page
    Private m_currentPageIndex As Int32
    Private m_currentSectionSegment As PageSectionSegment
    Private m_currentSectionColumn As PageSectionColumn
    Private m_currentSectionColumnIndex As Int32

    'While processing a two column section, these variables are used to rollback the render
    'segment back to the beginning of the two column section. This rollback is necessary
    'because in render, contiguous elements are combined with the columns being built from
    'the top down. Unfortunately, in a two-column section, the columns have different heights.
    'To ensure that the top of the second column lines up with the top of the first column
    'render and this class rollback to correct for the render error.
    Private m_rollbackPage As Page
    ''' <summary>
    ''' These fields are only meaningful during TwoColumnLayout. They are reset at the start of each
    ''' two-column section.
    ''' </summary>
    Private m_rollbackPageIndex As Int32
    Private m_rollbackSectionSegment As PageSectionSegment
    Private m_rollbackSectionSegmentIndex As Int32
    Private m_rollbackSectionColumn As PageSectionColumn

    Private _printSettings As New ZallaLor.MathResourceStudio.Properties.Common.PrintSettings
    <System.ComponentModel.Browsable(True)> _
    Public Property PrintSettings() As ZallaLor.MathResourceStudio.Properties.Common.PrintSettings
        Get
            Return _printSettings
        End Get
        Set(ByVal Value As ZallaLor.MathResourceStudio.Properties.Common.PrintSettings)
            _printSettings = Value
        End Set
    End Property

    Private _pages As New PageCollection
    Public ReadOnly Property Pages() As PageCollection
        Get
            Return _pages
        End Get
    End Property

    Private _pageInsideLeft As Int32
    Public Property PageInsideLeft() As Int32
        Get
            Return _pageInsideLeft
        End Get
        Set(ByVal Value As Int32)
            _pageInsideLeft = Value
        End Set
    End Property


    Private _pageInsideRight As Int32
    Public Property PageInsideRight() As Int32
        Get
            Return _pageInsideRight
        End Get
        Set(ByVal Value As Int32)
            _pageInsideRight = Value
        End Set
    End Property

    Private _pageInsideTop As Int32
    Public Property PageInsideTop() As Int32
        Get
            Return _pageInsideTop
        End Get
        Set(ByVal Value As Int32)
            _pageInsideTop = Value
        End Set
    End Property

    Private _pageWidth As Int32 = 850
    Public Property PageWidth() As Int32
        Get
            Return _pageWidth
        End Get
        Set(ByVal Value As Int32)
            _pageWidth = Value
        End Set
    End Property

    Private _pageHeight As Int32 = 1100
    Public Property PageHeight() As Int32
        Get
            Return _pageHeight
        End Get
        Set(ByVal Value As Int32)
            _pageHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' The inside sizes default to 0 and are copied into every page AddNewPage creates. Set them
    ''' before the first page is added.
    ''' </summary>
    Private _pageInsideWidth As Int32
    Public Property PageInsideWidth() As Int32
        Get
            Return _pageInsideWidth
        End Get
        Set(ByVal Value As Int32)
            _pageInsideWidth = Value
        End Set
    End Property

    Private _pageInsideHeight As Int32
    Public Property PageInsideHeight() As Int32
        Get
            Return _pageInsideHeight
        End Get
        Set(ByVal Value As Int32)
            _pageInsideHeight = Value
        End Set
    End Property

    Private _myHeader As New Header
    Public Property MyHeader() As Header
        Get
            Return _myHeader
        End Get
        Set(ByVal Value As Header)
            _myHeader = Value
        End Set
    End Property


    Private _myFooter As New Footer
    Public Property MyFooter() As Footer
        Get
            Return _myFooter
        End Get
        Set(ByVal Value As Footer)
            _myFooter = Value
        End Set
    End Property

    ''' <summary>
    ''' Sections must be added in document order, because each one starts at the current vertical
    ''' position of the last page. With no pages, m_currentPageIndex becomes -1.
    ''' </summary>
    Public Sub AddDisplaySectionToPages(ByVal displaySection As DisplaySection)

        If displaySection Is Nothing Then
            Throw New ArgumentNullException("displaySection")
        End If

        'Add is the current page pointer is defaultly pointing to the same 
        'page index as that of the last page in the pages collection,

        'otherwise advance it 
        Me.m_currentPageIndex = Me.Pages.Count - 1

        'Now deternine how should the display be made to page 
        'segment/column structure
        Select Case displaySection.SectionType
            Case SectionTypeEnumeration.OneColumn
                Me.OneColumnLayout(displaySection)

            Case SectionTypeEnumeration.TwoColumn
                Me.TwoColumnLayout(displaySection)

            Case SectionTypeEnumeration.AutoColumn
                Me.AutoColumnLayout(displaySection)
        End Select

    End Sub

    ''' <summary>
    ''' An empty section still reserves a fixed 50 units, plus section padding and borders, so that
    ''' it shows as a gap. The segment is finished before the page position advances, so the advance
    ''' uses the final height.
    ''' </summary>
    Private Sub AddEmptySection(ByVal displaySection As DisplaySection)

        'To add an empty section, all that is needed is the vertical position.
        Dim emptySectionVerticalSize As Int32 = 50
        AddNewSectionSegment(displaySection, emptySectionVerticalSize)

        'Set the heights of the columns to complete the section
        Dim column As PageSectionColumn
        For Each column In Me.m_currentSectionSegment.Columns
            column.Height = emptySectionVerticalSize
        Next

        'Set the currentsectioncolumn to the first column and increment the page
        Me.m_currentSectionColumn = Me.m_currentSectionSegment.Columns(0)

        'Set the current page height and provide for the setcion height
        Me.m_currentSectionSegment.Finish()
        Me.m_currentPage.IncrementVerticalPositioning(Me.m_currentSectionSegment.Height)

    End Sub


    ''' <summary>
    ''' An element is kept whole only up to its first row. Later rows that do not fit start a new
    ''' element segment, which may be in a new section segment or on a new page.
    ''' </summary>
    Private Sub OneColumnLayout(ByVal displaySection As DisplaySection)

        'add an empty one column section
        Dim firstColumn As DisplayColumn = displaySection.Columns(0)
        If firstColumn.Elements.Count = 0 Then
            'this is a special case that requires a separate subroutine
            Me.AddEmptySection(displaySection)
            Exit Sub
        End If

        'This section is not empty add it normally
        Me.AddNewSectionSegment(displaySection, 0)
        Me.m_currentSectionColumn = Me.m_currentSectionSegment.Columns(0)

        'use this column flag (see 2 or 3 columns below) to add new element segments 
        'to the proper column in the current section segment.
        Dim columnIndex As Int32 = 0

        Dim elementSegment As PageElementSegment
        Dim requiredElementHeight As Int32
        Dim displayElement As DisplayElement
        Dim displayRow As DisplayRow
        For Each displayElement In firstColumn.Elements
            elementSegment = Me.GetNewElementSegment(displayElement, displaySection, columnIndex)

            For Each displayRow In displayElement.Rows
                requiredElementHeight = displayRow.Height + _
                    displayElement.Padding.Bottom + displayElement.Border.LineWidth

                If elementSegment.SpaceRemaining < requiredElementHeight Then
                    Me.FinishElementSegment(elementSegment)
                    elementSegment = Me.GetNewElementSegment(displayElement, displaySection, columnIndex, displayRow)
                End If

                ' The page index is read after any new segment was opened, so it names the page
                ' the row actually lands on.
                elementSegment.AddItemRow(displayRow, Me.m_currentPage.Index)
            Next

            Me.FinishElementSegment(elementSegment)

        Next

        'finish the section before going on to the next display section
        Me.FinishSectionSegment()

    End Sub

    ''' <summary>
    ''' A segment that continues an element is given the row that did not fit, and that row, not
    ''' the element's first row, must fit in what remains.
    ''' </summary>
    Private Function GetNewElementSegment(ByVal displayElement As DisplayElement, _
    ByVal displaySection As DisplaySection, ByVal columnIndex As Int32, Optional ByVal displayRow As DisplayRow = Nothing) As PageElementSegment

        'First determine if the first row fits in the current available space. 
        'If not move the element to a new page. The element is to stay whole.

        'Then create and return the newly added element segment

        'First move to a new section if the first row doesn't fit in what remains. 
        'Remark: Each row fit into what remains in the column restarts, thereby
        'allowing each height to be deposited in the same column.
        Dim availableContentAreaHeight As Int32
        If displayRow IsNot Nothing Then
            availableContentAreaHeight = displayRow.Height
        ElseIf displayElement.Rows.Count = 0 Then
            availableContentAreaHeight = 0
        Else
            availableContentAreaHeight = displayElement.Rows(0).Height
        End If

        Dim requiredSpace As Int32 = displayElement.Padding.Top + _
        displayElement.Padding.Bottom + availableContentAreaHeight + _
        displayElement.Border.LineWidth * 2

        If requiredSpace > Me.m_currentSectionColumn.SpaceRemaining Then
            Me.m_currentSectionSegment.Finish()
            Me.m_currentPage.IncrementVerticalPositioning(Me.m_currentSectionSegment.Height)
            Me.AddNewSectionSegment(displaySection, requiredSpace)
            Me.m_currentSectionColumn = Me.m_currentSectionSegment.Columns(columnIndex)
        End If
        Dim elementSegment As New PageElementSegment(Me.m_currentSectionColumn, displayElement)
        Me.m_currentSectionColumn.ElementSegments.Add(elementSegment)
        Return elementSegment

    End Function

    ''' <summary>
    ''' Finish must run before Height is read, so that the column advances by the final segment
    ''' height.
    ''' </summary>
    Private Sub FinishElementSegment(ByVal elementSegment As PageElementSegment)

        elementSegment.Finish()
        Me.m_currentSectionColumn.IncrementVerticalPositioning(elementSegment.Height)

    End Sub

    Private Sub FinishSectionSegment()
        Me.m_currentSectionSegment.Finish()
        Me.m_currentPage.IncrementVerticalPositioning(Me.m_currentSectionSegment.Height)
    End Sub

    ''' <summary>
    ''' The forward pass lays out the display column whose Height is greater, or the first column on
    ''' a tie. The other column is then laid out again from the section's starting page and segment,
    ''' so both begin at the same top.
    ''' </summary>
    Private Sub TwoColumnLayout(ByVal displaySection As DisplaySection)

        'Note Segment heights are standardized at the end of the subroutine by 
        'placing the shortest column height at the height of the longest column.
        'This is done so that a following one column section will appear in the
        'display at the bottom of both columns, present and aligned consistently.

        'See whether to add an empty two column section
        Dim firstColumn As DisplayColumn = displaySection.Columns(0)
        Dim secondColumn As DisplayColumn = displaySection.Columns(1)
        ' Only when both columns are empty is the fixed-height empty section used. Every element
        ' in a non-empty column must have at least one row, because Rows(0) is read without a
        ' check.
        If firstColumn.Elements.Count = 0 And secondColumn.Elements.Count = 0 Then
            'this is a special case that requires a separate subroutine
            Me.AddEmptySection(displaySection)
            Exit Sub
        End If

        'This section is not empty add it add it normally

        'Retrofit the section
        Me.AddNewSectionSegment(displaySection, 0) 'Remark: the second parameter = 0 makes it retrofit
        Me.m_currentSectionColumn = Me.m_currentSectionSegment.Columns(0)

        'Column indexes that assist in getting to the correct column to add the new element
        Dim elementSegment As PageElementSegment
        Dim addedElementHeight As Int32
        Dim shortColumnIndex As Int32
        Dim longColumnIndex As Int32
        If firstColumn.Height >= secondColumn.Height Then
            shortColumnIndex = 0
            longColumnIndex = 1
        Else
            shortColumnIndex = 1
            longColumnIndex = 0
        End If

        'Rollback information is needed to rollback the render segments from the beginning
        'of the two column segment. Since it is unknown how many pages back this rollback 
        'will be - save the contents of the rollback variables outlined at the beginning
        'of the class. This code keeps them current with the advance of the render.
        Me.m_rollbackPageIndex = Me.Pages.Count - 1
        ' The page and segment where this section starts are saved before the forward pass can
        ' move on to later pages.
        Me.m_rollbackSectionSegmentIndex = Me.m_currentSectionSegment.Index
        'Remark: The m_rollbackSectionColumn is set when the rollback is accomplished.

        'AddColumn elements
        Dim displayElement As DisplayElement
        Dim displayRow As DisplayRow
        For Each displayElement In displaySection.Columns(shortColumnIndex).Elements
            elementSegment = Me.GetInitialTwoColumnElementSegment(displayElement, displaySection, shortColumnIndex)

            'Go through the rows of each element adding each
            For Each displayRow In displayElement.Rows
                addedElementHeight = displayRow.Height + _
                    displayElement.Padding.Bottom + displayElement.Border.LineWidth

                If elementSegment.SpaceRemaining < addedElementHeight Then
                    Me.FinishTwoColumnElementSegment(elementSegment)
                    elementSegment = Me.GetNewTwoColumnElementSegment(displayElement, displaySection, shortColumnIndex)
                End If

                elementSegment.AddItemRow(displayRow, Me.m_currentPage.Index)
            Next

            'Rememebr to finish the current element before going on to the next element
            Me.FinishTwoColumnElementSegment(elementSegment)

        Next

        'The first column has been completed
        'The elements of the first column may have reached the height of the second
        'Rollback the second column to this level

        'First ensure the rollback varaibles are observing their constraints
        If Me.m_rollbackPageIndex < 0 Then
            ' Each rollback index is clamped into the valid range before it is used to index
            ' Pages, SectionSegments and Columns.
            Me.m_rollbackPageIndex = 0
        End If

        If Me.m_rollbackPageIndex > Me.Pages.Count - 1 Then
            Me.m_rollbackPageIndex = Me.Pages.Count - 1
        End If
        Me.m_rollbackPage = Me.Pages(Me.m_rollbackPageIndex)

        If Me.m_rollbackSectionSegmentIndex < 0 Then
            Me.m_rollbackSectionSegmentIndex = 0
        End If

        If Me.m_rollbackSectionSegmentIndex > Me.m_rollbackPage.SectionSegments.Count - 1 Then
            Me.m_rollbackSectionSegmentIndex = Me.m_rollbackPage.SectionSegments.Count - 1
        End If
        Me.m_rollbackSectionSegment = Me.m_rollbackPage.SectionSegments(Me.m_rollbackSectionSegmentIndex)

        If longColumnIndex < 0 Then
            longColumnIndex = 0
        End If

        If longColumnIndex > Me.m_rollbackSectionSegment.Columns.Count - 1 Then
            longColumnIndex = Me.m_rollbackSectionSegment.Columns.Count - 1
        End If
        Me.m_rollbackSectionColumn = Me.m_rollbackSectionSegment.Columns(longColumnIndex)

        'Rebuild the second column
        Dim elementSegment2 As PageElementSegment
        Dim displayElement2 As DisplayElement
        Dim displayRow2 As DisplayRow
        Dim elementCounter As Int32
        ' The rollback pass writes into segments the forward pass already created, and it never
        ' adds pages. When a column runs out of space, it continues in the segment on the next
        ' existing page.
        For Each displayElement2 In displaySection.Columns(longColumnIndex).Elements
            elementSegment2 = Me.GetNewTwoColumnRollBackElementSegment(displayElement2, longColumnIndex)
            For Each displayRow2 In displayElement2.Rows
                addedElementHeight = displayRow2.Height + _
                displayElement2.Padding.Bottom + displayElement2.Border.LineWidth

                If elementSegment2.SpaceRemaining < addedElementHeight Then
                    Me.FinishRollbackElementSegment(elementSegment2)
                    ' The rollback segment is finished after each split, so its height includes
                    ' the rolled-back content before the pass moves to the next page.
                    Me.m_rollbackSectionSegment.Finish()
                    elementSegment2 = Me.GetNewTwoColumnRollBackElementSegment(displayElement2, longColumnIndex)

                End If

                elementSegment2.AddItemRow(displayRow2, Me.m_rollbackPage.Index)

            Next
            Me.FinishRollbackElementSegment(elementSegment2)

            'When the rollback is completed it is time to finish the roll back sectionSegment
            Me.m_rollbackSectionSegment.Finish()
            elementCounter += 1

        Next

        'Finish the section segment
        Me.FinishTwoColumnSectionSegment()

    End Sub

    Private Sub FinishTwoColumnElementSegment(ByVal elementSegment As PageElementSegment)
        elementSegment.Finish()
        Me.m_currentSectionColumn.IncrementVerticalPositioning(elementSegment.Height)
    End Sub

    Private Sub FinishTwoColumnSectionSegment()
        Me.m_currentSectionSegment.Finish()
        Me.m_currentPage.IncrementVerticalPositioning(Me.m_currentSectionSegment.Height)
    End Sub

    ''' <summary>
    ''' The rollback column is advanced field by field rather than through
    ''' IncrementVerticalPositioning. RollbackHeight accumulates the rolled-back content, and Height
    ''' grows to match it. For example, a Height of 200 with 120 + 110 rolled back becomes 230.
    ''' </summary>
    Private Sub FinishRollbackElementSegment(ByVal elementSegment As PageElementSegment)

        'Finish and increment the current section column
        elementSegment.Finish()
        With Me.m_rollbackSectionColumn
            .CurrentTop += elementSegment.Height
            .SpaceRemaining -= elementSegment.Height
            .SoftSpaceRemaining -= elementSegment.Height
            .RollbackHeight += elementSegment.Height

            If Me.m_rollbackSectionColumn.RollbackHeight > Me.m_rollbackSectionColumn.Height _
            Then Me.m_rollbackSectionColumn.Height = Me.m_rollbackSectionColumn.RollbackHeight
        End With

    End Sub

    ''' <summary>
    ''' When this segment overflows, a column whose Height is still 0 first takes its remaining
    ''' space as its height, so the segment being left does not finish with that column at zero.
    ''' </summary>
    Private Function GetInitialTwoColumnElementSegment(ByVal displayElement As DisplayElement, _
    ByVal displaySection As DisplaySection, ByVal columnIndex As Int32) As PageElementSegment

        'First determine if the first row fits in the current available space. 
        'If not move the element to a new page. The element is to stay whole.
        'fit into what remains in the column restarts, thereby
        'allowing each height to be deposited in the same column.
        'Then create and return the newly added element segment

        'First move to a new section if the first row doesn't fit in what remains.
        Dim requiredSpace As Int32 = displayElement.Padding.Top + displayElement.Padding.Bottom + _
            displayElement.Rows(0).Height + displayElement.Border.LineWidth * 2

        If requiredSpace > Me.m_currentSectionColumn.SpaceRemaining Then
            If Me.m_currentSectionColumn.Height = 0 Then _
                Me.m_currentSectionColumn.Height = Me.m_currentSectionColumn.SpaceRemaining
            Me.m_currentSectionSegment.Finish()
            Me.m_currentPage.IncrementVerticalPositioning(Me.m_currentSectionSegment.Height)
            Me.AddNewSectionSegment(displaySection, requiredSpace)


        End If
        ' The column is always reselected, because TwoColumnLayout enters with Columns(0) selected
        ' even when the forward column is 1.
        Me.m_currentSectionColumn = Me.m_currentSectionSegment.Columns(columnIndex)

        Dim elementSegment As New PageElementSegment(Me.m_currentSectionColumn, displayElement)
        Me.m_currentSectionColumn.ElementSegments.Add(elementSegment)
        Return elementSegment

    End Function

    Private Function GetNewTwoColumnElementSegment(ByVal displayElement As DisplayElement, _
    ByVal displaySection As DisplaySection, ByVal columnIndex As Int32) As PageElementSegment

        'First determine if the first row fits in the current available space. 
        'If not move the element to a new page. The element is to stay whole.

        'Then create and return the newly added element segment

        'First move to a new section if the first row doesn't fit in what remains. 
        'Remark: Each row fit into what remains in the column restarts, thereby
        'allowing each height to be deposited in the same column.

        Dim requiredSpace As Int32 = displayElement.Padding.Top + displayElement.Padding.Bottom + _
            displayElement.Rows(0).Height + displayElement.Border.LineWidth * 2

        If requiredSpace > Me.m_currentSectionColumn.SpaceRemaining Then
            Me.m_currentSectionSegment.Finish()
            Me.m_currentPage.IncrementVerticalPositioning(Me.m_currentSectionSegment.Height)
            Me.AddNewSectionSegment(displaySection, requiredSpace)
        End If
        Me.m_currentSectionColumn = Me.m_currentSectionSegment.Columns(columnIndex)

        Dim elementSegment As New PageElementSegment(Me.m_currentSectionColumn, displayElement)
        Me.m_currentSectionColumn.ElementSegments.Add(elementSegment)
        Return elementSegment

    End Function

    ''' <summary>
    ''' On overflow, the rollback moves to the next page and keeps the same segment index. Both are
    ''' clamped to the last existing page and segment, and the column index is clamped to 0 or 1.
    ''' </summary>
    Private Function GetNewTwoColumnRollBackElementSegment(ByVal displayElement As DisplayElement, _
    ByVal columnIndex As Int32) As PageElementSegment

        'First determine if the first row fits in the current available space. 
        'If not move the element to a new page. The element is to stay whole.

        'Then create and return the newly added element segment

        'First move to a new section if the first row doesn't fit in what remains. 
        'Remark: Each row fit into what remains in the column restarts, thereby
        'allowing each height to be deposited in the same column.

        Dim requiredSpace As Int32 = displayElement.Padding.Top + displayElement.Padding.Bottom + _
            displayElement.Rows(0).Height + displayElement.Border.LineWidth * 2

        If requiredSpace > Me.m_rollbackSectionColumn.SpaceRemaining Then
            Me.m_rollbackSectionSegment.Finish()
            Me.m_rollbackPageIndex += 1

            'ensure constraints are observed before reseting the rollback page and column.
            If Me.m_rollbackPageIndex < 0 Then
                Me.m_rollbackPageIndex = 0
            End If

            If Me.m_rollbackPageIndex > Me.Pages.Count - 1 Then
                Me.m_rollbackPageIndex = Me.Pages.Count - 1
            End If
            Me.m_rollbackPage = Me.Pages(Me.m_rollbackPageIndex)

            If Me.m_rollbackSectionSegmentIndex < 0 Then
                Me.m_rollbackSectionSegmentIndex = 0
            End If

            If Me.m_rollbackSectionSegmentIndex > Me.m_rollbackPage.SectionSegments.Count - 1 Then
                Me.m_rollbackSectionSegmentIndex = Me.m_rollbackPage.SectionSegments.Count - 1
            End If
            Me.m_rollbackSectionSegment = Me.m_rollbackPage.SectionSegments(Me.m_rollbackSectionSegmentIndex)

            If columnIndex < 0 Then
                columnIndex = 0
            End If

            If columnIndex > 1 Then
                columnIndex = 1
            End If
            Me.m_rollbackSectionColumn = Me.m_rollbackSectionSegment.Columns(columnIndex)

        End If

        'Existing page and section are definately OK. Add the element to the current page section.
        Dim elementSegment As New PageElementSegment(Me.m_rollbackSectionColumn, displayElement)
        Me.m_rollbackSectionColumn.ElementSegments.Add(elementSegment)
        Return elementSegment

    End Function

    ''' <summary>
    ''' The single display column fills page column 0 down to its soft limit, then page column 1.
    ''' After that, a new section segment is opened and the cycle repeats.
    ''' </summary>
    Private Sub AutoColumnLayout(ByVal displaySection As DisplaySection)

        'Set up the number of page columns - auto columns do not distribute the content in the
        'display manner. The first page column will hold and show the content and the two
        'page columns will collective hold the content
        Dim myColumn As DisplayColumn = displaySection.Columns(0)

        'Do not render an auto column that does not have display elements
        If myColumn.Elements.Count = 0 Then
            'this is a special case that requires a separate subroutine
            Me.AddEmptySection(displaySection)
            Exit Sub
        End If

        Me.AddNewSectionSegment(displaySection, 0) 'Remark: the second parameter = 0 makes it retrofit

        'This loop replaces the loop in OneColumn and two column subs. Here we check to see if
        'each column has broken the softspace remaining in the first column but has room left in 
        'the second column. If so - adjust the height of the page column just completed and 
        'add an element segment column to the next page column - then continue the loop below.
        Me.m_currentSectionColumnIndex = 0
        ' The soft limit is set only when the remaining content fits within two full columns. For
        ' example, content of 600 with a MaxHeight of 500 sets it. Content of 1200 does not, and
        ' column 0 then fills to its real space.
        Me.m_currentSectionColumn = Me.m_currentSectionSegment.Columns(Me.m_currentSectionColumnIndex)

        'This flag allows the two column behavior to exist for the first page
        Dim remainingContentHeight As Int32 = myColumn.Height

        'Set the fake break value that inhances the two column behavior
        If remainingContentHeight < Me.m_currentSectionColumn.MaxHeight * 2 Then _
            Me.SetColumnSoftSpaceRemaining(remainingContentHeight)

        Dim elementSegment As PageElementSegment
        Dim addedElementHeight As Int32
        Dim displayElement As DisplayElement
        Dim displayRow As DisplayRow
        For Each displayElement In myColumn.Elements

            elementSegment = Me.GetNewAutoElementSegment(displayElement, displaySection, remainingContentHeight)

            'Go through the rows of each element adding each
            For Each displayRow In displayElement.Rows

                'Remark: The index of the complete display row is only registred ones (1 or 2 earlier).
                'The code below inspects the current row height to see if inserting it will be too much.
                'And if so, the complete element is to go into the next column.
                addedElementHeight = displayRow.Height + _
                displayElement.Padding.Bottom + displayElement.Border.LineWidth

                ' The test uses SoftSpaceRemaining rather than SpaceRemaining, so the split
                ' happens at the balance point instead of the column bottom.
                If elementSegment.SoftSpaceRemaining < addedElementHeight Then
                    Me.FinishElementSegment(elementSegment)
                    ' Each finished segment is subtracted from the remaining content, so any later
                    ' soft limit balances only the content still to be placed.
                    remainingContentHeight -= elementSegment.Height
                    elementSegment = Me.GetNewAutoElementSegment(displayElement, displaySection, remainingContentHeight)
                End If

                elementSegment.AddItemRow(displayRow, Me.m_currentPage.Index)

            Next

            'Rememebr to finish the current element before going on to the next element
            Me.FinishElementSegment(elementSegment)
            remainingContentHeight -= elementSegment.Height

        Next

        'finish the section before going on to the next display section
        Me.FinishSectionSegment()

    End Sub

    ''' <summary>
    ''' The first overflow moves to page column 1 of the same segment, with no new page. A second
    ''' overflow finishes the segment, opens a new one at column 0, and sets the soft limit again
    ''' for the content that remains.
    ''' </summary>
    Private Function GetNewAutoElementSegment(ByVal displayElement As DisplayElement, _
    ByVal displaySection As DisplaySection, ByVal remainingContentHeight As Int32) As PageElementSegment

        'First determine if the first row fits in the current available soft space. 
        'If not move the element to a new page. The element is to stay whole.

        'Then create and return the newly added element segment

        'First move to a new section if the first row doesn't fit in what remains. 
        'Remark: Each row fit into what remains in the column restarts, thereby
        'allowing each height to be deposited in the same column.

        Dim requiredSpace As Int32 = displayElement.Padding.Top + displayElement.Padding.Bottom + _
            displayElement.Rows(0).Height + displayElement.Border.LineWidth * 2

        If requiredSpace > Me.m_currentSectionColumn.SoftSpaceRemaining Then

            If Me.m_currentSectionColumnIndex = 0 Then

                'The auto column processed is still page column 1. Add a page column to the
                'current page and increment the counter then finish building the segment
                'in the larger space
                Me.m_currentSectionColumnIndex = 1
                Me.m_currentSectionColumn = Me.m_currentSectionSegment.Columns(Me.m_currentSectionColumnIndex)

            Else

                'both page columns of the auto column have been processed and we are
                'out of space - Add a new segment and fix the space again - if needed
                Me.m_currentSectionSegment.Finish()
                Me.m_currentPage.IncrementVerticalPositioning(Me.m_currentSectionSegment.Height)
                Me.AddNewSectionSegment(displaySection, requiredSpace)
                Me.m_currentSectionColumnIndex = 0
                Me.m_currentSectionColumn = Me.m_currentSectionSegment.Columns(Me.m_currentSectionColumnIndex)
                ' the following must be repeated since a new section has been added
                If remainingContentHeight < Me.m_currentSectionColumn.MaxHeight * 2 Then _
                    Me.SetColumnSoftSpaceRemaining(remainingContentHeight)
            End If
        End If
        Dim elementSegment As New PageElementSegment(Me.m_currentSectionColumn, displayElement)
        Me.m_currentSectionColumn.ElementSegments.Add(elementSegment)
        Return elementSegment

    End Function

    ''' <summary>
    ''' Only Columns(0) of the current segment gets a soft limit. Integer division drops any odd
    ''' unit. For example, 601 gives 300, plus 50 makes 350, capped at the column's SpaceRemaining.
    ''' The extra 50 keeps column 0 at or just above half.
    ''' </summary>
    Private Sub SetColumnSoftSpaceRemaining(ByVal remainingContentHeight As Int32)

        'First determine what the average column height would be 
        'given the remainingContentHeight
        Dim averageColumnHeight As Int32 = remainingContentHeight \ 2

        'Set the soft space remaing to slightly more than the average column height
        'so that in the first two column, the first page column mostly full before
        'it continues at the top of the second page column
        'Remark: To be sure the the soft column height does not exceed the remaing column space
        'a conditional if is used.
        With Me.m_currentSectionSegment.Columns(0)
            If .SpaceRemaining > averageColumnHeight + 50 Then
                .SoftSpaceRemaining = averageColumnHeight + 50
            Else
                .SoftSpaceRemaining = .SpaceRemaining
            End If

        End With

    End Sub

    ''' <summary>
    ''' requiredSpace is content height only; the section's padding and borders are added here. A
    ''' value of 0 means only the frame must fit. At most one page is added, and the segment goes on
    ''' the new page even if it still does not fit there.
    ''' </summary>
    Private Sub AddNewSectionSegment(ByVal displaySection As DisplaySection, ByVal requiredSpace As Int32)

        'First determine if the a new page is necessary
        'Remark: When a new section is added, the height of the first
        'row plus padding and the border must fit

        'Vertical pagging is always performed on the object that overflows.
        requiredSpace += displaySection.Padding.Top + displaySection.Padding.Bottom + _
            displaySection.Border.LineWidth * 2

        If requiredSpace > Me.m_currentPage.SpaceRemaining Then
            AddNewPage()
        End If
        Dim sectionSegment As New PageSectionSegment(Me.m_currentPage, displaySection)
        Me.m_currentPage.SectionSegments.Add(sectionSegment)

        'Set the new section segment's index and bring it to the 
        'current section segment that elements can be added to itx
        sectionSegment.Index = Me.m_currentPage.SectionSegments.Count - 1
        Me.m_currentSectionSegment = sectionSegment

    End Sub

    ''' <summary>
    ''' The page number is Pages.Count + 1, computed before the Add, so numbering is 1-based. A
    ''' header with StartPage 2 is left off page 1 and attached from page 2 on.
    ''' </summary>
    Public Function AddNewPage() As Int32


        'To support a separate first page header the following split of start and restart
        'of headers and footers is convenient. Headers and footers are constructed each time 
        'a new page is build. Give them an exclusive, respective start and restart page number 
        'to begin their appearance. 

        Dim myPage As New Page(Me.PageInsideWidth, Me.PageInsideHeight, _
                               Me.PageInsideLeft, Me.PageInsideTop, _
                               Me.PageWidth, Me.PageHeight, _
                               Me.Pages.Count + 1)

        'Add the header and footer to the current page
        'Remark: Is the current page beyond it's configured start page for it header and footer
        'possibilities? If so add the header or footer. Else add an empty header or footer, i.e. nothing.

        If Me.MyHeader.StartPage <= Me.Pages.Count + 1 Then
            myPage.AddHeader(Me.MyHeader)
        Else
            myPage.AddHeader(Nothing)
        End If

        If Me.MyFooter.StartPage <= Me.Pages.Count + 1 Then
            myPage.AddFooter(Me.MyFooter)
        Else
            myPage.AddFooter(Nothing)
        End If

        'The inside height of a page is fix. The inside area filled can be varied to include
        'a footer or excluding a header. The page initially assumes but excludes a header
        'and footer from it's inside area
        myPage.SetInitialVerticalPositioning()

        Me.Pages.Add(myPage)

        'set the private page object to the newly added page
        'It will be the current page
        Me.m_currentPage = myPage

        Return myPage.Index

    End Function

    Public Sub ConstructHeader(ByVal headerProperties As MyHeaderProperties)
        Me.MyHeader.Build(Me.PageInsideLeft, Me.PageInsideTop, Me.PageInsideWidth, headerProperties)

    End Sub
    Public Sub ConstructFooter(ByVal footerProperties As MyFooterProperties)
        ' The footer is anchored at the bottom of the inside area, at the inside top plus the
        ' inside height.
        Me.MyFooter.Build(Me.PageInsideLeft, Me.PageInsideTop + Me.PageInsideHeight, _
                            Me.PageInsideWidth, footerProperties)
    End Sub

    ''' <summary>
    ''' After Close, Pages is empty, and the next AddNewPage numbers pages from 1 again. AddNewPage
    ''' must run before another section is added.
    ''' </summary>
    Public Sub Close()
        Me.Pages.Clear()
    End Sub

End Class
End Namespace
