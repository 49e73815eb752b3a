' Working replacement for the VisualHint Smart PropertyGrid library (no registry serves it), written
' from the program's own calls; it is not the original library. See README.md.
' This file: the grid control. It shows categories and rows bound by property name to live objects,
' draws their current values, edits them through one in-place control at a time and shows the
' selected row's comment in a pane at the bottom.
Imports System.ComponentModel
Imports System.Drawing.Design

Namespace VisualHint.SmartPropertyGrid

    Public Class PropertyGrid
        Inherits Control

        Public Enum ValueNotValidBehaviorModes
            IgnoreAndRestore
        End Enum

        Public Enum ToolTipModes
            InPlaceAndColumns
        End Enum

        ''' <summary>
        ''' Row ids the program passes to AppendProperty. Their values are the program's own row ids
        ''' of that kind (PropertyIdEnumeration): radio 3, check box 2, plain 1, up-down 4, and the
        ''' element's edit button 12, whose click opens the element's own editor.
        ''' </summary>
        Public Enum PropertyTypeEnumeration
            SingleValue = 3
            MultipleValues = 2
            Text = 1
            Numeric = 4
            FileList = 12
        End Enum

        ' Order of the child rows of a Font property, as FontConverter lists them.
        Private Shared ReadOnly FontChildNames As String() = {"Name", "Size", "Unit", "Bold", "GdiCharSet", "GdiVerticalFont", "Italic", "Strikeout", "Underline"}
        ' Width of one indentation level; the +/- glyph of a row sits in the level's slot.
        Private Const IndentWidth As Integer = 16

        Friend ReadOnly Roots As New List(Of [Property])
        Private ReadOnly _visibleRows As New List(Of [Property])
        Private ReadOnly _rowTops As New List(Of Integer)
        Private ReadOnly _scrollBar As New VScrollBar()
        Private ReadOnly _editor As InPlaceEditor
        Private ReadOnly _checkbox As New PropInPlaceCheckbox()
        Private ReadOnly _radio As New PropInPlaceRadioButton()
        Private ReadOnly _checkboxChoices As ChoiceEditor
        Private ReadOnly _radioChoices As ChoiceEditor
        Private _inPlace As Control
        Private _selected As [Property]
        Private _scrolling As Boolean
        ' Counts Clear calls, so a selection made while committing into a cleared grid is dropped.
        Private _generation As Integer

        Private _lazyLoading As Boolean
        Private _propertyVerticalMargin As Integer = 4
        Private _highlightedTextColor As Color = SystemColors.HighlightText
        Private _gridBackColor As Color = SystemColors.Window
        Private _gridForeColor As Color = SystemColors.WindowText
        Private _gridColor As Color = SystemColors.Control
        Private _selectedBackColor As Color = SystemColors.Highlight
        Private _selectedNotFocusedBackColor As Color = SystemColors.Control
        Private _valueNotValidBehaviorMode As ValueNotValidBehaviorModes = ValueNotValidBehaviorModes.IgnoreAndRestore
        Private _commentsVisibility As Boolean
        Private _commentsHeight As Integer = 60
        Private _toolTipMode As ToolTipModes

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            _editor = New InPlaceEditor(Me)
            _checkboxChoices = New ChoiceEditor(Me, _checkbox, False)
            _radioChoices = New ChoiceEditor(Me, _radio, True)
            For Each inPlace As Control In New Control() {_editor, _checkbox, _radio}
                inPlace.Visible = False
                Controls.Add(inPlace)
            Next
            _scrollBar.Visible = False
            AddHandler _scrollBar.ValueChanged, Sub(sender, e)
                                                    PlaceInPlaceControl()
                                                    Invalidate()
                                                End Sub
            Controls.Add(_scrollBar)
        End Sub

#Region " Appearance "

        ''' <summary>
        ''' Rows are always built when appended; kept for the callers.
        ''' </summary>
        Public Property LazyLoading() As Boolean
            Get
                Return _lazyLoading
            End Get
            Set(ByVal value As Boolean)
                _lazyLoading = value
            End Set
        End Property

        ''' <summary>
        ''' Space added to the font height to make one line of a row.
        ''' </summary>
        Public Property PropertyVerticalMargin() As Integer
            Get
                Return _propertyVerticalMargin
            End Get
            Set(ByVal value As Integer)
                _propertyVerticalMargin = value
                RowsChanged()
            End Set
        End Property

        ''' <summary>
        ''' Text colour of the selected row's label while the grid has the focus.
        ''' </summary>
        Public Property HighlightedTextColor() As Color
            Get
                Return _highlightedTextColor
            End Get
            Set(ByVal value As Color)
                _highlightedTextColor = value
                Invalidate()
            End Set
        End Property

        Public Property GridBackColor() As Color
            Get
                Return _gridBackColor
            End Get
            Set(ByVal value As Color)
                _gridBackColor = value
                Invalidate()
            End Set
        End Property

        Public Property GridForeColor() As Color
            Get
                Return _gridForeColor
            End Get
            Set(ByVal value As Color)
                _gridForeColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Colour of the category bands, the left margin and the lines.
        ''' </summary>
        Public Property GridColor() As Color
            Get
                Return _gridColor
            End Get
            Set(ByVal value As Color)
                _gridColor = value
                Invalidate()
            End Set
        End Property

        Public Property SelectedBackColor() As Color
            Get
                Return _selectedBackColor
            End Get
            Set(ByVal value As Color)
                _selectedBackColor = value
                Invalidate()
            End Set
        End Property

        Public Property SelectedNotFocusedBackColor() As Color
            Get
                Return _selectedNotFocusedBackColor
            End Get
            Set(ByVal value As Color)
                _selectedNotFocusedBackColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' An invalid value is always ignored and the previous one shown again.
        ''' </summary>
        Public Property ValueNotValidBehaviorMode() As ValueNotValidBehaviorModes
            Get
                Return _valueNotValidBehaviorMode
            End Get
            Set(ByVal value As ValueNotValidBehaviorModes)
                _valueNotValidBehaviorMode = value
            End Set
        End Property

        ''' <summary>
        ''' Shows the pane with the selected row's name and comment at the bottom.
        ''' </summary>
        Public Property CommentsVisibility() As Boolean
            Get
                Return _commentsVisibility
            End Get
            Set(ByVal value As Boolean)
                _commentsVisibility = value
                RowsChanged()
            End Set
        End Property

        Public Property CommentsHeight() As Integer
            Get
                Return _commentsHeight
            End Get
            Set(ByVal value As Integer)
                _commentsHeight = value
                RowsChanged()
            End Set
        End Property

        ''' <summary>
        ''' Kept for the callers; the grid shows no tooltips.
        ''' </summary>
        Public Property ToolTipMode() As ToolTipModes
            Get
                Return _toolTipMode
            End Get
            Set(ByVal value As ToolTipModes)
                _toolTipMode = value
            End Set
        End Property

