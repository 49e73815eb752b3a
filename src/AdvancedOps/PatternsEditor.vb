Imports System.Xml
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace AdvancedOps
''' <summary>
''' Edits the pattern list of a Multiple Operations set: tick the patterns to use, add new ones,
''' remove others. OK puts the list in Patterns and writes it to the patterns file that
''' ApplicationSettings.MultipleOpsPatternsFilePath names, which every new set reads; Cancel
''' changes nothing.
''' </summary>
Public Class PatternsEditor

    Private _patterns As TCollection(Of PatternItem)

    ''' <summary>
    ''' The list given to the constructor until the dialog closes with OK, a new list after that.
    ''' </summary>
    Public ReadOnly Property Patterns() As TCollection(Of PatternItem)
        Get
            Return _patterns
        End Get
    End Property

    Public Sub New(ByVal patterns As TCollection(Of PatternItem))

        ' This call is required by the designer.
        InitializeComponent()

        _patterns = patterns
        For Each pattern As PatternItem In patterns
            DataGridViewPatterns.Rows.Add(pattern.Active, pattern.Value)
        Next
    End Sub

    Private Sub PatternsEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' A tick still being edited is committed first, so the list matches what is on screen.
        DataGridViewPatterns.EndEdit()
        GridToPatterns()
        SavePatterns()
    End Sub

    ''' <summary>
    ''' Builds a new list from the grid; rows with no pattern text are left out.
    ''' </summary>
    Private Sub GridToPatterns()
        Dim patterns As New TCollection(Of PatternItem)
        For Each row As DataGridViewRow In DataGridViewPatterns.Rows
            If row.IsNewRow Then Continue For
            Dim value As String = CStr(row.Cells(1).Value)
            If value Is Nothing OrElse value.Trim = String.Empty Then Continue For
            Dim pattern As New PatternItem
            pattern.Active = row.Cells(0).Value IsNot Nothing AndAlso CBool(row.Cells(0).Value)
            pattern.Value = value.Trim
            patterns.Add(pattern)
        Next
        _patterns = patterns
    End Sub

    ''' <summary>
    ''' Writes the patterns file in the form MultipleOperations.LoadPatternsCollection reads. With
    ''' no file named yet, MultipleOperationsPatterns.xml in the data folder is used and named in
    ''' the settings. A file that cannot be written is reported; the set still takes the list.
    ''' </summary>
    Private Function SavePatterns() As Boolean
        Dim filePath As String = ApplicationSettings.MultipleOpsPatternsFilePath
        If filePath = String.Empty Then
            Dim dataDirectory As String = GlobalSettings.AcquireDataDirectory()
            If dataDirectory = String.Empty Then Return False
            filePath = dataDirectory & "\MultipleOperationsPatterns.xml"
        End If

        Dim fs As IO.FileStream = Nothing
        Dim retVal As String = CreateFileStreamWrite(fs, filePath)
        If retVal <> String.Empty Then
            ShowErrorMessage(My.Resources.MessageAppSettingsFileNotAccessed & retVal)
            Return False
        End If

        Dim writer As XmlTextWriter = Properties.XmlUtilities.GetXmlTextWriter(fs)
        If writer Is Nothing Then
            fs.Close()
            ShowErrorMessage(My.Resources.MessageAppSettingsFileNotWrittenTo)
            Return False
        End If

        writer.Formatting = Formatting.Indented
        writer.Indentation = 4
        writer.WriteStartDocument()
        writer.WriteComment(My.Resources.MessageXMLWarning)
        writer.WriteStartElement("MultipleOperationsPatterns", "http://www.zallalor.com")

        ' FileIsMatch checks the activity of the Info block.
        writer.WriteStartElement("Info", "http://www.zallalor.com")
        writer.WriteElementString("application", My.Application.Info.ProductName)
        writer.WriteElementString("activity", "MultipleOperationsPatterns")
        writer.WriteEndElement()

        writer.WriteStartElement("Patterns", "http://www.zallalor.com")
        For Each pattern As PatternItem In _patterns
            writer.WriteStartElement("Pattern")
            ' The reader takes the attributes by position: active first, then value.
            writer.WriteAttributeString("active", CStr(pattern.Active))
            writer.WriteAttributeString("value", pattern.Value)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        writer.WriteEndDocument()
        writer.Flush()
        fs.Close()
        ApplicationSettings.MultipleOpsPatternsFilePath = filePath
        Return True
    End Function

    ''' <summary>
    ''' A new pattern is added ticked, at the end of the list.
    ''' </summary>
    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        If TextBoxPattern.Text.Trim = String.Empty Then
            TextBoxPattern.Select()
            Return
        End If
        Dim index As Integer = DataGridViewPatterns.Rows.Add(True, TextBoxPattern.Text.Trim)
        DataGridViewPatterns.ClearSelection()
        DataGridViewPatterns.Rows(index).Selected = True
        DataGridViewPatterns.FirstDisplayedScrollingRowIndex = index
        TextBoxPattern.Text = String.Empty
        TextBoxPattern.Select()
    End Sub

    Private Sub ButtonRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRemove.Click
        ' Walks backwards because each Remove shrinks SelectedRows.
        For i As Integer = DataGridViewPatterns.SelectedRows.Count - 1 To 0 Step -1
            DataGridViewPatterns.Rows.Remove(DataGridViewPatterns.SelectedRows(i))
        Next
    End Sub

End Class
End Namespace
