' Replacement for the Crownwood.DotNetMagic library, written for this program from its callers
' (Introduction.vb, Introduction.Designer.vb): the wizard control, its pages and their collection.
Imports System.Collections.ObjectModel
Imports Crownwood.DotNetMagic.Common

Namespace Crownwood.DotNetMagic.Controls

    Public Enum Status
        Yes
        No
    End Enum

    ''' <summary>
    ''' One page of a WizardControl. SubTitle is shown in the header under the wizard's Title while
    ''' the page is selected; FullPage hides the header. The other settings are the ones the
    ''' designer writes; this replacement shows no page list, so they are only kept.
    ''' </summary>
    Public Class WizardPage
        Inherits Panel

        Public Property CaptionTitle As String
        Public Property SubTitle As String
        Public Property FullPage As Boolean
        Public Property Selected As Boolean
        Public Property ToolTip As String
        Public Property InactiveBackColor As Color
        Public Property InactiveTextBackColor As Color
        Public Property InactiveTextColor As Color
        Public Property SelectBackColor As Color
        Public Property SelectTextBackColor As Color
        Public Property SelectTextColor As Color

    End Class

    ''' <summary>
    ''' The pages of a WizardControl in the order they are shown.
    ''' </summary>
    Public Class WizardPageCollection
        Inherits Collection(Of WizardPage)

        Private ReadOnly _owner As WizardControl

        Friend Sub New(ByVal owner As WizardControl)
            _owner = owner
        End Sub

        Public Sub AddRange(ByVal pages() As WizardPage)
            For Each page As WizardPage In pages
                Add(page)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As WizardPage)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            MyBase.InsertItem(index, item)
            _owner.PageAdded(item)
        End Sub

    End Class

    ''' <summary>
    ''' A header (HeaderPanel: Title, the selected page's SubTitle and Picture), the selected page,
    ''' and a trailer (TrailerPanel) with the Back, Next, Finish and Cancel buttons. Back and Next
    ''' move through the pages in order. Finish closes the dialog that holds the control with
    ''' DialogResult.OK, Cancel with DialogResult.Cancel.
    ''' </summary>
    Public Class WizardControl
        Inherits UserControl

        Private ReadOnly _headerPanel As New Panel
        Private ReadOnly _trailerPanel As New Panel
        Private ReadOnly _pagePanel As New Panel
        Private ReadOnly _buttons As New FlowLayoutPanel
        Private ReadOnly _buttonBack As New Button
        Private ReadOnly _buttonNext As New Button
        Private ReadOnly _buttonFinish As New Button
        Private ReadOnly _buttonCancel As New Button
        Private ReadOnly _wizardPages As WizardPageCollection
        Private _selectedIndex As Integer
        Private _showFinishButton As Status = Status.Yes
        Private _picture As Image
        Private _title As String

        ''' <summary>
        ''' Raised when a page is entered: by Back or Next, by setting SelectedIndex, and by
        ''' EnterSelectedPage for the first page. WizardDialog passes it on to OnWizardPageEnter.
        ''' </summary>
        Friend Event WizardPageEnter(ByVal wp As WizardPage, ByVal wc As WizardControl)

        Public Sub New()
            _wizardPages = New WizardPageCollection(Me)

            _headerPanel.Dock = DockStyle.Top
            _headerPanel.Height = 59
            _headerPanel.BackColor = SystemColors.Window
            AddHandler _headerPanel.Paint, AddressOf HeaderPanel_Paint
            AddHandler _headerPanel.Resize, AddressOf HeaderPanel_Resize

            _trailerPanel.Dock = DockStyle.Bottom
            _trailerPanel.Height = 48

            _pagePanel.Dock = DockStyle.Fill

            ' Right to left: Cancel ends up rightmost, then Finish, Next and Back. A hidden Finish
            ' leaves no gap.
            _buttons.Dock = DockStyle.Fill
            _buttons.FlowDirection = FlowDirection.RightToLeft
            _buttons.Padding = New Padding(0, 10, 8, 0)
            SetUpButton(_buttonCancel, "Cancel", AddressOf ButtonCancel_Click)
            SetUpButton(_buttonFinish, "Finish", AddressOf ButtonFinish_Click)
            SetUpButton(_buttonNext, "Next >", AddressOf ButtonNext_Click)
            SetUpButton(_buttonBack, "< Back", AddressOf ButtonBack_Click)
            _trailerPanel.Controls.Add(_buttons)

            ' The page area is added first so that it fills what the header and trailer leave.
            Me.Controls.Add(_pagePanel)
            Me.Controls.Add(_headerPanel)
            Me.Controls.Add(_trailerPanel)
            UpdateButtons()
        End Sub

        Private Sub SetUpButton(ByVal button As Button, ByVal text As String, ByVal handler As EventHandler)
            button.Text = text
            button.Size = New Size(75, 23)
            AddHandler button.Click, handler
            _buttons.Controls.Add(button)
        End Sub

#Region " Properties "

        Public ReadOnly Property HeaderPanel() As Panel
            Get
                Return _headerPanel
            End Get
        End Property

        Public ReadOnly Property TrailerPanel() As Panel
            Get
                Return _trailerPanel
            End Get
        End Property

        Public ReadOnly Property WizardPages() As WizardPageCollection
            Get
                Return _wizardPages
            End Get
        End Property

        ''' <summary>
        ''' Drawn at the right of the header.
        ''' </summary>
        Public Property Picture() As Image
            Get
                Return _picture
            End Get
            Set(ByVal value As Image)
                _picture = value
                _headerPanel.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Drawn in bold at the top of the header.
        ''' </summary>
        Public Property Title() As String
            Get
                Return _title
            End Get
            Set(ByVal value As String)
                _title = value
                _headerPanel.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Shows or hides the Finish button at once.
        ''' </summary>
        Public Property ShowFinishButton() As Status
            Get
                Return _showFinishButton
            End Get
            Set(ByVal value As Status)
                _showFinishButton = value
                _buttonFinish.Visible = (value = Status.Yes)
            End Set
        End Property

        ''' <summary>
        ''' The page shown. It may be set before the pages are added; setting another index of an
        ''' existing page shows that page and enters it.
        ''' </summary>
        Public Property SelectedIndex() As Integer
            Get
                Return _selectedIndex
            End Get
            Set(ByVal value As Integer)
                If value = _selectedIndex Then Exit Property
                _selectedIndex = value
                ShowSelectedPage()
                EnterSelectedPage()
            End Set
        End Property

        ''' <summary>
        ''' Drawn in the system colours whatever the style.
        ''' </summary>
        Public Property Style As VisualStyle

        Private ReadOnly Property SelectedPage() As WizardPage
            Get
                If _selectedIndex < 0 OrElse _selectedIndex >= _wizardPages.Count Then Return Nothing
                Return _wizardPages(_selectedIndex)
            End Get
        End Property

#End Region

#Region " Pages "

        Friend Sub PageAdded(ByVal page As WizardPage)
            page.Dock = DockStyle.Fill
            _pagePanel.Controls.Add(page)
            ShowSelectedPage()
        End Sub

        Friend Sub EnterSelectedPage()
            Dim page As WizardPage = SelectedPage
            If page IsNot Nothing Then RaiseEvent WizardPageEnter(page, Me)
        End Sub

        Private Sub ShowSelectedPage()
            Dim page As WizardPage = SelectedPage
            For Each p As WizardPage In _wizardPages
                p.Visible = (p Is page)
                p.Selected = (p Is page)
            Next
            _headerPanel.Visible = (page Is Nothing OrElse Not page.FullPage)
            _headerPanel.Invalidate()
            UpdateButtons()
        End Sub

        Private Sub UpdateButtons()
            _buttonBack.Enabled = (_selectedIndex > 0)
            _buttonNext.Enabled = (_selectedIndex < _wizardPages.Count - 1)
        End Sub

#End Region

#Region " Buttons and header "

        Private Sub ButtonBack_Click(ByVal sender As Object, ByVal e As EventArgs)
            If _selectedIndex > 0 Then SelectedIndex = _selectedIndex - 1
        End Sub

        Private Sub ButtonNext_Click(ByVal sender As Object, ByVal e As EventArgs)
            If _selectedIndex < _wizardPages.Count - 1 Then SelectedIndex = _selectedIndex + 1
        End Sub

        Private Sub ButtonFinish_Click(ByVal sender As Object, ByVal e As EventArgs)
            CloseForm(DialogResult.OK)
        End Sub

        Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
            CloseForm(DialogResult.Cancel)
        End Sub

        Private Sub CloseForm(ByVal result As DialogResult)
            Dim form As Form = FindForm()
            If form Is Nothing Then Exit Sub
            form.DialogResult = result
            ' A modal dialog closes on the DialogResult alone; a form shown modeless is closed here.
            If Not form.Modal Then form.Close()
        End Sub

        Private Sub HeaderPanel_Resize(ByVal sender As Object, ByVal e As EventArgs)
            _headerPanel.Invalidate()
        End Sub

        Private Sub HeaderPanel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim area As Rectangle = _headerPanel.ClientRectangle
            Dim textRight As Integer = area.Right - 8

            If _picture IsNot Nothing AndAlso _picture.Height > 0 Then
                ' Scaled down to the header's height when taller.
                Dim pictureHeight As Integer = System.Math.Min(_picture.Height, area.Height - 8)
                Dim pictureWidth As Integer = _picture.Width * pictureHeight \ _picture.Height
                e.Graphics.DrawImage(_picture, area.Right - pictureWidth - 8, (area.Height - pictureHeight) \ 2, pictureWidth, pictureHeight)
                textRight -= pictureWidth + 8
            End If

            Dim flags As TextFormatFlags = TextFormatFlags.Left Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis
            Using titleFont As New Font(Font, FontStyle.Bold)
                TextRenderer.DrawText(e.Graphics, _title, titleFont, _
                    New Rectangle(12, 10, textRight - 12, titleFont.Height), SystemColors.WindowText, flags)
                Dim page As WizardPage = SelectedPage
                If page IsNot Nothing Then
                    TextRenderer.DrawText(e.Graphics, page.SubTitle, Font, _
                        New Rectangle(24, 14 + titleFont.Height, textRight - 24, Font.Height), SystemColors.WindowText, flags)
                End If
            End Using
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, area.Bottom - 1, area.Right, area.Bottom - 1)
        End Sub

#End Region

    End Class

End Namespace