#End Region

#Region " Filling "

        Public Function AppendRootCategory(ByVal id As Integer, ByVal label As String) As PropertyEnumerator
            Return AddRow(New [Property](Me, Nothing, id, label, True))
        End Function

        Public Function AppendSubCategory(ByVal parent As PropertyEnumerator, ByVal id As Integer, ByVal label As String) As PropertyEnumerator
            Return AddRow(New [Property](Me, parent.Property, id, label, True))
        End Function

        ''' <summary>
        ''' Appends a row bound to the public property propertyName of target. The property's own
        ''' attributes and the ones passed here (PropertyHideAttribute for a Font) set up the row. A
        ''' Font property gets child rows (Name, Size, Bold, ...) that edit a new Font.
        ''' </summary>
        Public Function AppendProperty(ByVal parent As PropertyEnumerator, ByVal id As Integer, ByVal label As String, ByVal target As Object, ByVal propertyName As String, ByVal comment As String, ByVal ParamArray attributes As Attribute()) As PropertyEnumerator
            Dim descriptor As PropertyDescriptor = TypeDescriptor.GetProperties(target)(propertyName)
            If descriptor Is Nothing Then
                Throw New ArgumentException(target.GetType().Name & " has no property " & propertyName & ".", "propertyName")
            End If
            Dim allAttributes As New List(Of Attribute)(descriptor.Attributes.Cast(Of Attribute)())
            allAttributes.AddRange(attributes)
            Dim row As New [Property](Me, parent.Property, id, label, False)
            row.Comment = comment
            If descriptor.PropertyType Is GetType(Font) Then
                row.BindValue(New PropertyValue(row, target, descriptor, allAttributes, Nothing, Nothing))
                AddFontChildren(row, allAttributes)
            Else
                row.BindValue(New PropertyValue(row, target, descriptor, allAttributes, Nothing, DisplayedValuesFor(allAttributes, Nothing)))
            End If
            Return AddRow(row)
        End Function

        Public Function AppendProperty(ByVal parent As PropertyEnumerator, ByVal id As Integer, ByVal label As String, ByVal target As Object, ByVal propertyName As String) As PropertyEnumerator
            Return AppendProperty(parent, id, label, target, propertyName, String.Empty)
        End Function

        ''' <summary>
        ''' The child rows of a Font row, less the hidden ones, with the feels, looks and displayed
        ''' values the Font property's attributes give them.
        ''' </summary>
        Private Sub AddFontChildren(ByVal fontRow As [Property], ByVal attributes As List(Of Attribute))
            Dim fontProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(Font))
            For Each name As String In FontChildNames
                If attributes.OfType(Of PropertyHideAttribute)().Any(Function(a) a.ChildName = name) Then Continue For
                Dim descriptor As PropertyDescriptor = fontProperties(name)
                Dim child As New [Property](Me, fontRow, 0, name, False)
                child.BindValue(New PropertyValue(child, Nothing, descriptor, descriptor.Attributes.Cast(Of Attribute)(), fontRow.Value, DisplayedValuesFor(attributes, name)))
                Dim feel As PropertyFeelAttribute = attributes.OfType(Of PropertyFeelAttribute)().FirstOrDefault(Function(a) a.ChildName = name)
                If feel IsNot Nothing Then child.Feel = GetRegisteredFeel(feel.FeelName)
                Dim look As PropertyLookAttribute = attributes.OfType(Of PropertyLookAttribute)().FirstOrDefault(Function(a) a.ChildName = name)
                If look IsNot Nothing Then child.Value.Look = CType(Activator.CreateInstance(look.LookType), PropertyLook)
                fontRow.ChildRows.Add(child)
            Next
        End Sub

        ''' <summary>
        ''' The displayed values for the row itself (childName Nothing) or for a Font child row. The
        ''' form ("Bold", "Yes", "No") also names a child: its first string.
        ''' </summary>
        Private Shared Function DisplayedValuesFor(ByVal attributes As List(Of Attribute), ByVal childName As String) As String()
            For Each displayed As PropertyValueDisplayedAsAttribute In attributes.OfType(Of PropertyValueDisplayedAsAttribute)()
                If childName Is Nothing Then
                    If displayed.ChildName Is Nothing Then Return displayed.DisplayedValues
                ElseIf displayed.ChildName = childName Then
                    Return displayed.DisplayedValues
                ElseIf displayed.ChildName Is Nothing AndAlso displayed.DisplayedValues.Length > 1 AndAlso displayed.DisplayedValues(0) = childName Then
                    Return displayed.DisplayedValues.Skip(1).ToArray()
                End If
            Next
            Return Nothing
        End Function

        Private Function AddRow(ByVal row As [Property]) As PropertyEnumerator
            If row.ParentRow Is Nothing Then
                Roots.Add(row)
            Else
                row.ParentRow.ChildRows.Add(row)
            End If
            RowsChanged()
            Return row.Enumerator()
        End Function

        ''' <summary>
        ''' The feel of that name, to assign to Property.Feel.
        ''' </summary>
        Public Function GetRegisteredFeel(ByVal name As String) As PropertyFeel
            Return New PropertyFeel(name)
        End Function

        ''' <summary>
        ''' Removes every row.
        ''' </summary>
        Public Sub Clear()
            HideInPlace(False)
            _selected = Nothing
            Roots.Clear()
            _generation += 1
            RowsChanged()
        End Sub

#End Region

#Region " Finding, enabling, expanding "

        ''' <summary>
        ''' An enumerator on the first top-level row, also when there is none.
        ''' </summary>
        Public ReadOnly Property FirstProperty() As PropertyEnumerator
            Get
                Return New PropertyEnumerator(Roots, 0)
            End Get
        End Property

        ''' <summary>
        ''' The first row, in display order, with that id; Nothing when there is none.
        ''' </summary>
        Public Function FindProperty(ByVal id As Integer) As PropertyEnumerator
            Dim row As [Property] = AllRows(Roots).FirstOrDefault(Function(r) r.Id = id)
            If row Is Nothing Then Return Nothing
            Return row.Enumerator()
        End Function

        ''' <summary>
        ''' A disabled row, and every row under it, is greyed out and cannot be edited.
        ''' </summary>
        Public Sub EnableProperty(ByVal propEnum As PropertyEnumerator, ByVal enable As Boolean)
            propEnum.Property.Enabled = enable
            If _selected IsNot Nothing Then
                If _inPlace IsNot Nothing AndAlso Not _selected.IsEnabled Then
                    HideInPlace(False)
                ElseIf _inPlace Is Nothing AndAlso _selected.IsEnabled Then
                    ShowInPlace()
                End If
            End If
            Invalidate()
        End Sub

        Public Sub ExpandProperty(ByVal propEnum As PropertyEnumerator, ByVal expand As Boolean)
            SetExpanded(propEnum.Property, expand)
        End Sub

        ''' <summary>
        ''' Expands or collapses every row that has child rows.
        ''' </summary>
        Public Sub ExpandAllProperties(ByVal expand As Boolean)
            For Each row As [Property] In AllRows(Roots).Where(Function(r) r.ChildRows.Count > 0).ToList()
                SetExpanded(row, expand)
            Next
        End Sub

        ''' <summary>
        ''' Changes the row's expansion and raises OnPropertyExpanded. Collapsing the row above the
        ''' selected one selects the collapsed row.
        ''' </summary>
        Private Sub SetExpanded(ByVal row As [Property], ByVal expand As Boolean)
            If row.ExpandedState = expand Then Return
            If Not expand AndAlso _selected IsNot Nothing AndAlso _selected.IsBelow(row) Then SelectRow(row)
            row.ExpandedState = expand
            RowsChanged()
            OnPropertyExpanded(New PropertyExpandedEventArgs(row.Enumerator()))
        End Sub

        Private Shared Iterator Function AllRows(ByVal rows As List(Of [Property])) As IEnumerable(Of [Property])
            For Each row As [Property] In rows
                Yield row
                For Each child As [Property] In AllRows(row.ChildRows)
                    Yield child
                Next
            Next
        End Function

        Private Shared Iterator Function ShownRows(ByVal rows As List(Of [Property])) As IEnumerable(Of [Property])
            For Each row As [Property] In rows
                Yield row
                If row.ExpandedState Then
                    For Each child As [Property] In ShownRows(row.ChildRows)
                        Yield child
                    Next
                End If
            Next
        End Function

#End Region

#Region " Selection and editing "

        ''' <summary>
        ''' The selected row, or Nothing. Selecting another row (or Nothing) first commits what was
        ''' typed or clicked in the row being left.
        ''' </summary>
        Public Property SelectedPropertyEnumerator() As PropertyEnumerator
            Get
                If _selected Is Nothing Then Return Nothing
                Return _selected.Enumerator()
            End Get
            Set(ByVal value As PropertyEnumerator)
                SelectRow(If(value Is Nothing, Nothing, value.Property))
            End Set
        End Property

        Private Sub SelectRow(ByVal row As [Property])
            If row Is _selected Then Return
            Dim generation As Integer = _generation
            HideInPlace(True)
            If generation <> _generation Then row = Nothing
            _selected = row
            If row IsNot Nothing Then
                EnsureVisible(row)
                OnPropertySelected(New PropertySelectedEventArgs(row.Enumerator()))
                If _selected Is row Then ShowInPlace()
            End If
            Invalidate()
        End Sub

        Friend Sub MoveSelection(ByVal delta As Integer)
            Dim index As Integer = _visibleRows.IndexOf(_selected) + delta
            If index >= 0 AndAlso index < _visibleRows.Count Then SelectRow(_visibleRows(index))
        End Sub

        ''' <summary>
        ''' Shows the in-place control of the selected row, unless it is a category or disabled.
        ''' </summary>
        Private Sub ShowInPlace()
            Dim row As [Property] = _selected
            If row Is Nothing OrElse row.IsCategory OrElse Not row.IsEnabled Then Return
            ' Each row starts as a new in-place control would; OnInPlaceCtrlVisible may set it.
            _checkbox.RealtimeChange = False
            _radio.RealtimeChange = False
            Select Case row.Value.FeelName()
                Case "checkbox"
                    _checkboxChoices.Bind(row)
                    _inPlace = _checkbox
                Case "radiobutton"
                    _radioChoices.Bind(row)
                    _inPlace = _radio
                Case Else
                    _editor.Bind(row)
                    _inPlace = _editor
            End Select
            PlaceInPlaceControl()
            OnInPlaceCtrlVisible(New InPlaceCtrlVisibleEventArgs(row.Enumerator(), _inPlace))
        End Sub

        ''' <summary>
        ''' Hides the in-place control; with commit, what it holds is set first.
        ''' </summary>
        Private Sub HideInPlace(ByVal commit As Boolean)
            Dim inPlace As Control = _inPlace
            If inPlace Is Nothing Then Return
            _inPlace = Nothing
            If inPlace Is _editor Then
                If commit Then _editor.CommitPending()
                _editor.Unbind()
            Else
                Dim choices As ChoiceEditor = If(inPlace Is _checkbox, _checkboxChoices, _radioChoices)
                If commit Then choices.CommitPending()
                choices.Unbind()
            End If
            If inPlace.ContainsFocus Then Focus()
            inPlace.Visible = False
        End Sub

        Private Sub PlaceInPlaceControl()
            If _inPlace Is Nothing Then Return
            Dim cell As Rectangle = ValueCellBounds(_selected)
            Dim inView As Boolean = Not cell.IsEmpty AndAlso cell.Top >= 0 AndAlso cell.Bottom <= RowsArea.Bottom
            If inView Then _inPlace.Bounds = cell
            _inPlace.Visible = inView
        End Sub

        Friend Sub RaisePropertyChanged(ByVal row As [Property])
            OnPropertyChanged(New PropertyChangedEventArgs(row.Enumerator()))
            Invalidate()
        End Sub

        Friend Sub RaiseButtonClicked(ByVal row As [Property])
            OnPropertyButtonClicked(New PropertyButtonClickedEventArgs(row.Enumerator()))
        End Sub

        ''' <summary>
        ''' The new text after an up/down click: as OnPropertyUpDown leaves it, or, left unchanged, the
        ''' number one step up or down.
        ''' </summary>
        Friend Function RaiseUpDown(ByVal row As [Property], ByVal up As Boolean, ByVal text As String) As String
            Dim e As New PropertyUpDownEventArgs(row.Enumerator(), If(up, PropertyUpDownEventArgs.UpDownButtons.Up, PropertyUpDownEventArgs.UpDownButtons.Down), text)
            OnPropertyUpDown(e)
            Dim number As Decimal
            If e.Value = text AndAlso Decimal.TryParse(text, number) Then
                Return (number + If(up, 1D, -1D)).ToString()
            End If
            Return e.Value
        End Function

        ''' <summary>
        ''' Runs the row's UITypeEditor (drop-down or dialog) and commits what it returns.
        ''' </summary>
        Friend Sub RunEditor(ByVal row As [Property])
            Dim value As PropertyValue = row.Value
            value.Commit(value.GetEditor().EditValue(value.Context, value.Context, value.GetValue()))
        End Sub

        ''' <summary>
        ''' Repaints with the current values of the objects, the in-place control included.
        ''' </summary>
        Public Overrides Sub Refresh()
            If _inPlace Is _editor Then _editor.Reload()
            MyBase.Refresh()
        End Sub

        Protected Overridable Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        End Sub

        Protected Overridable Sub OnPropertyButtonClicked(ByVal e As PropertyButtonClickedEventArgs)
        End Sub

        Protected Overridable Sub OnPropertySelected(ByVal e As PropertySelectedEventArgs)
        End Sub

        Protected Overridable Sub OnInPlaceCtrlVisible(ByVal e As InPlaceCtrlVisibleEventArgs)
        End Sub

        Protected Overridable Sub OnPropertyExpanded(ByVal e As PropertyExpandedEventArgs)
        End Sub

        Protected Overridable Sub OnPropertyUpDown(ByVal e As PropertyUpDownEventArgs)
        End Sub

#End Region

#Region " Layout "

        Friend ReadOnly Property LineHeight() As Integer
            Get
                Return Font.Height + _propertyVerticalMargin
            End Get
        End Property

        Private Function RowHeight(ByVal row As [Property]) As Integer
            Return LineHeight * Math.Max(1, row.HeightMultiplier)
        End Function

        Private ReadOnly Property CommentsArea() As Rectangle
            Get
                Dim height As Integer = If(_commentsVisibility, Math.Min(_commentsHeight, ClientSize.Height), 0)
                Return New Rectangle(0, ClientSize.Height - height, ClientSize.Width, height)
            End Get
        End Property

        Private ReadOnly Property RowsArea() As Rectangle
            Get
                Return New Rectangle(0, 0, ClientSize.Width - If(_scrolling, _scrollBar.Width, 0), CommentsArea.Top)
            End Get
        End Property

        Private ReadOnly Property LabelWidth() As Integer
            Get
                Return RowsArea.Width \ 2
            End Get
        End Property

        Private ReadOnly Property ScrollOffset() As Integer
            Get
                Return If(_scrolling, _scrollBar.Value, 0)
            End Get
        End Property

        ''' <summary>
        ''' Recomputes the shown rows, their positions and the scroll bar after rows, expansion or
        ''' size changed.
        ''' </summary>
        Friend Sub RowsChanged()
            _visibleRows.Clear()
            _rowTops.Clear()
            Dim total As Integer = 0
            For Each row As [Property] In ShownRows(Roots)
                _visibleRows.Add(row)
                _rowTops.Add(total)
                total += RowHeight(row)
            Next
            Dim areaHeight As Integer = CommentsArea.Top
            _scrolling = total > areaHeight AndAlso areaHeight > 0
            If _scrolling Then
                _scrollBar.SetBounds(ClientSize.Width - _scrollBar.Width, 0, _scrollBar.Width, areaHeight)
                _scrollBar.LargeChange = areaHeight
                _scrollBar.SmallChange = LineHeight
                _scrollBar.Maximum = total - 1
                If _scrollBar.Value > total - areaHeight Then _scrollBar.Value = total - areaHeight
            End If
            _scrollBar.Visible = _scrolling
            PlaceInPlaceControl()
            Invalidate()
        End Sub

        Private Sub ScrollTo(ByVal offset As Integer)
            If Not _scrolling Then Return
            _scrollBar.Value = Math.Max(0, Math.Min(offset, _scrollBar.Maximum - _scrollBar.LargeChange + 1))
        End Sub

        Private Sub EnsureVisible(ByVal row As [Property])
            Dim index As Integer = _visibleRows.IndexOf(row)
            If index < 0 Then Return
            Dim top As Integer = _rowTops(index)
            Dim bottom As Integer = top + RowHeight(row)
            If top < ScrollOffset Then
                ScrollTo(top)
            ElseIf bottom > ScrollOffset + RowsArea.Height Then
                ScrollTo(bottom - RowsArea.Height)
            End If
        End Sub

        ''' <summary>
        ''' Client bounds of the row's value cell; empty when the row is not shown.
        ''' </summary>
        Friend Function ValueCellBounds(ByVal row As [Property]) As Rectangle
            Dim index As Integer = _visibleRows.IndexOf(row)
            If index < 0 Then Return Rectangle.Empty
            Dim x As Integer = LabelWidth + 1
            Return New Rectangle(x, _rowTops(index) - ScrollOffset, Math.Max(1, RowsArea.Width - x), RowHeight(row) - 1)
        End Function

        Private Function RowIndexAt(ByVal point As Point) As Integer
            If Not RowsArea.Contains(point) Then Return -1
            Dim y As Integer = point.Y + ScrollOffset
            For i As Integer = 0 To _visibleRows.Count - 1
                If y >= _rowTops(i) AndAlso y < _rowTops(i) + RowHeight(_visibleRows(i)) Then Return i
            Next
            Return -1
        End Function

        Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
            MyBase.OnResize(e)
            RowsChanged()
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)
            MyBase.OnFontChanged(e)
            RowsChanged()
        End Sub

