Namespace Properties.Editors
''' <summary>
''' Drop-down editor that switches Active on PatternItem entries. Set EditorService and Items, then
''' call Setup before the control is shown.
''' </summary>
Public Class EditorPatternsControl

#Region "  New   "
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region "  Properties   "
    ' Holds the instance of the editor, which uses UITypeEditorEditStyle.DropDown to show its UI.
    Friend Property EditorService() As System.Windows.Forms.Design.IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(ByVal Value As System.Windows.Forms.Design.IWindowsFormsEditorService)
            _editorService = Value
        End Set
    End Property
    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService


    Friend Property Items() As MyCollections.TCollection(Of PatternItem)
        Get
            Return _items
        End Get
        Set(ByVal Value As MyCollections.TCollection(Of PatternItem))
            _items = Value
        End Set
    End Property
    Private _items As MyCollections.TCollection(Of PatternItem)

#End Region

    Public Sub Setup()
        ' Clear Existing
        Me.chklstPatterns.Items.Clear()

        ' Build up
        For Each itm As PatternItem In Me.Items
            ' List position must equal the position in Items, because the OK handler writes back
            ' by index.
            Me.chklstPatterns.Items.Add(itm.Value, itm.Active)
        Next
    End Sub

    ''' <summary>
    ''' Only this handler writes to Items.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Setup Value from List
        For i As Integer = 0 To Me.chklstPatterns.Items.Count - 1
            ' Items in the indeterminate state keep their previous Active value.
            If Me.chklstPatterns.GetItemCheckState(i) = CheckState.Checked Then
                Me.Items(i).Active = True
            ElseIf Me.chklstPatterns.GetItemCheckState(i) = CheckState.Unchecked Then
                Me.Items(i).Active = False
            End If
        Next

        ' Call the Close method on the IWindowsFormsEditorService.
        Me.EditorService.CloseDropDown()
    End Sub
End Class
End Namespace
