' Working replacement for the VisualHint Smart PropertyGrid library (no registry serves it), written
' from the program's own calls; it is not the original library. See README.md.
' This file: what converters and UITypeEditors get from the grid - the context of the value and the
' editor service that shows a drop-down under the cell or a modal dialog.
Imports System.ComponentModel
Imports System.Windows.Forms.Design

Namespace VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' Context (the bound object and its PropertyDescriptor), service provider and editor service of
    ''' one row's value.
    ''' </summary>
    Friend Class EditorService
        Implements ITypeDescriptorContext, IWindowsFormsEditorService

        Private ReadOnly _value As PropertyValue
        Private _dropDown As Form

        Friend Sub New(ByVal value As PropertyValue)
            _value = value
        End Sub

        Public ReadOnly Property Container() As IContainer Implements ITypeDescriptorContext.Container
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Instance() As Object Implements ITypeDescriptorContext.Instance
            Get
                Return _value.Instance()
            End Get
        End Property

        Public ReadOnly Property PropertyDescriptor() As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                Return _value.Descriptor
            End Get
        End Property

        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function

        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            If serviceType Is GetType(IWindowsFormsEditorService) OrElse serviceType Is GetType(ITypeDescriptorContext) Then Return Me
            Return Nothing
        End Function

        ''' <summary>
        ''' Shows control under the value cell and returns only when CloseDropDown is called or the
        ''' user clicks elsewhere.
        ''' </summary>
        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
            Dim grid As PropertyGrid = _value.Row.Grid
            Dim cell As Rectangle = grid.RectangleToScreen(grid.ValueCellBounds(_value.Row))
            Using host As New Form()
                host.FormBorderStyle = FormBorderStyle.None
                host.ShowInTaskbar = False
                host.StartPosition = FormStartPosition.Manual
                control.Location = Point.Empty
                host.ClientSize = control.Size
                host.Controls.Add(control)
                Dim screen As Rectangle = System.Windows.Forms.Screen.FromControl(grid).WorkingArea
                Dim x As Integer = Math.Max(screen.Left, Math.Min(cell.Right - host.Width, screen.Right - host.Width))
                Dim y As Integer = If(cell.Bottom + host.Height > screen.Bottom, cell.Top - host.Height, cell.Bottom)
                host.Location = New Point(x, y)
                AddHandler host.Deactivate, Sub(sender, e) host.Hide()
                _dropDown = host
                host.Show(grid.FindForm())
                control.Focus()
                Dim hadFocus As Boolean
                Do While host.Visible
                    Application.DoEvents()
                    ' Where Deactivate is not raised (Mono), focus leaving or a button held down
                    ' outside closes it.
                    If host.ContainsFocus Then hadFocus = True
                    If (hadFocus AndAlso Not host.ContainsFocus) OrElse (Control.MouseButtons <> MouseButtons.None AndAlso Not host.Bounds.Contains(Control.MousePosition)) Then host.Hide()
                    Threading.Thread.Sleep(10)
                Loop
                _dropDown = Nothing
                ' The editor reads its result from the control and disposes it itself.
                host.Controls.Remove(control)
            End Using
            grid.Focus()
        End Sub

        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
            If _dropDown IsNot Nothing Then _dropDown.Hide()
        End Sub

        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return dialog.ShowDialog(_value.Row.Grid.FindForm())
        End Function

    End Class

End Namespace