#End Region

#Region " Mouse and keyboard "

        ''' <summary>
        ''' A click on the +/- slot toggles the row; elsewhere it selects the row. A click in the value
        ''' cell also goes to the in-place control: it ticks a box or radio button, or starts typing.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim index As Integer = RowIndexAt(e.Location)
            If index < 0 Then Return
            Dim row As [Property] = _visibleRows(index)
            Dim glyphLeft As Integer = row.Level * IndentWidth
            If row.ChildRows.Count > 0 AndAlso e.X >= glyphLeft AndAlso e.X < glyphLeft + IndentWidth Then
                SetExpanded(row, Not row.ExpandedState)
                Return
            End If
            SelectRow(row)
            If _inPlace Is Nothing OrElse Not _inPlace.Visible OrElse Not _inPlace.Bounds.Contains(e.Location) Then Return
            If _inPlace Is _editor Then
                _editor.FocusEditor()
            Else
                Dim choices As ChoiceEditor = If(_inPlace Is _checkbox, _checkboxChoices, _radioChoices)
                choices.ClickAt(New Point(e.X - _inPlace.Left, e.Y - _inPlace.Top))
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim index As Integer = RowIndexAt(e.Location)
            If index >= 0 AndAlso _visibleRows(index).ChildRows.Count > 0 AndAlso e.X < LabelWidth Then
                SetExpanded(_visibleRows(index), Not _visibleRows(index).ExpandedState)
            End If
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            ScrollTo(ScrollOffset - Math.Sign(e.Delta) * 3 * LineHeight)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>
        ''' Up and Down move the selection; Left and Right collapse and expand the selected row.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            Select Case e.KeyCode
                Case Keys.Up
                    MoveSelection(-1)
                Case Keys.Down
                    MoveSelection(1)
                Case Keys.Left, Keys.Right
                    If _selected IsNot Nothing AndAlso _selected.ChildRows.Count > 0 Then SetExpanded(_selected, e.KeyCode = Keys.Right)
            End Select
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
            MyBase.OnEnter(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
            MyBase.OnLeave(e)
            Invalidate()
        End Sub

#End Region

#Region " Painting "

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim area As Rectangle = RowsArea
            Using back As New SolidBrush(_gridBackColor)
                g.FillRectangle(back, area)
            End Using
            g.SetClip(area)
            For i As Integer = 0 To _visibleRows.Count - 1
                Dim row As [Property] = _visibleRows(i)
                Dim bounds As New Rectangle(0, _rowTops(i) - ScrollOffset, area.Width, RowHeight(row))
                If bounds.Bottom < 0 Then Continue For
                If bounds.Top > area.Bottom Then Exit For
                PaintRow(g, row, bounds)
            Next
            g.ResetClip()
            If _commentsVisibility Then PaintComments(g)
        End Sub

        Private Sub PaintRow(ByVal g As Graphics, ByVal row As [Property], ByVal bounds As Rectangle)
            Dim labelLeft As Integer = (row.Level + 1) * IndentWidth
            Dim labelRight As Integer = If(row.IsCategory, bounds.Right, LabelWidth)
            Dim labelBounds As New Rectangle(labelLeft, bounds.Y, Math.Max(0, labelRight - labelLeft), LineHeight)
            Dim textColor As Color = If(row.IsEnabled, _gridForeColor, SystemColors.GrayText)
            Using band As New SolidBrush(_gridColor), line As New Pen(_gridColor)
                If row.IsCategory Then
                    g.FillRectangle(band, bounds)
                Else
                    g.FillRectangle(band, 0, bounds.Y, labelLeft, bounds.Height)
                    g.DrawLine(line, LabelWidth, bounds.Y, LabelWidth, bounds.Bottom)
                    g.DrawLine(line, labelLeft, bounds.Bottom - 1, bounds.Right, bounds.Bottom - 1)
                End If
            End Using
            If row Is _selected Then
                Using selected As New SolidBrush(If(ContainsFocus, _selectedBackColor, _selectedNotFocusedBackColor))
                    g.FillRectangle(selected, labelBounds.X, bounds.Y, labelBounds.Width, bounds.Height - 1)
                End Using
                If ContainsFocus Then textColor = _highlightedTextColor
            End If
            If row.ChildRows.Count > 0 Then PaintGlyph(g, row, bounds)
            Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.SingleLine
            If row.IsCategory Then
                Using bold As New Font(Font, FontStyle.Bold)
                    TextRenderer.DrawText(g, row.DisplayName, bold, labelBounds, textColor, flags)
                End Using
            Else
                TextRenderer.DrawText(g, row.DisplayName, Font, labelBounds, textColor, flags)
                PaintValue(g, row)
            End If
        End Sub

        Private Sub PaintGlyph(ByVal g As Graphics, ByVal row As [Property], ByVal bounds As Rectangle)
            Dim box As New Rectangle(row.Level * IndentWidth + 4, bounds.Y + (LineHeight - 9) \ 2, 8, 8)
            Using back As New SolidBrush(_gridBackColor)
                g.FillRectangle(back, box)
            End Using
            g.DrawRectangle(SystemPens.ControlDark, box)
            Dim middle As Integer = box.Y + 4
            g.DrawLine(SystemPens.ControlText, box.X + 2, middle, box.Right - 2, middle)
            If Not row.ExpandedState Then g.DrawLine(SystemPens.ControlText, box.X + 4, box.Y + 2, box.X + 4, box.Bottom - 2)
        End Sub

        ''' <summary>
        ''' Draws the current value read from the object: check boxes or radio buttons for those
        ''' looks, else the editor's swatch (colours) and the value's text.
        ''' </summary>
        Private Sub PaintValue(ByVal g As Graphics, ByVal row As [Property])
            If row Is _selected AndAlso _inPlace IsNot Nothing AndAlso _inPlace.Visible Then Return
            Dim cell As Rectangle = ValueCellBounds(row)
            Dim value As PropertyValue = row.Value
            If TypeOf value.Look Is PropertyCheckboxLook OrElse TypeOf value.Look Is PropertyRadioButtonLook Then
                ChoiceEditor.Paint(g, cell, Me, value, value.GetValue(), TypeOf value.Look Is PropertyRadioButtonLook, row.IsEnabled)
                Return
            End If
            Dim color As Color = If(Not row.IsEnabled, SystemColors.GrayText, If(value.ForeColor.IsEmpty, _gridForeColor, value.ForeColor))
            Dim textBounds As New Rectangle(cell.X + 3, cell.Y, Math.Max(0, cell.Width - 3), LineHeight)
            Dim editor As UITypeEditor = value.GetEditor()
            If editor IsNot Nothing AndAlso editor.GetPaintValueSupported(value.Context) Then
                Dim swatch As New Rectangle(textBounds.X, textBounds.Y + 4, 20, LineHeight - 9)
                editor.PaintValue(New PaintValueEventArgs(value.Context, value.GetValue(), g, swatch))
                g.DrawRectangle(SystemPens.WindowText, swatch)
                textBounds = New Rectangle(swatch.Right + 4, textBounds.Y, Math.Max(0, cell.Right - swatch.Right - 4), textBounds.Height)
            End If
            Dim text As String = value.GetDisplayString()
            Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.SingleLine
            If TypeOf value.Look Is PropertyFontNameLook Then
                Using nameFont As New Font(text, Font.Size)
                    TextRenderer.DrawText(g, text, nameFont, textBounds, color, flags)
                End Using
            Else
                TextRenderer.DrawText(g, text, Font, textBounds, color, flags)
            End If
        End Sub

        ''' <summary>
        ''' The comments pane: the selected row's name in bold over its comment.
        ''' </summary>
        Private Sub PaintComments(ByVal g As Graphics)
            Dim area As Rectangle = CommentsArea
            g.FillRectangle(SystemBrushes.Control, area)
            Dim box As New Rectangle(area.X + 1, area.Y + 3, Math.Max(0, area.Width - 3), Math.Max(0, area.Height - 5))
            Using back As New SolidBrush(_gridBackColor), line As New Pen(_gridColor)
                g.FillRectangle(back, box)
                g.DrawRectangle(line, box)
            End Using
            If _selected Is Nothing Then Return
            Dim text As Rectangle = Rectangle.Inflate(box, -4, -4)
            Using bold As New Font(Font, FontStyle.Bold)
                TextRenderer.DrawText(g, _selected.DisplayName, bold, New Rectangle(text.X, text.Y, text.Width, bold.Height), _gridForeColor, TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis)
                Dim commentBounds As New Rectangle(text.X, text.Y + bold.Height + 4, text.Width, Math.Max(0, text.Height - bold.Height - 4))
                TextRenderer.DrawText(g, _selected.Comment, Font, commentBounds, _gridForeColor, TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.EndEllipsis)
            End Using
        End Sub

#End Region

    End Class

End Namespace
