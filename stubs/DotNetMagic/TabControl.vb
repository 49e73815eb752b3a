' Replacement for the Crownwood.DotNetMagic library, written for this program from its callers
' (Workspace.vb, Workspace.Designer.vb, Workspace.ButtonStatesZoomAndNavigation.vb): the document tab control TabDocuments,
' its pages and their collection.
Imports System.Collections.ObjectModel
Imports Crownwood.DotNetMagic.Common

Namespace Crownwood.DotNetMagic.Controls

    ''' <summary>
    ''' One tab of a TabControl. Title is the text on the tab; the control given to the constructor
    ''' (a document's DocumentUI, or the start page) fills the page.
    ''' </summary>
    Public Class TabPage
        Inherits Panel

        Private _title As String

        Public Sub New(ByVal title As String, Optional ByVal control As Control = Nothing)
            _title = title
            If control IsNot Nothing Then
                control.Dock = DockStyle.Fill
                Me.Controls.Add(control)
            End If
        End Sub

        Public Property Title() As String
            Get
                Return _title
            End Get
            Set(ByVal value As String)
                _title = value
                ' The tab is as wide as its title, so the strip is laid out again.
                If TypeOf Parent Is TabControl Then Parent.PerformLayout()
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The pages of a TabControl in tab order. Adding a page puts it into the control, removing it
    ''' takes it out; the control keeps a page selected whenever there are any.
    ''' </summary>
    Public Class TabPageCollection
        Inherits Collection(Of TabPage)

        Private ReadOnly _owner As TabControl

        Friend Sub New(ByVal owner As TabControl)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TabPage)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            MyBase.InsertItem(index, item)
            _owner.PageAdded(item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim page As TabPage = Me(index)
            MyBase.RemoveItem(index)
            _owner.PageRemoved(page, index)
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As TabPage)
            RemoveItem(index)
            InsertItem(index, item)
        End Sub

        Protected Overrides Sub ClearItems()
            Do While Count > 0
                RemoveItem(Count - 1)
            Loop
        End Sub

    End Class

    ''' <summary>
    ''' A strip of tabs on top, one per page, with the selected page shown below it. A click on a
    ''' tab (left or right button) selects it before MouseClick is raised, so a context menu shown
    ''' from MouseClick acts on the tab under the mouse. With ShowClose a close button sits at the
    ''' right end of the strip; it raises ClosePressed and removes nothing itself, so the handler
    ''' closes the selected page's document and removes the page.
    ''' </summary>
    Public Class TabControl
        Inherits Control

        Private ReadOnly _tabPages As TabPageCollection
        Private _selectedTab As TabPage
        Private _multiline As Boolean
        Private _showClose As Boolean
        ' Laid out by OnLayout: one rectangle per page, in page order, and the close button.
        Private ReadOnly _tabRectangles As New List(Of Rectangle)
        Private _closeRectangle As Rectangle
        Private _stripHeight As Integer

        ''' <summary>
        ''' Raised whenever SelectedTab changes: by a click, by setting it, when the first page is
        ''' added, and when the selected page is removed (SelectedTab is then its neighbour, or
        ''' Nothing once no pages are left).
        ''' </summary>
        Public Event SelectionChanged As EventHandler

        ''' <summary>
        ''' Raised by a left click on the close button while a page is selected.
        ''' </summary>
        Public Event ClosePressed As EventHandler

        Public Sub New()
            _tabPages = New TabPageCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or _
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

#Region " Properties "

        Public ReadOnly Property TabPages() As TabPageCollection
            Get
                Return _tabPages
            End Get
        End Property

        ''' <summary>
        ''' Never Nothing while there are pages. Setting a page shows it; a new page is not selected
        ''' by adding it (except the first), so set SelectedTab after TabPages.Add to show it.
        ''' </summary>
        Public Property SelectedTab() As TabPage
            Get
                Return _selectedTab
            End Get
            Set(ByVal value As TabPage)
                If value Is Nothing OrElse Not _tabPages.Contains(value) Then
                    Throw New ArgumentException("The page is not in TabPages.", "value")
                End If
                ChangeSelection(value)
            End Set
        End Property

        ''' <summary>
        ''' The index of SelectedTab in TabPages, -1 when there are no pages.
        ''' </summary>
        Public Property SelectedIndex() As Integer
            Get
                Return _tabPages.IndexOf(_selectedTab)
            End Get
            Set(ByVal value As Integer)
                SelectedTab = _tabPages(value)
            End Set
        End Property

        ''' <summary>
        ''' True wraps the tabs onto more rows when they do not fit; False keeps one row.
        ''' </summary>
        Public Property Multiline() As Boolean
            Get
                Return _multiline
            End Get
            Set(ByVal value As Boolean)
                _multiline = value
                PerformLayout()
            End Set
        End Property

        Public Property ShowClose() As Boolean
            Get
                Return _showClose
            End Get
            Set(ByVal value As Boolean)
                _showClose = value
                PerformLayout()
            End Set
        End Property

        ' Appearance settings that Workspace.Designer.vb sets. This replacement has one look: the
        ' strip on top (PositionTop = True), no drop-down list of pages (ShowDropSelect = False),
        ' plain tab borders (the IDE and Office options), system colours for any Style. Every tab
        ' is as wide as its title, so no title is cut short and TextTips has nothing to show. They
        ' are kept so that the designer code runs.
        Public Property IDE2005TabJoined As Boolean
        Public Property IDEPixelArea As Boolean
        Public Property OfficeDockSides As Boolean
        Public Property PositionTop As Boolean = True
        Public Property ShowDropSelect As Boolean
        Public Property TextTips As Boolean
        Public Property Style As VisualStyle

#End Region

#Region " Pages and selection "

        Friend Sub PageAdded(ByVal page As TabPage)
            page.Visible = False
            Me.Controls.Add(page)
            If _selectedTab Is Nothing Then
                ChangeSelection(page)
            End If
            PerformLayout()
        End Sub

        Friend Sub PageRemoved(ByVal page As TabPage, ByVal index As Integer)
            Me.Controls.Remove(page)
            If page Is _selectedTab Then
                If _tabPages.Count = 0 Then
                    ChangeSelection(Nothing)
                Else
                    ChangeSelection(_tabPages(System.Math.Min(index, _tabPages.Count - 1)))
                End If
            End If
            PerformLayout()
        End Sub

        Private Sub ChangeSelection(ByVal page As TabPage)
            If page Is _selectedTab Then Exit Sub
            _selectedTab = page
            For Each tab As TabPage In _tabPages
                tab.Visible = (tab Is page)
            Next
            Invalidate()
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

#End Region

#Region " Layout, painting and mouse "

        Private ReadOnly Property RowHeight() As Integer
            Get
                Return Font.Height + 8
            End Get
        End Property

        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            Dim rowHeight As Integer = Me.RowHeight
            Dim right As Integer = Width - 2
            If _showClose Then right -= rowHeight

            _tabRectangles.Clear()
            Dim x As Integer = 2
            Dim y As Integer = 2
            For Each page As TabPage In _tabPages
                Dim tabWidth As Integer = TextRenderer.MeasureText(If(page.Title, String.Empty), Font).Width + 16
                If _multiline AndAlso x > 2 AndAlso x + tabWidth > right Then
                    x = 2
                    y += rowHeight
                End If
                _tabRectangles.Add(New Rectangle(x, y, tabWidth, rowHeight))
                x += tabWidth
            Next
            _stripHeight = y + rowHeight + 1

            If _showClose Then
                _closeRectangle = New Rectangle(Width - 2 - rowHeight, 2, rowHeight, rowHeight)
            Else
                _closeRectangle = Rectangle.Empty
            End If

            For Each page As TabPage In _tabPages
                page.SetBounds(0, _stripHeight, Width, System.Math.Max(0, Height - _stripHeight))
            Next
            MyBase.OnLayout(levent)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(SystemColors.Control)
            For i As Integer = 0 To System.Math.Min(_tabRectangles.Count, _tabPages.Count) - 1
                Dim page As TabPage = _tabPages(i)
                Dim bounds As Rectangle = _tabRectangles(i)
                If page Is _selectedTab Then
                    g.FillRectangle(SystemBrushes.Window, bounds)
                End If
                g.DrawRectangle(SystemPens.ControlDark, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
                TextRenderer.DrawText(g, page.Title, Font, bounds, SystemColors.ControlText, _
                    TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            Next
            g.DrawLine(SystemPens.ControlDark, 0, _stripHeight - 1, Width, _stripHeight - 1)

            If _showClose Then
                ' A cross, grey while there is no page to close.
                Dim color As Color = If(_selectedTab Is Nothing, SystemColors.GrayText, SystemColors.ControlText)
                Using pen As New Pen(color, 2)
                    Dim r As Rectangle = _closeRectangle
                    r.Inflate(-6, -6)
                    g.DrawLine(pen, r.Left, r.Top, r.Right, r.Bottom)
                    g.DrawLine(pen, r.Left, r.Bottom, r.Right, r.Top)
                End Using
            End If
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If e.Button = MouseButtons.Left OrElse e.Button = MouseButtons.Right Then
                For i As Integer = 0 To System.Math.Min(_tabRectangles.Count, _tabPages.Count) - 1
                    If _tabRectangles(i).Contains(e.Location) Then
                        ChangeSelection(_tabPages(i))
                        Exit For
                    End If
                Next
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            If _showClose AndAlso e.Button = MouseButtons.Left AndAlso _selectedTab IsNot Nothing AndAlso _
               _closeRectangle.Contains(e.Location) Then
                RaiseEvent ClosePressed(Me, EventArgs.Empty)
            End If
            MyBase.OnMouseClick(e)
        End Sub

#End Region

    End Class

End Namespace
