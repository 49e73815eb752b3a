' Turns the document's data sections into display sections and pages, then draws one page at a
' time into the picture box bitmap at the current zoom. It also keeps the print document, the
' stored print settings and the page dimensions in step. BuildDocument rebuilds everything from
' DocumentData and draws through DrawPage, which creates the bitmap and the shared m_myGraphics
' only when the picture box has no image yet. Zoom and page-setup changes go through
' DrawPageWithResize, which always replaces both. Printer choices flow from MyPrintDocument into
' DocumentPages.PrintSettings and GlobalSettings via SetPrintSettings, and SetPageDimensions then
' derives the page and inside-margin sizes used by later layout and drawing.
Imports System.Text
Imports System.Xml.XPath
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Windows.Forms

Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.GlobalSettings
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.EventArgs
Imports System.Diagnostics

Namespace MyDocument
    Partial Public Class Document

#Region "display, print and build to display methods"
        ''' <summary>
        ''' Rebuilds the display model and the page list from scratch on every call, so nothing from
        ''' an earlier layout survives. Header and footer are constructed before the first page is
        ''' added, and every section is laid out before any of them is paginated.
        ''' </summary>
        Private Sub BuildDocument()
            DocumentDisplay.Sections.Clear()
            DocumentPages.Pages.Clear()

            DocumentPages.ConstructHeader(DocumentData.Properties.Header)
            DocumentPages.ConstructFooter(DocumentData.Properties.Footer)

            DocumentPages.AddNewPage()

            Dim dispSection As DisplaySection
            For Each docSection As DocData.Section In DocumentData.Sections
                ' Each display section is as wide as the printable inside width, so
                ' SetPageDimensions must already have run for the current paper and margins.
                dispSection = New DisplaySection(docSection.SectionType, DocumentPages.PageInsideWidth, docSection.Padding, docSection.Border, docSection.ColumnSpacing, docSection.ColumnWidth, docSection.Index, docSection.BackgroundColor)

                ' OneColumn and AutoColumn both put every element into column 0. Only TwoColumn
                ' looks at AssignedColumnIndex, and there any value other than 0, including
                ' negatives, goes to column 1.
                Select Case docSection.SectionType
                    Case SectionTypeEnumeration.OneColumn
                        For Each dataElement As DocData.Element In docSection.DataElements
                            dataElement.AddToDisplayColumn(dispSection.Columns(0))
                        Next dataElement
                    Case SectionTypeEnumeration.TwoColumn
                        For Each dataElement As DocData.Element In docSection.DataElements
                            If dataElement.AssignedColumnIndex = 0 Then
                                dataElement.AddToDisplayColumn(dispSection.Columns(0))
                            Else
                                dataElement.AddToDisplayColumn(dispSection.Columns(1))
                            End If
                        Next dataElement
                    Case SectionTypeEnumeration.AutoColumn
                        For Each dataElement As DocData.Element In docSection.DataElements
                            dataElement.AddToDisplayColumn(dispSection.Columns(0))
                        Next dataElement
                End Select

                DocumentDisplay.Sections.Add(dispSection)
            Next docSection

            ' Numbering runs once all display sections exist but before any of them is split
            ' across pages.
            SetDocumentNumbering()

            For Each dispSection In DocumentDisplay.Sections
                DocumentPages.AddDisplaySectionToPages(dispSection)
            Next dispSection

            ' Keeps the current page on screen when it still exists; if the rebuilt document is
            ' shorter, it falls back to the last page. For example, index 5 with 3 pages becomes
            ' 2.
            If Not IsValidPageIndex(CurrentPageIndex) Then
                CurrentPageIndex = DocumentPages.Pages.Count - 1
            End If

            DrawPage(CurrentPageIndex)
            DoDocumentChanged()
            ShowDuplicatesWarning()
        End Sub
        ''' <summary>
        ''' Checks only the upper bound, so a negative index passes. When the test fails, the
        ''' function ends without a Return, and VB yields the default False.
        ''' </summary>
        Private Function IsValidPageIndex(ByVal pageIndex As Integer) As Boolean
            If pageIndex <= DocumentPages.Pages.Count - 1 Then
                Return True
            End If
        End Function
        ''' <summary>
        ''' Draws a page into the existing bitmap when there is one. The bitmap and m_myGraphics are
        ''' built here only on the first draw, so a zoom change made after that has no effect here
        ''' and must go through DrawPageWithResize.
        ''' </summary>
        Private Sub DrawPage(ByVal pageIndex As Integer)
            If DocInterface.PicBoxDisplay.Image Is Nothing Then
                'Set the scale back to 25% if it is less than 25%
                If DocumentZoom < 0.25 Then
                    DocumentZoom = 0.25
                End If

                'Define the new image size
                Dim ImageSize As New Size

                ' At zoom 0.5, a page width of 850 gives 425 and a height of 1100 gives 550. Both
                ' are inside the allowed ranges, so that size is used as is.
                ImageSize.Width = CInt(DocumentPages.PageWidth * DocumentZoom)
                ImageSize.Height = CInt(DocumentPages.PageHeight * DocumentZoom)

                ' Outside 175 to 3000 pixels wide, the image falls back to 425 by 550. For
                ' example, 850 at zoom 4 gives 3400, which triggers it. The fallback height of 550
                ' always passes the height test below.
                If ImageSize.Width < 175 Or ImageSize.Width > 3000 Then
                    'PicBoxDisplay.Image At that scale width would be too small or big
                    ImageSize.Width = 425
                    ImageSize.Height = 550
                End If

                If ImageSize.Height < 200 Or ImageSize.Height > 4000 Then
                    'PicBoxDisplay.Image At that scale height would be too small or big
                    ImageSize.Width = 425
                    ImageSize.Height = 550
                End If

                ' Creating a Bitmap throws ArgumentException when the size cannot be allocated, so
                ' the fixed 425 by 550 size is retried instead.
                Try
                    DocInterface.PicBoxDisplay.Image = New Bitmap(ImageSize.Width, ImageSize.Height)
                Catch ex As ArgumentException
                    ImageSize.Width = 425
                    ImageSize.Height = 550

                    DocInterface.PicBoxDisplay.Image = New Bitmap(ImageSize.Width, ImageSize.Height)
                End Try

                DocInterface.PicBoxDisplay.Size = ImageSize

                ' Places the margin button 10 pixels below and 10 pixels to the right of the
                ' picture box, so it tracks the image size.
                DocInterface.ButtonBottomMargin.Top = DocInterface.PicBoxDisplay.Top + DocInterface.PicBoxDisplay.Height + 10
                DocInterface.ButtonBottomMargin.Left = DocInterface.PicBoxDisplay.Left + DocInterface.PicBoxDisplay.Width + 10

                ' This Graphics stays tied to this bitmap and is reused by every later DrawPage
                ' call until DrawPageWithResize replaces it.
                m_myGraphics = Graphics.FromImage(DocInterface.PicBoxDisplay.Image)
            End If


            m_myGraphics.Clear(Drawing.Color.White)
            ' Clearing to white first stops the previous page from showing through, because the
            ' same bitmap is redrawn for each page.
            DocumentPages.Pages(pageIndex).Draw(m_myGraphics, 0, 0, DocumentZoom, m_answerKey, False)

            ' A freshly opened saved document draws its initial selection outline; otherwise the
            ' outline follows the active element.
            If OpeningSavedDocument Then
                DrawInitialActiveElementSurround(m_myGraphics, CSng(DocumentZoom), pageIndex)
            Else
                DrawActiveElementSurround(m_myGraphics, CSng(DocumentZoom), pageIndex)
            End If

            DocInterface.PicBoxDisplay.Show()
            DocInterface.PicBoxDisplay.Refresh()
        End Sub
        ''' <summary>
        ''' Used whenever the image size may change, after a zoom or a page setup. It always
        ''' allocates a new bitmap sized from the current zoom, with the same clamping and fallbacks
        ''' as DrawPage, then rebuilds m_myGraphics on it.
        ''' </summary>
        Private Sub DrawPageWithResize(ByVal pageNumber As Integer)
            If DocumentZoom < 0.25 Then
                DocumentZoom = 0.25
            End If

            'Define the new image size
            Dim imageSize As New Size
            Dim imageWidthNew As Integer = CInt(DocumentPages.PageWidth * DocumentZoom)
            Dim imageHeightNew As Integer = CInt(DocumentPages.PageHeight * DocumentZoom)

            If imageWidthNew < 175 Or imageWidthNew > 3000 Then
                'PicBoxDisplay.Image At that scale width would be too small or big
                imageWidthNew = 425
                imageHeightNew = 550
            End If

            If imageHeightNew < 200 Or imageHeightNew > 4000 Then
                'PicBoxDisplay.Image At that scale height would be too small or big
                imageWidthNew = 425
                imageHeightNew = 550
            End If

            imageSize.Width = imageWidthNew
            imageSize.Height = imageHeightNew

            ' The old image is held so it can be disposed only after the picture box has been
            ' given the new one, so the control never shows a disposed bitmap.
            Dim oldImage As Drawing.Image = DocInterface.PicBoxDisplay.Image
            Try
                DocInterface.PicBoxDisplay.Image = New Bitmap(imageSize.Width, imageSize.Height)
            Catch ex As ArgumentException
                imageSize.Width = 425
                imageSize.Height = 550

                DocInterface.PicBoxDisplay.Image = New Bitmap(imageSize.Width, imageSize.Height)
            End Try

            DocInterface.PicBoxDisplay.Size = imageSize

            DocInterface.ButtonBottomMargin.Top = DocInterface.PicBoxDisplay.Top + DocInterface.PicBoxDisplay.Height + 10
            DocInterface.ButtonBottomMargin.Left = DocInterface.PicBoxDisplay.Left + DocInterface.PicBoxDisplay.Width + 10

            ' The old Graphics draws on the old bitmap, so it is released before the bitmap it
            ' belongs to.
            If m_myGraphics IsNot Nothing Then
                m_myGraphics.Dispose()
            End If
            ' The identity check guards against disposing the image the picture box is now
            ' showing.
            If oldImage IsNot Nothing AndAlso oldImage IsNot DocInterface.PicBoxDisplay.Image Then
                oldImage.Dispose()
            End If
            m_myGraphics = Graphics.FromImage(DocInterface.PicBoxDisplay.Image)

            m_myGraphics.Clear(Drawing.Color.White)
            DocumentPages.Pages(pageNumber).Draw(m_myGraphics, 0, 0, DocumentZoom, m_answerKey, False)

            If OpeningSavedDocument Then
                DrawInitialActiveElementSurround(m_myGraphics, CSng(DocumentZoom), pageNumber)
            Else
                DrawActiveElementSurround(m_myGraphics, CSng(DocumentZoom), pageNumber)
            End If

            DocInterface.PicBoxDisplay.Show()
            DocInterface.PicBoxDisplay.Refresh()
        End Sub

#End Region

#Region "Printing, page setup "
        ''' <summary>
        ''' GetPrinter returning an empty string skips loading printer values into MyPrintDocument.
        ''' SetPageDimensions still runs from whatever DocumentPages.PrintSettings already holds.
        ''' </summary>
        Public Sub GetPrintSettings()
            Dim printerName As String = GetPrinter()
            If printerName <> String.Empty Then
                GetInstalledPrinterSettings(printerName)
            End If

            SetPageDimensions()
        End Sub
        ''' <summary>
        ''' Pushes the stored print settings into MyPrintDocument for the named printer. It works in
        ''' the opposite direction to SetPrintSettings, which reads back from MyPrintDocument.
        ''' </summary>
        Public Sub GetInstalledPrinterSettings(ByVal printerName As String)
            MyPrintDocument.PrinterSettings.PrinterName = printerName
            MyPrintDocument.PrintController = New StandardPrintController()
            MyPrintDocument.DocumentName = "Math Resource Studio"

            Try
                MyPrintDocument.DefaultPageSettings.Landscape = DocumentPages.PrintSettings.Landscape

                MyPrintDocument.DefaultPageSettings.Margins.Left = DocumentPages.PrintSettings.MarginsLeft
                MyPrintDocument.DefaultPageSettings.Margins.Top = DocumentPages.PrintSettings.MarginsTop
                MyPrintDocument.DefaultPageSettings.Margins.Right = DocumentPages.PrintSettings.MarginsRight
                MyPrintDocument.DefaultPageSettings.Margins.Bottom = DocumentPages.PrintSettings.MarginsBottom
            Catch ex As Exception
                'don't worry if you couldn't set the landscape or margin values
                'they will be reset from the printsettings object when the page
                'setup is chosen.
            End Try

            Try
                ' The first paper size whose name matches the stored name is applied. Its width
                ' and height are copied back, and the bounds are swapped for landscape, so 850 by
                ' 1100 in landscape gives bounds of 1100 by 850. If no name matches, the stored
                ' size and bounds are left unchanged.
                For Each pSize As PaperSize In MyPrintDocument.PrinterSettings.PaperSizes
                    If pSize.PaperName = DocumentPages.PrintSettings.PaperName Then
                        MyPrintDocument.DefaultPageSettings.PaperSize = pSize

                        DocumentPages.PrintSettings.PaperWidth = MyPrintDocument.DefaultPageSettings.PaperSize.Width
                        DocumentPages.PrintSettings.PaperHeight = MyPrintDocument.DefaultPageSettings.PaperSize.Height

                        If DocumentPages.PrintSettings.Landscape Then
                            DocumentPages.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.PaperHeight
                            DocumentPages.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.PaperWidth
                        Else
                            DocumentPages.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.PaperWidth
                            DocumentPages.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.PaperHeight
                        End If
                        Exit For
                    End If
                Next pSize
            Catch ex As System.Drawing.Printing.InvalidPrinterException
            Catch ex As AccessViolationException
            End Try

            Try
                ' A paper source is applied only when its name matches the stored one. Printer
                ' errors are swallowed so the rest of the setup continues.
                For Each pSource As PaperSource In MyPrintDocument.PrinterSettings.PaperSources
                    If pSource.SourceName = DocumentPages.PrintSettings.PaperSourceName Then
                        MyPrintDocument.DefaultPageSettings.PaperSource = pSource
                        Exit For
                    End If
                Next pSource
            Catch ex As System.Drawing.Printing.InvalidPrinterException
            Catch ex As AccessViolationException
            Catch ex As IndexOutOfRangeException
            End Try
        End Sub
        ''' <summary>
        ''' Opens the standard page setup dialog over MyPrintDocument. Only on OK with a supported
        ''' paper size are the stored settings, the page dimensions and the on-screen image updated.
        ''' </summary>
        Friend Sub PageSetup()
            If Not (PrinterInstalled()) Then
                ShowWarningMessage("At least one printer must be installed to access the page setup.")
                Return
            End If

            Dim ps As New PageSetupDialog

            ps.Document = MyPrintDocument

            'if the user is using metric units then convert the MyPrintDocument.DefaultPageSettings.Margins 
            'values for display purposes, they are converted back if the dialog is cancelled
            'NOTE: The user can be using Metric units even if they have a non metric nationality.  This is because
            '      you can switch in windows preferences for measuernments from centimeters to inches.  Therefore
            '      you will always want to do the following conversion if the user is using metric measurements
            '      regardless of their nationality.
            If RegionInfo.CurrentRegion.IsMetric Then
                ' Converts the margins to hundredths of a millimetre before the dialog shows them.
                ' The cancel branch converts them back so the stored values keep their original
                ' unit.
                ps.PageSettings.Margins = PrinterUnitConvert.Convert(ps.PageSettings.Margins, PrinterUnit.ThousandthsOfAnInch, PrinterUnit.HundredthsOfAMillimeter)
            End If

            Try
                If ps.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim paperName As String
                    Dim rawKind As Integer = ps.PrinterSettings.DefaultPageSettings.PaperSize.RawKind
                    paperName = ps.PrinterSettings.DefaultPageSettings.PaperSize.PaperName
                    ' Paper with RawKind 256 or 223, or named "Custom" or "Custom...", is refused.
                    ' The early Return skips SetPrintSettings and SetPageDimensions, so the stored
                    ' settings and the layout stay as they were.
                    If rawKind = 256 Or _
                    rawKind = 223 Or _
                    paperName = "Custom" Or _
                    paperName = "Custom..." Then
                        ShowWarningMessage("The selected custom paper size is not supported.")
                        Return
                    End If

                    'set the global printer setting so the last modified printer gets loaded on startup
                    GlobalSettings.PrintSettings.PrinterName = ps.PrinterSettings.PrinterName


                    ' The dialog's choices are copied into MyPrintDocument before SetPrintSettings
                    ' reads them back out. Reversing this order would store the old values.
                    MyPrintDocument.PrinterSettings = ps.PrinterSettings
                    MyPrintDocument.DefaultPageSettings = ps.PageSettings

                    SetPrintSettings()
                    SetPageDimensions()

                    ' Listeners are told to refresh before the page image is resized to the new
                    ' paper dimensions.
                    OnDocumentRefresh(Me, New MyEventArgs)

                    DrawPageWithResize(CurrentPageIndex)
                Else
                    If RegionInfo.CurrentRegion.IsMetric Then
                        ps.PageSettings.Margins = PrinterUnitConvert.Convert(ps.PageSettings.Margins, PrinterUnit.HundredthsOfAMillimeter, PrinterUnit.ThousandthsOfAnInch)
                    End If
                End If
            Catch ex As System.Drawing.Printing.InvalidPrinterException
                ShowWarningMessage("Printer is invalid or not installed. At least one valid printer must be installed to access the page setup.")
            End Try
        End Sub
        ''' <summary>
        ''' Copies each value from MyPrintDocument into both the document's print settings and the
        ''' global ones. Each value has its own Try, so a failure reading one property leaves the
        ''' others still copied and that one unchanged.
        ''' </summary>
        Private Sub SetPrintSettings()
            Try
                DocumentPages.PrintSettings.PrinterName = MyPrintDocument.DefaultPageSettings.PrinterSettings.PrinterName
            Catch ex As Exception
            End Try
            Try
                DocumentPages.PrintSettings.PaperName = MyPrintDocument.DefaultPageSettings.PaperSize.PaperName
            Catch ex As Exception
            End Try
            Try
                DocumentPages.PrintSettings.PaperSourceName = MyPrintDocument.DefaultPageSettings.PaperSource.SourceName
            Catch ex As Exception
            End Try
            Try
                DocumentPages.PrintSettings.PaperWidth = MyPrintDocument.DefaultPageSettings.PaperSize.Width
            Catch ex As Exception
            End Try
            Try
                DocumentPages.PrintSettings.PaperHeight = MyPrintDocument.DefaultPageSettings.PaperSize.Height
            Catch ex As Exception
            End Try
            Try
                ' The bounds are read from DefaultPageSettings.Bounds here, rather than worked out
                ' from the paper size and orientation as GetInstalledPrinterSettings does.
                DocumentPages.PrintSettings.BoundsWidth = MyPrintDocument.DefaultPageSettings.Bounds.Width
            Catch ex As Exception
            End Try
            Try
                DocumentPages.PrintSettings.BoundsHeight = MyPrintDocument.DefaultPageSettings.Bounds.Height
            Catch ex As Exception
            End Try
            Try
                DocumentPages.PrintSettings.Landscape = MyPrintDocument.DefaultPageSettings.Landscape
            Catch ex As Exception
            End Try
            Try
                DocumentPages.PrintSettings.MarginsLeft = MyPrintDocument.DefaultPageSettings.Margins.Left
            Catch ex As Exception
            End Try
            Try
                DocumentPages.PrintSettings.MarginsTop = MyPrintDocument.DefaultPageSettings.Margins.Top
            Catch ex As Exception
            End Try
            Try
                DocumentPages.PrintSettings.MarginsRight = MyPrintDocument.DefaultPageSettings.Margins.Right
            Catch ex As Exception
            End Try
            Try
                DocumentPages.PrintSettings.MarginsBottom = MyPrintDocument.DefaultPageSettings.Margins.Bottom
            Catch ex As Exception
            End Try

            '----------------------------------------------------------
            'set the global printer setting
            Try
                GlobalSettings.PrintSettings.PrinterName = MyPrintDocument.DefaultPageSettings.PrinterSettings.PrinterName
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.PaperName = MyPrintDocument.DefaultPageSettings.PaperSize.PaperName
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.PaperSourceName = MyPrintDocument.DefaultPageSettings.PaperSource.SourceName
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.PaperWidth = MyPrintDocument.DefaultPageSettings.PaperSize.Width
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.PaperHeight = MyPrintDocument.DefaultPageSettings.PaperSize.Height
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.BoundsWidth = MyPrintDocument.DefaultPageSettings.Bounds.Width
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.BoundsHeight = MyPrintDocument.DefaultPageSettings.Bounds.Height
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.Landscape = MyPrintDocument.DefaultPageSettings.Landscape
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.MarginsLeft = MyPrintDocument.DefaultPageSettings.Margins.Left
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.MarginsTop = MyPrintDocument.DefaultPageSettings.Margins.Top
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.MarginsRight = MyPrintDocument.DefaultPageSettings.Margins.Right
            Catch ex As Exception
            End Try
            Try
                GlobalSettings.PrintSettings.MarginsBottom = MyPrintDocument.DefaultPageSettings.Margins.Bottom
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Derives the page and printable-area sizes from the stored bounds and margins. For
        ''' example, a width of 850 with left and right margins of 100 gives PageInsideLeft 100,
        ''' PageInsideRight 750 and PageInsideWidth 650. A height of 1100 with top and bottom
        ''' margins of 100 gives PageInsideHeight 900.
        ''' </summary>
        Private Sub SetPageDimensions()
            DocumentPages.PageWidth = DocumentPages.PrintSettings.BoundsWidth
            DocumentPages.PageHeight = DocumentPages.PrintSettings.BoundsHeight

            DocumentPages.PageInsideLeft = DocumentPages.PrintSettings.MarginsLeft
            DocumentPages.PageInsideRight = DocumentPages.PageWidth - DocumentPages.PrintSettings.MarginsRight
            DocumentPages.PageInsideTop = DocumentPages.PrintSettings.MarginsTop
            DocumentPages.PageInsideWidth = DocumentPages.PageWidth - DocumentPages.PageInsideLeft - DocumentPages.PrintSettings.MarginsRight
            DocumentPages.PageInsideHeight = DocumentPages.PageHeight - DocumentPages.PageInsideTop - DocumentPages.PrintSettings.MarginsBottom
        End Sub
        ''' <summary>
        ''' A zoom change alters the bitmap size, so it needs the resize path rather than DrawPage.
        ''' </summary>
        Friend Sub DrawAfterZoom(ByVal zoom As Decimal)
            DocumentZoom = zoom
            DrawPageWithResize(CurrentPageIndex)
        End Sub
        ''' <summary>
        ''' Each move method redraws only when the index actually changes. The guards keep
        ''' CurrentPageIndex between 0 and the last page, and DrawPage can reuse the bitmap because
        ''' the page size is unchanged.
        ''' </summary>
        Friend Sub MoveFirstPage()
            If CurrentPageIndex > 0 Then
                CurrentPageIndex = 0
                DrawPage(CurrentPageIndex)
            End If
        End Sub
        Friend Sub MovePreviousPage()
            If CurrentPageIndex > 0 Then
                CurrentPageIndex -= 1
                DrawPage(CurrentPageIndex)
            End If
        End Sub
        Friend Sub MoveNextPage()
            If CurrentPageIndex < DocumentPages.Pages.Count - 1 Then
                CurrentPageIndex += 1
                DrawPage(CurrentPageIndex)
            End If
        End Sub
        Friend Sub MoveLastPage()
            If CurrentPageIndex < DocumentPages.Pages.Count - 1 Then
                CurrentPageIndex = DocumentPages.Pages.Count - 1
                DrawPage(CurrentPageIndex)
            End If
        End Sub

#End Region


#Region "Printer Changed Event Handler"
        ''' <summary>
        ''' After the new printer settings are assigned, the stored margins are written back onto
        ''' the default page settings, so SetPrintSettings reads back the document's margins. Unlike
        ''' PageSetup, this handler refreshes listeners but does not redraw the page itself.
        ''' </summary>
        Private Sub OnPrinterChanged(ByVal sender As Object, ByVal e As PrinterChangeEventArgs)
            MyPrintDocument.PrinterSettings = e.PrinterSettings
            MyPrintDocument.DefaultPageSettings.Margins.Left = DocumentPages.PrintSettings.MarginsLeft
            MyPrintDocument.DefaultPageSettings.Margins.Top = DocumentPages.PrintSettings.MarginsTop
            MyPrintDocument.DefaultPageSettings.Margins.Right = DocumentPages.PrintSettings.MarginsRight
            MyPrintDocument.DefaultPageSettings.Margins.Bottom = DocumentPages.PrintSettings.MarginsBottom

            SetPrintSettings()
            SetPageDimensions()
            OnDocumentRefresh(Me, New MyEventArgs)
        End Sub

#End Region
    End Class
End Namespace
