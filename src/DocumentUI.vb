''' <summary>
''' A user control that hosts a document display picture box with its context menu, plus a
''' collapsible right-hand options pane holding an element property grid. It turns mouse and menu
''' activity on the display into its own public events for the host to handle. It loads whichever
''' document object the host passes into the property grid. The pane width is read from and saved to
''' application settings, and m_blockOnLoad stops the splitter handler from saving while Load is
''' running.
''' </summary>
Public Class DocumentUI

#Region "Declarations"

    Private m_blockOnLoad As Boolean 'Flag to prevent performing certain actions while we are loading the UI
    ''' <summary>
    ''' Holds the menu item between ItemClicked and the next Timer1 tick, where it is raised.
    ''' </summary>
    Private m_clickedItem As ToolStripItem

#End Region

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PanelGrids.Width = ApplicationSettings.RightPaneWidth
        ' ElementPropertyGrid is created by its field initializer, so it already exists here and
        ' is placed into its panel in code rather than by the designer.
        PanelPropGridElement.Controls.Add(ElementPropertyGrid)

    End Sub

    Private Sub DocumentUI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_blockOnLoad = True
        ' The width is applied again while m_blockOnLoad is raised, so any SplitterMoved caused by
        ' this layout is not written back to the settings.
        PanelGrids.Width = ApplicationSettings.RightPaneWidth
        LabelOptions.Font = Utilities.GetSafeInterfaceFont("Verdana", 8.25!, FontStyle.Regular)
        PanelItemProperties.Refresh()
        m_blockOnLoad = False
    End Sub

#Region "Context Menu Click Item Events"
    Public Event OnContextMenuItemClick As EventHandler(Of ToolStripItemClickedEventArgs)

    ''' <summary>
    ''' Public, so the host can raise the same event directly without going through the menu and
    ''' timer.
    ''' </summary>
    Public Sub DoContextMenuItemClick(ByVal clickedItem As ToolStripItem)
        RaiseEvent OnContextMenuItemClick(Me, New ToolStripItemClickedEventArgs(clickedItem))
    End Sub

    Private Sub ContextMenuStripDisplay_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripDisplay.ItemClicked
        m_clickedItem = e.ClickedItem
        ' The event is raised later from Timer1_Tick, not inside this handler; a second click
        ' before the tick overwrites m_clickedItem, so only the latest item is reported.
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabled first so each enable produces exactly one raised event.
        Timer1.Enabled = False
        DoContextMenuItemClick(m_clickedItem)
    End Sub

#End Region

#Region "Display Panel Event Handlers"

    Public Event OnDisplayMouseDoubleClick As EventHandler(Of EventArgs.ClickEventArgs)

    Private Sub PicBoxDisplay_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicBoxDisplay.MouseDoubleClick
        ' The Shift state is read at the moment of the double-click and travels with the
        ' coordinates.
        Dim shiftDown As Boolean = My.Computer.Keyboard.ShiftKeyDown
        ' The editor it opens gets the button release, so the mouse is released here (Mono kept it).
        PicBoxDisplay.Capture = False
        RaiseEvent OnDisplayMouseDoubleClick(Me, New EventArgs.ClickEventArgs(e.X, e.Y, shiftDown))
    End Sub

    Public Event OnDisplayMouseClick As EventHandler(Of EventArgs.LocationEventArgs)

    Private Sub PicBoxDisplay_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicBoxDisplay.MouseClick
        PanelDisplay.Focus()
        ' The coordinates are relative to the picture box, not the scrolling panel.
        RaiseEvent OnDisplayMouseClick(Me, New EventArgs.LocationEventArgs(e.X, e.Y))
    End Sub

    Private Sub PanelDisplay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelDisplay.Click
        PanelDisplay.Focus()
    End Sub

    Private Sub PanelDisplay_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles PanelDisplay.Scroll
        'Allow mouse scroll wheel to work.
        Application.DoEvents()
    End Sub

#End Region

#Region "Options Panel Event Handlers"

    Private Sub ButtonSetOptionsCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetOptionsCollapseAll.Click
        Try
            ' A NullReferenceException is swallowed, so the button then simply does nothing.
            ElementPropertyGrid.ExpandAllProperties(False)
        Catch ex As NullReferenceException

        End Try
    End Sub

    Private Sub ButtonSetOptionsExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetOptionsExpandAll.Click
        Try
            ElementPropertyGrid.ExpandAllProperties(True)
        Catch ex As NullReferenceException

        End Try
    End Sub

    Private Sub ButtonHideOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHideOptions.Click
        ShowHideOptionsPanel(True)
    End Sub

    Private Sub ButtonShowOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShowOptions.Click
        ShowHideOptionsPanel(False)
    End Sub

    ''' <summary>
    ''' True hides the grids and splitter and shows the narrow hidden-options strip; False reverses
    ''' all three. SuspendLayout batches the changes into one layout pass.
    ''' </summary>
    Private Sub ShowHideOptionsPanel(ByVal blnHide As Boolean)
        Me.SuspendLayout()
        If blnHide Then
            PanelGrids.Visible = False
            SplitterRight.Visible = False
            PanelOptionsHidden.Visible = True
        Else
            PanelGrids.Visible = True
            SplitterRight.Visible = True
            PanelOptionsHidden.Visible = False
        End If
        Me.ResumeLayout()
    End Sub

    Private Sub PanelOptionsHidden_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelOptionsHidden.Paint
        Utilities.CatchFontError()
        ' After a 90-degree rotation, drawing x points down and y points left, so (18, -19) lands
        ' 18 pixels down and 19 pixels right of the strip's origin, giving vertical text.
        e.Graphics.RotateTransform(90)
        Dim testFont As New Font(PanelOptionsHidden.Font, FontStyle.Regular)
        Dim testBrush As New SolidBrush(PanelOptionsHidden.ForeColor)
        Try
            e.Graphics.DrawString(My.Resources.LabelOptions, testFont, testBrush, 18, -19)
        Catch ex As AccessViolationException

        Catch ae As ArgumentNullException

        End Try
        ' The font and brush are disposed after the Try, so this still runs when either caught
        ' exception occurs.
        testFont.Dispose()
        testBrush.Dispose()
    End Sub

#End Region


    'When a new element is clicked in the lsbItems panel.
    Public Sub LoadElementPropertyGrid(ByVal docObject As DocData.DocObject)
        ' Nothing clears the grid, restores the default label and disables the controls that need
        ' an object.
        If docObject Is Nothing Then
            ElementPropertyGrid.LoadProperties(Nothing)
            LabelOptions.Text = My.Resources.LabelOptions
            CheckBoxSaveOptions.Enabled = False
            ButtonSetOptionsExpandAll.Enabled = False
            ButtonSetOptionsCollapseAll.Enabled = False
        Else
            ElementPropertyGrid.LoadProperties(docObject)
            LabelOptions.Text = docObject.Key
            CheckBoxSaveOptions.Enabled = True
            ButtonSetOptionsExpandAll.Enabled = True
            ButtonSetOptionsCollapseAll.Enabled = True
        End If
    End Sub

    Public WithEvents ElementPropertyGrid As New MyElementPropertyGrid

    Private Sub SplitterRight_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitterRight.SplitterMoved
        ' Only user drags after Load are saved as the new pane width.
        If Not m_blockOnLoad Then
            ApplicationSettings.RightPaneWidth = PanelGrids.Width
        End If
    End Sub

End Class
