Imports System.Drawing.Printing

''' <summary>
''' The program's print dialog, used by Document.Print: the printer, the range of pages, odd or
''' even pages, and the number of worksheet and answer key copies. Set PrintDoc and PagesCount
''' before showing it; OK writes the printer, the range and collation into PrintDoc.
''' </summary>
Public Class PrintDialog

    ''' <summary>
    ''' Raised when another printer is chosen, with PrintDoc's printer settings for it, so the
    ''' document can lay its pages out for that printer's paper.
    ''' </summary>
    Public Event OnPrinterChanged As EventHandler(Of EventArgs.PrinterChangeEventArgs)

    Private _printDoc As PrintDocument
    Private _pagesCount As Integer = 1
    ' Keeps filling the printer list from counting as a change of printer.
    Private m_blockPrinterEvent As Boolean

    Public Property PrintDoc() As PrintDocument
        Get
            Return _printDoc
        End Get
        Set(ByVal value As PrintDocument)
            _printDoc = value
        End Set
    End Property

    Public Property PagesCount() As Integer
        Get
            Return _pagesCount
        End Get
        Set(ByVal value As Integer)
            _pagesCount = value
        End Set
    End Property

    Public ReadOnly Property OddPages() As Boolean
        Get
            Return RadioButtonOddPages.Checked
        End Get
    End Property

    Public ReadOnly Property EvenPages() As Boolean
        Get
            Return RadioButtonEvenPages.Checked
        End Get
    End Property

    ''' <summary>
    ''' Short, the type of PrinterSettings.Copies, which Document.Print sets from it.
    ''' </summary>
    Public ReadOnly Property DocumentCopies() As Short
        Get
            Return CShort(NumericUpDownDocumentCopies.Value)
        End Get
    End Property

    Public ReadOnly Property KeyCopies() As Short
        Get
            Return CShort(NumericUpDownKeyCopies.Value)
        End Get
    End Property

    ''' <summary>
    ''' Lists the installed printers with the document's own selected, and starts the copy counts
    ''' from ApplicationSettings.PrintCopySettings. With no printer installed the list is empty and
    ''' printing reports that no printer is available.
    ''' </summary>
    Private Sub PrintDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_blockPrinterEvent = True
        ComboBoxPrinters.Items.Clear()
        Try
            For Each printerName As String In PrinterSettings.InstalledPrinters
                ComboBoxPrinters.Items.Add(printerName)
            Next
        Catch ex As System.ComponentModel.Win32Exception
        End Try
        If PrintDoc IsNot Nothing Then
            ComboBoxPrinters.SelectedIndex = ComboBoxPrinters.Items.IndexOf(PrintDoc.PrinterSettings.PrinterName)
        End If
        m_blockPrinterEvent = False

        Dim lastPage As Integer = System.Math.Max(1, PagesCount)
        NumericUpDownFromPage.Maximum = lastPage
        NumericUpDownToPage.Maximum = lastPage
        NumericUpDownFromPage.Value = 1
        NumericUpDownToPage.Value = lastPage
        RadioButtonAllPages.Checked = True
        RadioButtonBothPages.Checked = True

        Dim copySettings As PrintCopySettings = ApplicationSettings.PrintCopySettings
        NumericUpDownDocumentCopies.Value = System.Math.Max(NumericUpDownDocumentCopies.Minimum, System.Math.Min(NumericUpDownDocumentCopies.Maximum, copySettings.Documents))
        NumericUpDownKeyCopies.Value = System.Math.Max(NumericUpDownKeyCopies.Minimum, System.Math.Min(NumericUpDownKeyCopies.Maximum, copySettings.Keys))
        CheckBoxCollate.Checked = copySettings.Collate
        CheckBoxSaveCopySettings.Checked = copySettings.SaveCopySettings
    End Sub

    Private Sub ComboBoxPrinters_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxPrinters.SelectedIndexChanged
        If m_blockPrinterEvent OrElse PrintDoc Is Nothing OrElse ComboBoxPrinters.SelectedIndex < 0 Then Return
        PrintDoc.PrinterSettings.PrinterName = ComboBoxPrinters.SelectedItem.ToString()
        RaiseEvent OnPrinterChanged(Me, New EventArgs.PrinterChangeEventArgs(PrintDoc.PrinterSettings))
    End Sub

    Private Sub RadioButtonPages_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonPages.CheckedChanged
        NumericUpDownFromPage.Enabled = RadioButtonPages.Checked
        NumericUpDownToPage.Enabled = RadioButtonPages.Checked
    End Sub

    ''' <summary>
    ''' Document.Print steps two pages at a time from FromPage for odd or even pages of a document
    ''' of more than one page, so FromPage is moved to the first page of the chosen kind.
    ''' </summary>
    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Dim fromPage As Integer = 1
        Dim toPage As Integer = System.Math.Max(1, PagesCount)
        If RadioButtonPages.Checked Then
            fromPage = CInt(NumericUpDownFromPage.Value)
            toPage = CInt(NumericUpDownToPage.Value)
            If fromPage > toPage Then
                Utilities.ShowWarningMessage("The first page must not come after the last page.")
                Return
            End If
        End If
        If PagesCount > 1 AndAlso OddPages AndAlso fromPage Mod 2 = 0 Then fromPage += 1
        If PagesCount > 1 AndAlso EvenPages AndAlso fromPage Mod 2 = 1 Then fromPage += 1
        ' A range of one page of the other kind, e.g. page 3 with even pages, has nothing to print.
        If fromPage > toPage Then
            Utilities.ShowWarningMessage("There is no page of the chosen kind in this range.")
            Return
        End If

        If PrintDoc IsNot Nothing Then
            PrintDoc.PrinterSettings.FromPage = fromPage
            PrintDoc.PrinterSettings.ToPage = toPage
            PrintDoc.PrinterSettings.Collate = CheckBoxCollate.Checked
        End If

        Dim copySettings As PrintCopySettings = ApplicationSettings.PrintCopySettings
        copySettings.SaveCopySettings = CheckBoxSaveCopySettings.Checked
        If CheckBoxSaveCopySettings.Checked Then
            copySettings.Documents = CInt(NumericUpDownDocumentCopies.Value)
            copySettings.Keys = CInt(NumericUpDownKeyCopies.Value)
            copySettings.Collate = CheckBoxCollate.Checked
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
