Public Class Preferences

    ''' <summary>
    ''' Restores the saved choices into the controls. A HorizontalDivisionFormat outside 0 to 2
    ''' matches no case, so the designer default, obelus, stays checked.
    ''' </summary>
    Private Sub FPreferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case ApplicationSettings.HorizontalDivisionFormat
            Case Constants.DivisionEnumeration.Dividing
                Me.RadioButtonObelus.Checked = True
            Case Constants.DivisionEnumeration.ColonSymbol
                Me.RadioButtonColon.Checked = True
            Case Constants.DivisionEnumeration.Fraction
                Me.RadioButtonSlash.Checked = True
        End Select
        ' Only 0 selects the standard layout; any other stored value shows the Spanish one.
        If ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard Then
            Me.RadioButtonStandard.Checked = True
        Else
            Me.RadioButtonSpanish.Checked = True
        End If
        Me.TextBoxMultiplicationOf.Text = ApplicationSettings.MultiplicationOfFormat

        Me.ComboReminderInterval.Items.Add("No Reminder")
        Me.ComboReminderInterval.Items.Add("5 Minutes")
        Me.ComboReminderInterval.Items.Add("10 Minutes")
        Me.ComboReminderInterval.Items.Add("15 Minutes")
        ' The stored interval is an index into the four items above, so their order must match it.
        ' A value above 3 throws.
        Me.ComboReminderInterval.SelectedIndex = ApplicationSettings.BackupInterval

    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' Select Case True takes the first checked button. The values must mirror the mapping
        ' used on load.
        Select Case True
            Case Me.RadioButtonObelus.Checked : ApplicationSettings.HorizontalDivisionFormat = Constants.DivisionEnumeration.Dividing
            Case Me.RadioButtonColon.Checked : ApplicationSettings.HorizontalDivisionFormat = Constants.DivisionEnumeration.ColonSymbol
            Case Me.RadioButtonSlash.Checked : ApplicationSettings.HorizontalDivisionFormat = Constants.DivisionEnumeration.Fraction
        End Select

        Select Case Me.RadioButtonStandard.Checked
            Case True : ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard
            Case Else : ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.NonStandard
        End Select

        'Reset
        If Me.CheckBoxResetApplication.Checked = True Then ResetApplication()
        ' Resets only delete files, so the values assigned below still reach the in-memory
        ' settings.
        If Me.CheckBoxResetDocument.Checked = True Then ResetDocument()
        If Me.CheckBoxResetExerciseSets.Checked = True Then ResetExerciseSets()

        'Now assign the remaining values from the form to the settings
        ApplicationSettings.MultiplicationOfFormat = Me.TextBoxMultiplicationOf.Text
        ApplicationSettings.BackupInterval = Me.ComboReminderInterval.SelectedIndex

        ' Receives the same index, where 0 means no reminder.
        Workspace.SetSaveReminderInterval(Me.ComboReminderInterval.SelectedIndex)

    End Sub

    Private Shared Sub ResetApplication()
        Dim strFilePath As String = String.Empty

        strFilePath = AcquireApplicationDataPath() & "\" & "appsettings.xml"
        If System.IO.File.Exists(strFilePath) = True Then System.IO.File.Delete(strFilePath)
        'This prevents attempts to to write appsettings.xml file which may happen now since we deleted it
        BlockSaveAppSettings = True
        Return
        'Now, for the next time this session that you open a new document, the application settings from the appsettings.xml will be loaded, as it is the first time the application is opened on that machine and user
    End Sub

    Private Shared Sub ResetDocument()
        Dim strFilePath As String = String.Empty

        strFilePath = AcquireApplicationDataPath() & "\" & "docsettings.xml"
        If System.IO.File.Exists(strFilePath) = True Then
            'Done so default settings will reflect correctly when a new window is opened
            ClearGlobalPrintSettings()
            System.IO.File.Delete(strFilePath)
        End If
        Return
        'Now, for the next time this session that you open a new document window, the default document settings from the docsettings.xml will be loaded, as it is the first time the application is opened on that machine and user
    End Sub

    Private Shared Sub ClearGlobalPrintSettings()
        'Const secondary document settings
        PrintSettings.PrinterName = String.Empty
        PrintSettings.PaperName = String.Empty
        PrintSettings.PaperSourceName = String.Empty
        PrintSettings.PaperWidth = 0
        PrintSettings.PaperHeight = 0
        PrintSettings.BoundsWidth = 0
        PrintSettings.BoundsHeight = 0
        PrintSettings.Landscape = False
        PrintSettings.MarginsLeft = 0
        PrintSettings.MarginsTop = 0
        PrintSettings.MarginsRight = 0
        PrintSettings.MarginsBottom = 0
    End Sub

    Private Shared Sub ResetExerciseSets()
        Dim di As New System.IO.DirectoryInfo(AcquireApplicationDataPath())
        Dim aryFi As System.IO.FileInfo() = Nothing
        Dim fi As System.IO.FileInfo

        ' If the folder cannot be listed for these reasons, nothing is deleted.
        Try
            aryFi = di.GetFiles()
        Catch ex As System.Security.SecurityException
            Exit Sub
        Catch ex As ArgumentNullException
            Exit Sub
        Catch ex As System.IO.DirectoryNotFoundException
            Exit Sub
        End Try

        For Each fi In aryFi
            ' Extension and name checks are case-sensitive, so ".XML" files are kept.
            If fi.Extension = ".xml" _
                And fi.Name <> "appsettings.xml" _
                And fi.Name <> "docsettings.xml" Then

                fi.Delete()

            End If
        Next
    End Sub

End Class
