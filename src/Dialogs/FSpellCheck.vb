Imports System.IO
Imports System.Text.RegularExpressions
Imports WeCantSpell.Hunspell

Namespace Dialogs
''' <summary>
''' The spelling check of the custom text editor. SpellCheckGrid checks the words of the grid's
''' text cells with the Hunspell dictionary that ApplicationSettings.Dictionary names, and shows
''' this dialog for each word it does not know: Change, Change All, Ignore, Ignore All or Cancel.
''' Corrections are written into the cells. The owner keeps one instance and uses it for every
''' check, so the dialog is only hidden between checks.
''' </summary>
Public Class FSpellCheck

    ''' <summary>
    ''' Loading a dictionary takes a moment, and the editor sets up a checker every time it
    ''' opens, so the word list is kept for the whole run.
    ''' </summary>
    Private Shared s_wordList As WordList
    Private Shared s_dictionaryName As String = String.Empty

    ''' <summary>
    ''' A word starts with a letter and may hold apostrophes and hyphens. A run of letters that
    ''' touches a digit ("3rd", "x2") is not a word and is skipped.
    ''' </summary>
    Private Shared ReadOnly s_wordPattern As New Regex("(?<![\p{L}\p{N}])\p{L}[\p{L}\p{Mn}'’\-]*(?![\p{L}\p{N}])")

    Private m_grid As DataGridView
    Private m_rowIndex As Integer
    Private m_cellIndex As Integer
    ''' <summary>
    ''' Where the search goes on in the current cell's text.
    ''' </summary>
    Private m_searchStart As Integer
    ''' <summary>
    ''' The unknown word on show, and where it starts in the current cell's text.
    ''' </summary>
    Private m_word As String = String.Empty
    Private m_wordIndex As Integer
    Private m_unknownWords As Integer
    Private ReadOnly m_ignoreAll As New List(Of String)
    Private ReadOnly m_changeAll As New List(Of ChangeAll)

#Region " Setup "

    ''' <summary>
    ''' Loads the dictionary named by ApplicationSettings.Dictionary, unless it is loaded already.
    ''' It never throws: it runs in the custom text editor's constructor. A dictionary that is
    ''' missing or cannot be read is reported when a check is asked for.
    ''' </summary>
    Public Sub SetupSpellchecker()
        Dim dictionaryName As String = ApplicationSettings.Dictionary
        If s_wordList IsNot Nothing AndAlso dictionaryName = s_dictionaryName Then Exit Sub

        s_wordList = Nothing
        s_dictionaryName = dictionaryName
        Dim fileName As String = AcquireDictionaryFileName(dictionaryName)
        If fileName = String.Empty Then Exit Sub

        ' Dictionaries shipped beside the program come first, then the system's hunspell folder
        ' (Debian's hunspell-en-us package puts en_US.dic and en_US.aff there).
        For Each folder As String In New String() {Path.Combine(Application.StartupPath, "Dictionaries"), "/usr/share/hunspell"}
            Dim dictionaryFile As String = Path.Combine(folder, fileName & ".dic")
            Dim affixFile As String = Path.Combine(folder, fileName & ".aff")
            If File.Exists(dictionaryFile) AndAlso File.Exists(affixFile) Then
                Try
                    s_wordList = WordList.CreateFromFiles(dictionaryFile, affixFile)
                Catch ex As Exception
                    ' Any failure to read the files leaves the checker without a dictionary.
                    s_wordList = Nothing
                End Try
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The Hunspell file name (without extension) of a Dictionary setting, or String.Empty for
    ''' a language with no dictionary.
    ''' </summary>
    Private Shared Function AcquireDictionaryFileName(ByVal dictionaryName As String) As String
        Select Case dictionaryName
            Case "English (U.S.)"
                Return "en_US"
            Case Else
                Return String.Empty
        End Select
    End Function

#End Region

