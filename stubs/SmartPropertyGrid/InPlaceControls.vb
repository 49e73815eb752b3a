' Working replacement for the VisualHint Smart PropertyGrid library (no registry serves it), written
' from the program's own calls; it is not the original library. See README.md.
' This file: the in-place controls shown over the value cell of the selected row - check boxes,
' radio buttons, and the editor made of a text box or list with up/down or "..." buttons.
Imports System.Drawing.Design

Namespace VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' In-place check boxes: one per flag of a Flags enum, or one for a Boolean.
    ''' </summary>
    Public Class PropInPlaceCheckbox
        Inherits Control

        Private _realtimeChange As Boolean

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.Selectable, True)
        End Sub

        ''' <summary>
        ''' True: each click is set on the object at once. False: the choice is set when the row is
        ''' left.
        ''' </summary>
        Public Property RealtimeChange() As Boolean
            Get
                Return _realtimeChange
            End Get
            Set(ByVal value As Boolean)
                _realtimeChange = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' In-place radio buttons, one per displayed value.
    ''' </summary>
    Public Class PropInPlaceRadioButton
        Inherits Control

        Private _realtimeChange As Boolean

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.Selectable, True)
        End Sub

        ''' <summary>
        ''' True: each click is set on the object at once. False: the choice is set when the row is
        ''' left.
        ''' </summary>
        Public Property RealtimeChange() As Boolean
            Get
                Return _realtimeChange
            End Get
            Set(ByVal value As Boolean)
                _realtimeChange = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Draws and operates a PropInPlaceCheckbox or PropInPlaceRadioButton for the bound row. Also
    ''' draws checkbox and radio-button looks of rows that are not selected.
    ''' </summary>
    Friend Class ChoiceEditor

        Private ReadOnly _grid As PropertyGrid
        Private ReadOnly _control As Control
        Private ReadOnly _radio As Boolean
        Private _row As [Property]
        Private _pending As Object
        Private _hasPending As Boolean

        Friend Sub New(ByVal grid As PropertyGrid, ByVal control As Control, ByVal radio As Boolean)
            _grid = grid
            _control = control
            _radio = radio
            AddHandler control.Paint, AddressOf OnControlPaint
            AddHandler control.MouseDown, Sub(sender, e) ClickAt(e.Location)
            AddHandler control.Leave, Sub(sender, e) CommitPending()
        End Sub

        Friend Sub Bind(ByVal row As [Property])
            _row = row
            _hasPending = False
            _control.Invalidate()
        End Sub

        Friend Sub Unbind()
            _row = Nothing
            _hasPending = False
        End Sub

        Private ReadOnly Property RealtimeChange() As Boolean
            Get
                If TypeOf _control Is PropInPlaceCheckbox Then Return CType(_control, PropInPlaceCheckbox).RealtimeChange
                Return CType(_control, PropInPlaceRadioButton).RealtimeChange
            End Get
        End Property

        ''' <summary>
        ''' A click on line n ticks choice n (radio), toggles flag n (check boxes) or toggles the
        ''' Boolean (its single box).
        ''' </summary>
        Friend Sub ClickAt(ByVal point As Point)
            If _row Is Nothing Then Return
            _control.Focus()
            Dim value As PropertyValue = _row.Value
            Dim current As Object = If(_hasPending, _pending, value.GetValue())
            Dim index As Integer = point.Y \ _grid.LineHeight
            Dim choices As Object() = value.GetChoiceValues()
            If Not _radio AndAlso value.Descriptor.PropertyType Is GetType(Boolean) Then
                If index <> 0 Then Return
                _pending = Not CBool(current)
            ElseIf index < choices.Length Then
                _pending = If(_radio, choices(index), value.ToggleFlag(current, choices(index)))
            Else
                Return
            End If
            _hasPending = True
            _control.Invalidate()
            If RealtimeChange Then CommitPending()
        End Sub

        ''' <summary>
        ''' Sets the clicked choice on the object. A refused one is dropped and the value shown again.
        ''' </summary>
        Friend Sub CommitPending()
            If _row Is Nothing OrElse Not _hasPending Then Return
            _hasPending = False
            _row.Value.Commit(_pending)
            _control.Invalidate()
        End Sub

        Private Sub OnControlPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Using back As New SolidBrush(_grid.GridBackColor)
                e.Graphics.FillRectangle(back, _control.ClientRectangle)
            End Using
            If _row Is Nothing Then Return
            Dim current As Object = If(_hasPending, _pending, _row.Value.GetValue())
            Paint(e.Graphics, _control.ClientRectangle, _grid, _row.Value, current, _radio, True)
        End Sub

        ''' <summary>
        ''' Draws one box or radio button with its caption per line of bounds.
        ''' </summary>
        Friend Shared Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal grid As PropertyGrid, ByVal value As PropertyValue, ByVal current As Object, ByVal radio As Boolean, ByVal enabled As Boolean)
            Dim captions As String() = value.GetDisplayedValues()
            Dim choices As Object() = value.GetChoiceValues()
            Dim lines As Integer = captions.Length
            If Not radio AndAlso value.Descriptor.PropertyType Is GetType(Boolean) Then lines = 1
            Dim color As Color = If(Not enabled, SystemColors.GrayText, If(value.ForeColor.IsEmpty, grid.GridForeColor, value.ForeColor))
            Dim lineHeight As Integer = grid.LineHeight
            For i As Integer = 0 To lines - 1
                Dim isChecked As Boolean
                If lines = 1 AndAlso Not radio AndAlso value.Descriptor.PropertyType Is GetType(Boolean) Then
                    isChecked = CBool(current)
                ElseIf radio Then
                    isChecked = Object.Equals(current, choices(i))
                Else
                    isChecked = PropertyValue.HasFlag(current, choices(i))
                End If
                Dim state As ButtonState = ButtonState.Flat
                If isChecked Then state = state Or ButtonState.Checked
                If Not enabled Then state = state Or ButtonState.Inactive
                Dim top As Integer = bounds.Y + i * lineHeight
                Dim box As New Rectangle(bounds.X + 3, top + (lineHeight - 13) \ 2, 13, 13)
                If radio Then
                    System.Windows.Forms.ControlPaint.DrawRadioButton(g, box, state)
                Else
                    System.Windows.Forms.ControlPaint.DrawCheckBox(g, box, state)
                End If
                Dim textBounds As New Rectangle(box.Right + 4, top, Math.Max(0, bounds.Right - box.Right - 4), lineHeight)
                TextRenderer.DrawText(g, captions(i), grid.Font, textBounds, color, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Up and down arrow buttons beside the text of an "editupdown" row.
    ''' </summary>
    Friend Class SpinButtons
        Inherits Control

        Friend Event Spin(ByVal up As Boolean)

        Friend Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            SetStyle(ControlStyles.Selectable, False)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim half As Integer = Height \ 2
            System.Windows.Forms.ControlPaint.DrawScrollButton(e.Graphics, New Rectangle(0, 0, Width, half), ScrollButton.Up, ButtonState.Normal)
            System.Windows.Forms.ControlPaint.DrawScrollButton(e.Graphics, New Rectangle(0, half, Width, Height - half), ScrollButton.Down, ButtonState.Normal)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            RaiseEvent Spin(e.Y < Height \ 2)
        End Sub

    End Class

    ''' <summary>
    ''' The in-place editor of text, list, up/down, "editbutton" and UITypeEditor rows. Typed text
    ''' is committed on Enter, when focus leaves, or when the grid leaves the row; Escape restores
    ''' the current value. A refused value is dropped and the current one shown again.
    ''' </summary>
    Friend Class InPlaceEditor
        Inherits Control

        Private ReadOnly _grid As PropertyGrid
        Private ReadOnly _text As New TextBox()
        Private ReadOnly _list As New ComboBox()
        Private ReadOnly _button As New Button()
        Private ReadOnly _spin As New SpinButtons()
        Private _row As [Property]
        Private _feel As String
        Private _isList As Boolean
        Private _hasButton As Boolean
        Private _hasSpin As Boolean
        Private _shownText As String = String.Empty

        Friend Sub New(ByVal grid As PropertyGrid)
            _grid = grid
            _text.BorderStyle = BorderStyle.None
            _button.TabStop = False
            AddHandler _text.KeyDown, AddressOf EditKeyDown
            AddHandler _text.Leave, Sub(sender, e) CommitPending()
            AddHandler _list.KeyDown, AddressOf EditKeyDown
            AddHandler _list.Leave, Sub(sender, e) CommitPending()
            AddHandler _list.SelectionChangeCommitted, Sub(sender, e) ListChosen()
            AddHandler _button.Click, Sub(sender, e) ButtonClicked()
            AddHandler _spin.Spin, AddressOf Spin
            Controls.AddRange(New Control() {_text, _list, _button, _spin})
        End Sub

        ''' <summary>
        ''' Sets the editor up for row: "list" is a drop-down list of the displayed values, "editlist"
        ''' an editable one (installed font names, sorted, for a font-name look), "editupdown" adds arrow
        ''' buttons, "editbutton" and "editor" a button; anything else is a text box.
        ''' </summary>
        Friend Sub Bind(ByVal row As [Property])
            _row = row
            Dim value As PropertyValue = row.Value
            _feel = value.FeelName()
            _isList = _feel = "list" OrElse _feel = "editlist"
            _hasSpin = _feel = "editupdown"
            _hasButton = _feel = "editbutton" OrElse _feel = "editor"
            _text.Visible = Not _isList
            _list.Visible = _isList
            _spin.Visible = _hasSpin
            _button.Visible = _hasButton
            If _feel = "editor" Then
                _button.Text = If(value.GetEditor().GetEditStyle(value.Context) = UITypeEditorEditStyle.DropDown, ChrW(&H25BC), "...")
            Else
                _button.Text = "..."
            End If
            If _isList Then
                _list.DropDownStyle = If(_feel = "list", ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
                _list.Items.Clear()
                If _feel = "editlist" AndAlso TypeOf value.Look Is PropertyFontNameLook Then
                    _list.Items.AddRange(FontFamily.Families.Select(Function(f) f.Name).OrderBy(Function(n) n).ToArray())
                Else
                    _list.Items.AddRange(value.GetDisplayedValues())
                End If
            End If
            _text.ReadOnly = Not value.CanEditText()
            BackColor = _grid.GridBackColor
            _text.BackColor = _grid.GridBackColor
            _text.ForeColor = If(value.ForeColor.IsEmpty, _grid.GridForeColor, value.ForeColor)
            Reload()
            PerformLayout()
        End Sub

        Friend Sub Unbind()
            _row = Nothing
        End Sub

        ''' <summary>
        ''' Shows the current value of the bound row.
        ''' </summary>
        Friend Sub Reload()
            If _row Is Nothing Then Return
            _shownText = _row.Value.GetDisplayString()
            If _list.DropDownStyle = ComboBoxStyle.DropDownList AndAlso _isList Then
                _list.SelectedIndex = _list.Items.IndexOf(_shownText)
            ElseIf _isList Then
                _list.Text = _shownText
            Else
                _text.Text = _shownText
            End If
        End Sub

        Friend Sub FocusEditor()
            If _isList Then
                _list.Focus()
            Else
                _text.Focus()
                _text.SelectAll()
            End If
        End Sub

        Private Function CurrentText() As String
            Return If(_isList, _list.Text, _text.Text)
        End Function

        ''' <summary>
        ''' Commits the text if it was changed since the value was shown. A "list" commits only
        ''' when an item is chosen.
        ''' </summary>
        Friend Sub CommitPending()
            If _row Is Nothing OrElse _feel = "list" OrElse CurrentText() = _shownText Then Return
            Commit(CurrentText())
        End Sub

        Private Sub Commit(ByVal text As String)
            Dim row As [Property] = _row
            row.Value.CommitText(text)
            ' Refused or accepted, the editor then shows what the object holds, unless the change
            ' rebuilt the grid.
            If _row Is row Then Reload()
        End Sub

        Private Sub ListChosen()
            If _row IsNot Nothing AndAlso _list.SelectedIndex >= 0 Then Commit(CStr(_list.SelectedItem))
        End Sub

        Private Sub EditKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If _row Is Nothing Then Return
            Select Case e.KeyCode
                Case Keys.Enter
                    Commit(CurrentText())
                    e.SuppressKeyPress = True
                Case Keys.Escape
                    Reload()
                    e.SuppressKeyPress = True
                Case Keys.Up, Keys.Down
                    If _hasSpin Then
                        Spin(e.KeyCode = Keys.Up)
                        e.Handled = True
                    ElseIf sender Is _text Then
                        _grid.MoveSelection(If(e.KeyCode = Keys.Up, -1, 1))
                        e.Handled = True
                    End If
            End Select
        End Sub

        Private Sub Spin(ByVal up As Boolean)
            If _row Is Nothing OrElse _text.ReadOnly Then Return
            Commit(_grid.RaiseUpDown(_row, up, CurrentText()))
        End Sub

        ''' <summary>
        ''' "editbutton": raises the button-clicked event only. A UITypeEditor row runs its editor.
        ''' </summary>
        Private Sub ButtonClicked()
            If _row Is Nothing Then Return
            Dim row As [Property] = _row
            If _feel = "editbutton" Then
                _grid.RaiseButtonClicked(row)
            Else
                _grid.RunEditor(row)
            End If
            If _row Is row Then Reload()
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim right As Integer = Width
            If _hasButton Then
                _button.SetBounds(right - Height, 0, Height, Height)
                right -= Height
            End If
            If _hasSpin Then
                _spin.SetBounds(right - 14, 0, 14, Height)
                right -= 14
            End If
            Dim editor As Control = If(_isList, CType(_list, Control), _text)
            editor.SetBounds(2, Math.Max(0, (Height - editor.Height) \ 2), Math.Max(0, right - 3), editor.Height)
        End Sub

    End Class

End Namespace
