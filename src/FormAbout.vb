Public Partial Class FormAbout
    ''' <summary>
    ''' Runs on the form's Load event, so the fonts and texts set here replace the designer's values
    ''' before the dialog first appears.
    ''' </summary>
    Private Sub FormAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LabelApplicationName.Font = Utilities.GetSafeInterfaceFont("Georgia", 18.0!, FontStyle.Regular)
        LabelVersion.Font = Utilities.GetSafeInterfaceFont("Georgia", 9.0!, FontStyle.Regular)
        LabelCopyright.Font = Utilities.GetSafeInterfaceFont("Arial", 7.5!, FontStyle.Regular)


        LabelApplicationName.Text = My.Application.Info.ProductName

        LabelVersion.Text = String.Format(System.Globalization.CultureInfo.CurrentCulture, "Version {0}.{1}.{2}.{3} ", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
        ' Evaluation takes precedence, so Lite shows only when Evaluation is off.
        If GlobalSettings.Evaluation Then
            LabelVersion.Text += "(Evaluation)"
        ElseIf GlobalSettings.Light Then
            LabelVersion.Text += "(Lite)"
        End If
        LabelCopyright.Text = My.Application.Info.Copyright
    End Sub

End Class
