' Prints the document's pages and saves the active data section as a design group file. Print gets
' the user's choices from a print dialog and starts one framework print job per batch of copies.
' It shares m_printKey, m_printPageCount and m_evenOrOddPages with the PrintPage handler, which
' draws one page per event and decides whether the job goes on. SaveDesignGroup shows a thumbnail
' in a naming form and creates a .dsg file in a documents subfolder. WriteDesignGroup then fills
' that file with XML holding application info, the active section and its thumbnail.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.My.Resources
Imports ZallaLor.MathResourceStudio.EventArgs
Imports ZallaLor.MathResourceStudio.Properties

Namespace MyDocument
Partial Public Class Document


#Region " Print "


    Public Sub Print()

        ' OkToPrint is False only in evaluation or light mode when some element can't be printed
        ' there; the user can still answer Yes and print anyway.
        If Not OkToPrint() AndAlso _
            ShowWarningMessageYesNo("Only the Quick Facts, Match-Ups, Table Drill Addition, Table Drill Multiplication, and Counting Table exercise sets can be printed without banners in the evaluation edition." & vbCrLf & vbCrLf & "Continue with printing?") = Windows.Forms.DialogResult.No _
        Then
            Exit Sub
        End If

        Dim dialog As New PrintDialog
        ' A StandardPrintController prints without the framework's own progress dialog.
        MyPrintDocument.PrintController = New Printing.StandardPrintController
        ' The page range defaults to every page; these values are 1-based, while the PrintPage
        ' handler counts pages from 0 and compares against ToPage.
        MyPrintDocument.PrinterSettings.MinimumPage = 1
        MyPrintDocument.PrinterSettings.MaximumPage = DocumentPages.Pages.Count
        MyPrintDocument.PrinterSettings.FromPage = 1
        MyPrintDocument.PrinterSettings.ToPage = DocumentPages.Pages.Count

        dialog.PrintDoc = MyPrintDocument
        dialog.Text = LabelPrint
        dialog.PagesCount = DocumentPages.Pages.Count

        ' Lets the document react when the user picks another printer in the dialog.
        AddHandler dialog.OnPrinterChanged, AddressOf OnPrinterChanged

        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor

            ' Hiding the dialog and pausing briefly lets the window repaint before the blocking
            ' print calls start.
            dialog.Hide()
            PauseForEvents(50)

            ' With a single page there is nothing to skip, so odd/even stepping is only turned on
            ' for multi-page documents.
            If DocumentPages.Pages.Count > 1 Then
                If dialog.OddPages Or dialog.EvenPages Then
                    m_evenOrOddPages = True
                Else
                    m_evenOrOddPages = False
                End If
            Else : m_evenOrOddPages = False
            End If

            ' Reads the print document back from the dialog so its printer, range and settings are
            ' the ones the user picked.
            MyPrintDocument = dialog.PrintDoc
            MyPrintDocument.OriginAtMargins = True

            If Not dialog.CheckBoxRegenerate.Checked Then 'If regenerate isn't checked then we just go through the motions...

                ' A printer that reports more than one copy handles copies itself, so each batch
                ' needs only one Print call with Copies set.
                If MyPrintDocument.PrinterSettings.MaximumCopies > 1 Then 'The printer can copy so we'll use the dialog value to tell it how many

                    Try
                        ' Document copies print with the key flag off; the PrintPage handler
                        ' passes this flag to each page's Draw.
                        m_printKey = False
                        If dialog.DocumentCopies > 0 Then
                            MyPrintDocument.PrinterSettings.Copies = dialog.DocumentCopies
                            ' Before every Print call the counter is set to the 0-based index of
                            ' FromPage, e.g. FromPage 3 gives 2, because the handler only resets
                            ' it to 0 when a job ends.
                            m_printPageCount = MyPrintDocument.PrinterSettings.FromPage - 1
                            Try
                                ' DoEvents lets the UI process pending messages between jobs.
                                MyPrintDocument.Print()
                                Application.DoEvents()
                            Catch ex As Win32Exception
                                ' The first print failure stops every remaining copy and key
                                ' batch.
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            Catch ex As SEHException
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            Catch ex As AccessViolationException
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            Catch ex As DivideByZeroException
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            End Try
                        End If

                        ' Key copies go out as a separate job after the document copies, with the
                        ' key flag on.
                        If dialog.KeyCopies > 0 Then
                            m_printKey = True
                            MyPrintDocument.PrinterSettings.Copies = dialog.KeyCopies
                            m_printPageCount = MyPrintDocument.PrinterSettings.FromPage - 1
                            Try
                                MyPrintDocument.Print()
                                Application.DoEvents()
                            Catch ex As Win32Exception
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            Catch ex As SEHException
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            Catch ex As AccessViolationException
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            Catch ex As DivideByZeroException
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            End Try
                        End If

                    Catch ex As Printing.InvalidPrinterException
                        ' A missing or invalid printer is caught around both batches and reported
                        ' as a warning.
                        ShowWarningMessage(MessagePrinterNotAvailable)
                        Exit Sub
                    End Try

                Else 'the printer ignores copy information so we have to recall print
                    Try
                        ' This printer ignores the copy count, so Copies is pinned to 1 and Print
                        ' is called once per copy. For example, 3 document copies and 2 key copies
                        ' give five separate jobs.
                        MyPrintDocument.PrinterSettings.Copies = CShort(1)
                        If dialog.DocumentCopies > 0 Then
                            For index As Integer = 0 To dialog.DocumentCopies - 1
                                m_printKey = False
                                m_printPageCount = MyPrintDocument.PrinterSettings.FromPage - 1
                                Try
                                    MyPrintDocument.Print()
                                    Application.DoEvents()
                                Catch ex As Win32Exception
                                    ShowErrorMessage(MessagePrintError)
                                    Exit Sub
                                Catch ex As SEHException
                                    ShowErrorMessage(MessagePrintError)
                                    Exit Sub
                                Catch ex As AccessViolationException
                                    ShowErrorMessage(MessagePrintError)
                                    Exit Sub
                                Catch ex As DivideByZeroException
                                    ShowErrorMessage(MessagePrintError)
                                    Exit Sub
                                End Try
                            Next
                        End If

                        If dialog.KeyCopies > 0 Then
                            For index As Integer = 0 To dialog.KeyCopies - 1
                                m_printKey = True
                                m_printPageCount = MyPrintDocument.PrinterSettings.FromPage - 1
                                Try
                                    MyPrintDocument.Print()
                                    Application.DoEvents()
                                Catch ex As Win32Exception
                                    ShowErrorMessage(MessagePrintError)
                                    Exit Sub
                                Catch ex As SEHException
                                    ShowErrorMessage(MessagePrintError)
                                    Exit Sub
                                Catch ex As AccessViolationException
                                    ShowErrorMessage(MessagePrintError)
                                    Exit Sub
                                Catch ex As DivideByZeroException
                                    ShowErrorMessage(MessagePrintError)
                                    Exit Sub
                                End Try
                            Next
                        End If
                    Catch ex As Printing.InvalidPrinterException
                        ShowWarningMessage(MessagePrinterNotAvailable)
                        Exit Sub
                    End Try
                End If

            End If

            ' Regenerate prints each document copy followed by its keys, then builds new sets
            ' before the next copy.
            If dialog.CheckBoxRegenerate.Checked Then 'Regenerate is checked and we not only have to call print but we also need to regenerate after each print call

                ' One copy per job, so each regenerated set is printed exactly once.
                MyPrintDocument.PrinterSettings.Copies = CShort(1)
                MyPrintDocument.PrinterSettings.Collate = True

                Try
                    If dialog.DocumentCopies > 0 Then
                        ' With 2 document copies and 1 key copy the order is document, key,
                        ' GenerateSets, document, key, so each key matches the sheet printed just
                        ' before it.
                        For index As Integer = 0 To dialog.DocumentCopies - 1
                            m_printKey = False
                            m_printPageCount = MyPrintDocument.PrinterSettings.FromPage - 1
                            Try
                                MyPrintDocument.Print()
                                Application.DoEvents()
                            Catch ex As Win32Exception
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            Catch ex As SEHException
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            Catch ex As AccessViolationException
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            Catch ex As DivideByZeroException
                                ShowErrorMessage(MessagePrintError)
                                Exit Sub
                            End Try

                            If dialog.KeyCopies > 0 Then
                                For i2 As Integer = 0 To dialog.KeyCopies - 1
                                    m_printKey = True
                                    m_printPageCount = MyPrintDocument.PrinterSettings.FromPage - 1
                                    Try
                                        MyPrintDocument.Print()
                                        Application.DoEvents()
                                    Catch ex As Win32Exception
                                        ShowErrorMessage(MessagePrintError)
                                        Exit Sub
                                    Catch ex As SEHException
                                        ShowErrorMessage(MessagePrintError)
                                        Exit Sub
                                    Catch ex As AccessViolationException
                                        ShowErrorMessage(MessagePrintError)
                                        Exit Sub
                                    Catch ex As DivideByZeroException
                                        ShowErrorMessage(MessagePrintError)
                                        Exit Sub
                                    End Try
                                Next
                            End If

                            ' No regeneration after the last copy, so the sets left on screen are
                            ' the ones that were printed last.
                            If index <> dialog.DocumentCopies - 1 Then
                                GenerateSets()
                            End If
                        Next
                    End If

                Catch ex As Printing.InvalidPrinterException
                    ShowWarningMessage(MessagePrinterNotAvailable)
                    Exit Sub
                End Try
            End If
        End If

        ' Reached after printing finishes and also when the dialog is cancelled.
        dialog.Close()
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Outside evaluation and light modes printing is always allowed. Otherwise every element in
    ''' every section must allow it, and a document with no elements passes.
    ''' </summary>
    Private Function OkToPrint() As Boolean
        If Not (GlobalSettings.Evaluation OrElse GlobalSettings.Light) Then Return True

        For Each dataSection As Section In DocumentData.Sections
            For Each dataElement As Element In dataSection.DataElements
                If Not dataElement.OkToPrintForEvaluation Then Return False
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Called once per page while a Print job runs; m_printPageCount carries the page position from
    ''' one call to the next.
    ''' </summary>
    Private Sub MyPrintDocument_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs) Handles MyPrintDocument.PrintPage
        Dim x As Integer = e.PageSettings.Margins.Left
        Dim y As Integer = e.PageSettings.Margins.Top

        Try
            ' Draws the page at scale 1, using the key flag set by Print to choose between the
            ' document and the key.
            DocumentPages.Pages(m_printPageCount).Draw(e.Graphics, x, y, 1, m_printKey, True)
        Catch ex As ArgumentOutOfRangeException
            e.HasMorePages = False
            m_printPageCount = 0
            Exit Sub
        Catch ex As DivideByZeroException
            e.HasMorePages = False
            m_printPageCount = 0
            Exit Sub
        End Try

        ' Odd/even printing skips every other page, e.g. FromPage 2 and ToPage 5 prints indexes 1
        ' and 3, i.e. pages 2 and 4.
        If m_evenOrOddPages Then
            m_printPageCount += 2
        Else
            m_printPageCount += 1
        End If

        'Check for multiple pages
        If m_printPageCount < MyPrintDocument.PrinterSettings.ToPage Then
            ' The counter now holds the 0-based index of the next page while ToPage is 1-based, so
            ' "less than" means that page is still in range. With ToPage 3, drawing index 2 moves
            ' the counter to 3, which ends the job.
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            ' Resetting here leaves the counter at 0 for the next job if the caller doesn't set
            ' it.
            m_printPageCount = 0
        End If
    End Sub

