' Replacement for the Crownwood.DotNetMagic library, written for this program from its callers
' (Introduction.vb, Introduction.Designer.vb): the wizard dialog that Introduction inherits.
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls

Namespace Crownwood.DotNetMagic.Forms

    ''' <summary>
    ''' A form filled by a WizardControl (WizardControlField), which the derived form's designer
    ''' code fills with pages. OnWizardPageEnter is called for the first page when the form loads
    ''' and for every page entered after that. Finish closes the form with DialogResult.OK, Cancel
    ''' with DialogResult.Cancel.
    ''' </summary>
    Public Class WizardDialog
        Inherits Form

        Public Enum TitleModes
            None
            ''' <summary>The form's text is followed by " - Step n of m" for the page shown.</summary>
            Steps
        End Enum

        Protected WizardControlField As WizardControl
        Private _titleMode As TitleModes
        ' The form's own text, read when the form loads (the derived designer code sets it first).
        Private _baseText As String

        Public Sub New()
            WizardControlField = New WizardControl()
            WizardControlField.Dock = DockStyle.Fill
            Me.Controls.Add(WizardControlField)
            AddHandler WizardControlField.WizardPageEnter, AddressOf WizardControlField_WizardPageEnter
        End Sub

        Public Property Style() As VisualStyle
            Get
                Return WizardControlField.Style
            End Get
            Set(ByVal value As VisualStyle)
                WizardControlField.Style = value
            End Set
        End Property

        Public Property TitleMode() As TitleModes
            Get
                Return _titleMode
            End Get
            Set(ByVal value As TitleModes)
                _titleMode = value
                UpdateText()
            End Set
        End Property

        ''' <summary>
        ''' Called on entering a page, after the title is updated. Nothing happens here; derived
        ''' forms override it, e.g. to show Finish on the last page.
        ''' </summary>
        Protected Overridable Sub OnWizardPageEnter(ByVal wp As WizardPage, ByVal wc As WizardControl)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            _baseText = Me.Text
            MyBase.OnLoad(e)
            WizardControlField.EnterSelectedPage()
        End Sub

        Private Sub WizardControlField_WizardPageEnter(ByVal wp As WizardPage, ByVal wc As WizardControl)
            UpdateText()
            OnWizardPageEnter(wp, wc)
        End Sub

        Private Sub UpdateText()
            If _baseText Is Nothing OrElse _titleMode <> TitleModes.Steps Then Exit Sub
            Me.Text = _baseText & " - Step " & (WizardControlField.SelectedIndex + 1) & " of " & WizardControlField.WizardPages.Count
        End Sub

    End Class

End Namespace
