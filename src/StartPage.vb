Imports System.IO

''' <summary>
''' The page of the tab titled "Start Page": the recent documents and the quick documents, each
''' opened with a click. The workspace opens them; this control only names the file chosen.
''' </summary>
Public Class StartPage
    Inherits UserControl

    ''' <summary>
    ''' A recent document was clicked.
    ''' </summary>
    Public Event OnRecentDocSelected As EventHandler(Of EventArgs.RecentDocSelectedEventArgs)
    ''' <summary>
    ''' A quick document was clicked; it opens as a new document built from that file.
    ''' </summary>
    Public Event OnQuickDocSelected As EventHandler(Of EventArgs.RecentDocSelectedEventArgs)

    ' The lists show file names; these hold the full paths in the same order.
    Private ReadOnly m_recentDocumentPaths As New List(Of String)
    Private ReadOnly m_quickDocumentPaths As New List(Of String)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Reads ApplicationSettings.RecentDocuments again, most recent first. Entries whose file is
    ''' gone are dropped from the settings first.
    ''' </summary>
    Public Sub GetRecentDocuments()
        Utilities.CheckRecentDocuments()
        m_recentDocumentPaths.Clear()
        ListBoxRecentDocuments.Items.Clear()
        For Each recentDocument As RecentDocument In ApplicationSettings.RecentDocuments
            m_recentDocumentPaths.Add(recentDocument.FilePath)
            ListBoxRecentDocuments.Items.Add(Path.GetFileName(recentDocument.FilePath))
        Next
    End Sub

    ''' <summary>
    ''' Reads the quick documents again: those shipped in the templates folder beside the program,
    ''' then the user's own in the Quick Documents folder, the folders the quick document gallery
    ''' reads.
    ''' </summary>
    Public Sub GetQuickDocuments()
        m_quickDocumentPaths.Clear()
        ListBoxQuickDocuments.Items.Clear()
        AddQuickDocuments(Application.StartupPath & "\templates")
        Dim documentsPath As String = GlobalSettings.AcquireValriTecDocumentsPath()
        If documentsPath <> String.Empty Then AddQuickDocuments(documentsPath & "\Quick Documents")
    End Sub

    Private Sub AddQuickDocuments(ByVal folderPath As String)
        If Not Directory.Exists(folderPath) Then Return
        Dim filePaths() As String
        Try
            filePaths = Directory.GetFiles(folderPath, "*.mrd")
        Catch ex As UnauthorizedAccessException
            Return
        Catch ex As IOException
            Return
        End Try
        Array.Sort(filePaths, StringComparer.CurrentCultureIgnoreCase)
        For Each filePath As String In filePaths
            m_quickDocumentPaths.Add(filePath)
            ListBoxQuickDocuments.Items.Add(Path.GetFileNameWithoutExtension(filePath))
        Next
    End Sub

    Private Sub ListBoxRecentDocuments_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ListBoxRecentDocuments.MouseClick
        Dim index As Integer = ListBoxRecentDocuments.IndexFromPoint(e.Location)
        If index < 0 OrElse index >= m_recentDocumentPaths.Count Then Return
        RaiseEvent OnRecentDocSelected(Me, New EventArgs.RecentDocSelectedEventArgs(m_recentDocumentPaths(index)))
    End Sub

    Private Sub ListBoxQuickDocuments_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ListBoxQuickDocuments.MouseClick
        Dim index As Integer = ListBoxQuickDocuments.IndexFromPoint(e.Location)
        If index < 0 OrElse index >= m_quickDocumentPaths.Count Then Return
        RaiseEvent OnQuickDocSelected(Me, New EventArgs.RecentDocSelectedEventArgs(m_quickDocumentPaths(index)))
    End Sub

#Region "Layout"

    Friend WithEvents LayoutPanel As TableLayoutPanel
    Friend WithEvents LabelTitle As Label
    Friend WithEvents LabelRecentDocuments As Label
    Friend WithEvents LabelQuickDocuments As Label
    Friend WithEvents ListBoxRecentDocuments As ListBox
    Friend WithEvents ListBoxQuickDocuments As ListBox

    ''' <summary>
    ''' Built in code: a title across the top, then two columns, each a heading over its list.
    ''' </summary>
    Private Sub InitializeComponent()
        LayoutPanel = New TableLayoutPanel
        LabelTitle = New Label
        LabelRecentDocuments = New Label
        LabelQuickDocuments = New Label
        ListBoxRecentDocuments = New ListBox
        ListBoxQuickDocuments = New ListBox

        SuspendLayout()
        LayoutPanel.SuspendLayout()

        LayoutPanel.Dock = DockStyle.Fill
        LayoutPanel.Padding = New Padding(20)
        LayoutPanel.ColumnCount = 2
        LayoutPanel.RowCount = 3
        LayoutPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50.0F))
        LayoutPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50.0F))
        LayoutPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        LayoutPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        LayoutPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F))

        LabelTitle.AutoSize = True
        LabelTitle.Font = New Font(Me.Font.FontFamily, 16.0F, FontStyle.Bold)
        LabelTitle.Margin = New Padding(3, 0, 3, 20)
        LabelTitle.Text = "Start Page"

        LabelRecentDocuments.AutoSize = True
        LabelRecentDocuments.Font = New Font(Me.Font.FontFamily, 10.0F, FontStyle.Bold)
        LabelRecentDocuments.Text = "Recent Documents"

        LabelQuickDocuments.AutoSize = True
        LabelQuickDocuments.Font = New Font(Me.Font.FontFamily, 10.0F, FontStyle.Bold)
        LabelQuickDocuments.Text = "Quick Documents"

        ListBoxRecentDocuments.Dock = DockStyle.Fill
        ListBoxRecentDocuments.BorderStyle = BorderStyle.None
        ListBoxRecentDocuments.IntegralHeight = False
        ListBoxRecentDocuments.Cursor = Cursors.Hand

        ListBoxQuickDocuments.Dock = DockStyle.Fill
        ListBoxQuickDocuments.BorderStyle = BorderStyle.None
        ListBoxQuickDocuments.IntegralHeight = False
        ListBoxQuickDocuments.Cursor = Cursors.Hand

        LayoutPanel.Controls.Add(LabelTitle, 0, 0)
        LayoutPanel.SetColumnSpan(LabelTitle, 2)
        LayoutPanel.Controls.Add(LabelRecentDocuments, 0, 1)
        LayoutPanel.Controls.Add(LabelQuickDocuments, 1, 1)
        LayoutPanel.Controls.Add(ListBoxRecentDocuments, 0, 2)
        LayoutPanel.Controls.Add(ListBoxQuickDocuments, 1, 2)

        BackColor = Color.White
        Controls.Add(LayoutPanel)
        Name = "StartPage"

        LayoutPanel.ResumeLayout(False)
        LayoutPanel.PerformLayout()
        ResumeLayout(False)
    End Sub

#End Region

End Class