#End Region

#Region "Design Groups"

    ''' <summary>
    ''' Returns True only when a .dsg file was created and written. A missing documents path, a
    ''' folder that can't be created, a cancelled form or a failed file create all return False.
    ''' </summary>
    Public Function SaveDesignGroup() As Boolean

        'save the settings
        Dim documentsPath As String = GlobalSettings.AcquireValriTecDocumentsPath()
        ' An empty documents path ends the save without any message.
        If documentsPath = String.Empty Then Return False
        Dim designObjectPath As String = documentsPath & "\Design Objects"

        ' The subfolder is created on first use; each failure shows its reason and ends the save.
        If Not Directory.Exists(designObjectPath) Then
            Try
                Directory.CreateDirectory(designObjectPath)
            Catch ex As UnauthorizedAccessException
                ShowWarningMessage("Failed to create the design objects folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As NotSupportedException
                ShowWarningMessage("Failed to create the design objects folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As ArgumentException
                ShowWarningMessage("Failed to create the design objects folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As PathTooLongException
                ShowWarningMessage("Failed to create the design objects folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As DirectoryNotFoundException
                ShowWarningMessage("Failed to create the design objects folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As IOException
                ShowWarningMessage("Failed to create the design objects folder in personal documents folder. Reason: " & ex.Message)
                Return False
            End Try
        End If

        ' Stays Nothing when no segment on the current page belongs to the active section, and the
        ' form then shows no picture.
        Dim thumb As Image = Nothing

        ' We can find the page of interest since the active element is probably on it.
        For Each segment As PageSectionSegment In DocumentPages.Pages(CurrentPageIndex).SectionSegments
            ' Only the first segment of the active section on the current page is used for the
            ' preview.
            If segment.SectionIndex = AcquireActiveDataSection.Index Then
                thumb = GetDesignGroupThumbnail(segment, DocumentZoom)
                Exit For
            End If
        Next

        Dim designObjectForm As FormAddDesignObject = New FormAddDesignObject

        designObjectForm.PictureBox.Image = thumb

        Dim result As Windows.Forms.DialogResult = designObjectForm.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            ' The file name is taken straight from the form's text box; File.Create overwrites an
            ' existing file of the same name.
            Dim fullPath As String = designObjectPath & "\" & designObjectForm.TextBoxName.Text & ".dsg"
            Dim fs As FileStream

            'create the file
            Try
                ' Any failure to create the file returns False without showing a message.
                fs = File.Create(fullPath)
            Catch ex As ArgumentNullException
                Return False
            Catch ex As ArgumentException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            Catch ex As NotSupportedException
                Return False
            Catch ex As DirectoryNotFoundException
                Return False
            Catch ex As PathTooLongException
                Return False
            Catch ex As FileNotFoundException
                Return False
            Catch ex As IOException
                Return False
            End Try

            'write the file
            WriteDesignGroup(fs)

            'close the file
            fs.Close()

            ' Reached only after the file was created and WriteDesignGroup ran.
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Writes indented UTF-16 XML: comments, then a DesignGroup root holding application info, a
    ''' Sections element with only the active section, and the thumbnail. It closes the stream
    ''' itself and always returns True.
    ''' </summary>
    Private Function WriteDesignGroup(ByVal fs As FileStream) As Boolean
        Dim writer As XmlTextWriter

        ' Encoding.Unicode writes UTF-16 little-endian.
        writer = New XmlTextWriter(fs, Encoding.Unicode)
        writer.Formatting = Formatting.Indented
        writer.Indentation = 4

        writer.WriteStartDocument()

        ' These comments are written before the root element, at the top of the file.
        writer.WriteComment(TextCompanyWebsite)
        writer.WriteComment(TextCompanyEmail)
        writer.WriteComment(MessageXMLWarning)

        ' The root and its child elements are written in the same namespace URI.
        writer.WriteStartElement("DesignGroup", "http://www.zallalor.com")

        ' Write the application info
        writer = WriteApplicationInfo(writer)

        ' The Sections wrapper holds just one section here, the one that is active when the save
        ' runs.
        writer.WriteStartElement("Sections", "http://www.zallalor.com")

        ' Each writing helper returns the writer it was given, so reassigning keeps one writer
        ' through the whole file.
        writer = AcquireActiveDataSection.WriteElement(writer)

        ' Closes Sections before the thumbnail, so the thumbnail becomes a sibling of Sections
        ' under DesignGroup.
        writer.WriteEndElement()

        'write the thumbnail
        writer = WriteDesignGroupThumbnail(writer)

        'write the ending element associated with the DesignGroup element
        writer.WriteEndElement()

        'write the end of the document
        writer.WriteEndDocument()
        ' Flushing before the stream closes makes sure the buffered XML reaches the file.
        writer.Flush()
        fs.Close()

        Return True
    End Function

    ''' <summary>
    ''' Searches the current page for the active section's segment, as SaveDesignGroup does, and
    ''' builds the thumbnail again rather than reusing the preview. A Thumbnail element holding a
    ''' base64 image is written only when an image comes back; either way the same writer is
    ''' returned.
    ''' </summary>
    Private Function WriteDesignGroupThumbnail(ByVal writer As XmlTextWriter) As XmlTextWriter
        Dim thumbnail As Image = Nothing

        ' Find the page of interest. Hopefully the active element is on it.
        For Each segment As PageSectionSegment In DocumentPages.Pages(CurrentPageIndex).SectionSegments
            If segment.SectionIndex = AcquireActiveDataSection.Index Then
                thumbnail = GetDesignGroupThumbnail(segment, DocumentZoom)

                If thumbnail IsNot Nothing Then
                    writer.WriteStartElement("Thumbnail", "http://www.zallalor.com")
                    writer.WriteElementString("image", XmlUtilities.ImageToBase64String(thumbnail))
                    writer.WriteEndElement()
                End If

                ' Stops at the first matching segment, so at most one Thumbnail element is
                ' written.
                Return writer
            End If
        Next

        ' No segment of the active section on the current page means no Thumbnail element in the
        ' file.
        Return writer
    End Function

#End Region

End Class
End Namespace
