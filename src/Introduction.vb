''' -----------------------------------------------------------------------------
''' 
''' <summary>
'''     The Introduction form is a wizard that introduces Math Resource Studio.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class Introduction
    Inherits Crownwood.DotNetMagic.Forms.WizardDialog


    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    '''     We override this as we want to change the enabled state of the
    '''     Finish button in the Wizard Control.
    ''' </summary>
    Protected Overrides Sub OnWizardPageEnter(ByVal wp As Crownwood.DotNetMagic.Controls.WizardPage, ByVal wc As Crownwood.DotNetMagic.Controls.WizardControl)
        ' Any exception is swallowed, leaving Finish as the previous page set it.
        Try

            ' Matches the Name string set in the designer, not the field, so renaming WizardPage8
            ' or adding a page after it leaves Finish hidden on the final page.
            If wp.Name = "WizardPage8" Then
                ' last page so enable finish button
                wc.ShowFinishButton = Crownwood.DotNetMagic.Controls.Status.Yes
            Else
                ' other pages so disable finish button
                wc.ShowFinishButton = Crownwood.DotNetMagic.Controls.Status.No
            End If
        Catch ex As Exception
            ' ignore errors
        End Try

    End Sub

End Class