#Region " Checking "

    ''' <summary>
    ''' Checks every text cell of the grid, row by row, skipping the new-row placeholder. Returns
    ''' the grid it was given, with the corrections in its cells.
    ''' </summary>
    Public Function SpellCheckGrid(ByVal grid As DataGridView) As DataGridView
        If grid Is Nothing Then Throw New ArgumentNullException("grid")

        SetupSpellchecker()
        If s_wordList Is Nothing Then
            Utilities.ShowWarningMessage("The spelling dictionary " & ApplicationSettings.Dictionary & " is not available.")
            Return grid
        End If

        m_grid = grid
        m_rowIndex = 0
        m_cellIndex = 0
        m_searchStart = 0
        m_unknownWords = 0
        m_ignoreAll.Clear()
        m_changeAll.Clear()

        Dim result As DialogResult = Windows.Forms.DialogResult.OK
        If FindNextUnknownWord() Then
            result = Me.ShowDialog()
        End If

        ' Cancel ends the check without a message.
        If result <> Windows.Forms.DialogResult.Cancel Then
            If m_unknownWords = 0 Then
                Utilities.ShowInfoMessage("The spelling check is complete. No spelling errors were found.")
            Else
                Utilities.ShowInfoMessage("The spelling check is complete.")
            End If
        End If
        m_grid = Nothing
        Return grid
    End Function

    ''' <summary>
    ''' Moves on from the current position to the next word the dictionary does not know and
    ''' shows it. Words chosen for Change All on the way are replaced, words chosen for Ignore
    ''' All are passed over. Returns False at the end of the grid.
    ''' </summary>
    Private Function FindNextUnknownWord() As Boolean
        Do While m_rowIndex < m_grid.Rows.Count
            Dim row As DataGridViewRow = m_grid.Rows(m_rowIndex)
            If Not row.IsNewRow Then
                Do While m_cellIndex < row.Cells.Count
                    Dim text As String = TryCast(row.Cells(m_cellIndex).Value, String)
                    If text IsNot Nothing AndAlso FindUnknownWordInCell(row.Cells(m_cellIndex), text) Then
                        ShowUnknownWord(row.Cells(m_cellIndex))
                        Return True
                    End If
                    m_cellIndex += 1
                    m_searchStart = 0
                Loop
            End If
            m_rowIndex += 1
            m_cellIndex = 0
            m_searchStart = 0
        Loop
        Return False
    End Function

    Private Function FindUnknownWordInCell(ByVal cell As DataGridViewCell, ByVal text As String) As Boolean
        Dim match As Match = s_wordPattern.Match(text, m_searchStart)
        Do While match.Success
            ' "students'" and "well-" are checked as "students" and "well".
            Dim word As String = match.Value.TrimEnd("'"c, "’"c, "-"c)
            m_wordIndex = match.Index
            m_searchStart = match.Index + word.Length

            If Not m_ignoreAll.Contains(word) Then
                Dim replacement As ChangeAll = m_changeAll.Find(Function(change) change.BadWord = word)
                If replacement IsNot Nothing Then
                    m_word = word
                    text = ReplaceWord(cell, text, replacement.NewWord)
                ElseIf Not s_wordList.Check(word) Then
                    m_word = word
                    m_unknownWords += 1
                    Return True
                End If
            End If
            match = s_wordPattern.Match(text, m_searchStart)
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Replaces the word on show in the cell and moves the search past the new word. Returns the
    ''' cell's new text.
    ''' </summary>
    Private Function ReplaceWord(ByVal cell As DataGridViewCell, ByVal text As String, ByVal newWord As String) As String
        text = text.Substring(0, m_wordIndex) & newWord & text.Substring(m_wordIndex + m_word.Length)
        cell.Value = text
        m_searchStart = m_wordIndex + newWord.Length
        Return text
    End Function

    Private Sub ShowUnknownWord(ByVal cell As DataGridViewCell)
        TextBoxNotInDictionary.Text = CStr(cell.Value)
        TextBoxNotInDictionary.Select(m_wordIndex, m_word.Length)

        ListBoxSuggestions.Items.Clear()
        For Each suggestion As String In s_wordList.Suggest(m_word)
            ListBoxSuggestions.Items.Add(suggestion)
        Next
        If ListBoxSuggestions.Items.Count > 0 Then
            ' Selecting the first suggestion also puts it in Change To.
            ListBoxSuggestions.SelectedIndex = 0
        Else
            TextBoxChangeTo.Text = m_word
        End If

        ' The row with the word is selected in the editor behind this dialog.
        m_grid.ClearSelection()
        cell.Selected = True
    End Sub

    ''' <summary>
    ''' Closes the dialog with OK when no unknown word is left.
    ''' </summary>
    Private Sub ContinueCheck()
        If Not FindNextUnknownWord() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

#End Region

#Region " Buttons "

    Private Sub ButtonIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIgnore.Click
        ContinueCheck()
    End Sub

    Private Sub ButtonIgnoreAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIgnoreAll.Click
        m_ignoreAll.Add(m_word)
        ContinueCheck()
    End Sub

    Private Sub ButtonChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonChange.Click
        Dim cell As DataGridViewCell = m_grid.Rows(m_rowIndex).Cells(m_cellIndex)
        ReplaceWord(cell, CStr(cell.Value), TextBoxChangeTo.Text)
        ContinueCheck()
    End Sub

    ''' <summary>
    ''' Changes this word, and every later one spelt the same way, to the text in Change To.
    ''' </summary>
    Private Sub ButtonChangeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonChangeAll.Click
        Dim change As New ChangeAll
        change.Index = m_rowIndex
        change.BadWord = m_word
        change.NewWord = TextBoxChangeTo.Text
        m_changeAll.Add(change)

        Dim cell As DataGridViewCell = m_grid.Rows(m_rowIndex).Cells(m_cellIndex)
        ReplaceWord(cell, CStr(cell.Value), change.NewWord)
        ContinueCheck()
    End Sub

    Private Sub ListBoxSuggestions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxSuggestions.SelectedIndexChanged
        If ListBoxSuggestions.SelectedIndex < 0 Then Exit Sub
        TextBoxChangeTo.Text = CStr(ListBoxSuggestions.SelectedItem)
    End Sub

    Private Sub ListBoxSuggestions_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxSuggestions.DoubleClick
        If ListBoxSuggestions.SelectedIndex < 0 Then Exit Sub
        ButtonChange.PerformClick()
    End Sub

#End Region

End Class
End Namespace
