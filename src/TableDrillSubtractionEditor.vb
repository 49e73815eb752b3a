' Shows a dialog that lays out a values table as a grid of text boxes, lets the user edit the
' header row and header column, and recomputes every body cell as column header minus row header.
' The constructor keeps the caller's ValuesTable by reference and calls Setup, which adds one text
' box per cell in row-major order so that a control's index in tblLayout.Controls equals its cell
' index; every later lookup relies on that. Each text box's Leave handler recalculates the body,
' and UpdateValuesTable copies the grid back into that same table after the dialog closes.
Option Strict On

Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio.Math


Public Class TableDrillSubtractionEditor

#Region "Properties"

    Public Property ValuesTable() As ValuesTable
        Set(ByVal value As ValuesTable)
            Me._valuesTable = value
        End Set
        Get
            Return Me._valuesTable
        End Get
    End Property
    ''' <summary>
    ''' Same instance the exercise holds, so UpdateValuesTable writes into the exercise's own table
    ''' rather than into a copy.
    ''' </summary>
    Private _valuesTable As ValuesTable

#End Region

#Region "Constructor"

    Public Sub New(ByVal valuesTable As ValuesTable)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Initialize variables (copy instance by reference).
        Me.ValuesTable = valuesTable

        'Run form setup code.
        Setup(valuesTable)

    End Sub

#End Region


#Region "Methods"

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        'Local variables.
        Dim textbox As TableDrillTextBox

        ' Control 1 is the first column header in row 0 and the first editable box, since control
        ' 0 holds the operator symbol.
        textbox = TryCast(Me.tblLayout.Controls.Item(1), TableDrillTextBox)
        If textbox IsNot Nothing Then
            textbox.Focus()
            textbox.SelectionStart = 0
            textbox.SelectionLength = 0
        End If

    End Sub

    Private Sub Setup(ByVal table As ValuesTable)

        'Local variables.
        Dim textbox As TableDrillTextBox
        Dim cellAbs As Integer
        Dim colItem As Integer
        Dim rowItem As Integer

        'Set up layout.
        Me.tblLayout.SuspendLayout()

        'Clear layout.
        Me.tblLayout.ColumnStyles.Clear()
        Me.tblLayout.RowStyles.Clear()

        'Set fixed column widths.
        Me.tblLayout.ColumnCount = table.Columns
        For colItem = 0 To (Me.tblLayout.ColumnCount - 1) Step 1
            Me.tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
        Next colItem

        'Set fixed table width based on fixed column widths.
        'Size the table large enough to show everything well.
        'Set dialog width based on fixed table width.
        Me.tblLayout.Width = ((Me.tblLayout.ColumnCount * 31) + 1)
        ' Table width is 31 pixels per column plus 1, and the dialog adds 70 with a floor of 200;
        ' for example, 5 columns give a 156-pixel table and a 226-pixel dialog, while 3 columns
        ' give 94 and the 200 minimum.
        If ((Me.tblLayout.Width + 70) > 200) Then
            Me.Width = (Me.tblLayout.Width + 70)
        Else
            Me.Width = 200
        End If

        'Set fixed row heights.
        Me.tblLayout.RowCount = table.Rows
        For rowItem = 0 To (Me.tblLayout.RowCount - 1) Step 1
            Me.tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next rowItem

        'Set fixed height based on initial row number.
        'Set fixed table height based on fixed row heights.
        'Size the table large enough to show everything well
        'Set dialog height based on fixed table height.
        Me.tblLayout.Height = ((Me.tblLayout.RowCount * 21) + 1)
        ' Table height is 21 pixels per row plus 1, and the dialog adds 140 with no minimum.
        Me.Height = (Me.tblLayout.Height + 140)

        'Add fields.
        For rowItem = 0 To (Me.tblLayout.RowCount - 1) Step 1
            For colItem = 0 To (Me.tblLayout.ColumnCount - 1) Step 1
                ' cellAbs runs 0, 1, 2 and on across each row in turn, matching both the table's
                ' cell order and the order in which controls are added.
                textbox = New TableDrillTextBox(colItem, rowItem, cellAbs)
                textbox.Text = CStr(table.Cells(cellAbs).Value)
                AddHandler textbox.KeyPress, AddressOf MyTextBox_KeyPress
                AddHandler textbox.Leave, AddressOf MyTextBox_Leave
                Me.tblLayout.Controls.Add(textbox, colItem, rowItem)
                cellAbs += 1
            Next colItem
        Next rowItem

        'Make column one fields editable.
        For rowItem = 1 To (Me.tblLayout.RowCount - 1) Step 1
            ' The first box of each row after row 0 is that row's header, at index row times
            ' column count.
            cellAbs = (rowItem * Me.tblLayout.ColumnCount)
            textbox = TryCast(Me.tblLayout.Controls.Item(cellAbs), TableDrillTextBox)
            If textbox IsNot Nothing Then
                textbox.ReadOnly = False
                textbox.ForeColor = Color.Black
                textbox.TabStop = True
            End If
        Next rowItem

        'Make row one fields editable.
        For colItem = 1 To (Me.tblLayout.ColumnCount - 1) Step 1
            textbox = TryCast(Me.tblLayout.Controls.Item(colItem), TableDrillTextBox)
            If textbox IsNot Nothing Then
                textbox.ReadOnly = False
                textbox.ForeColor = Color.Black
                textbox.TabStop = True
            End If
        Next colItem

        'Set the operator symbol.
        textbox = TryCast(Me.tblLayout.Controls.Item(0), TableDrillTextBox)
        If textbox IsNot Nothing Then
            textbox.Text = My.Resources.SymbolSubtraction
            textbox.ForeColor = Color.Black
        End If

        Me.tblLayout.ResumeLayout()
        Utilities.PauseForEvents(50)

    End Sub

    Public Function UpdateValuesTable() As ValuesTable

        'Local variables.
        Dim cellItem As Integer
        Dim innerItem As Integer
        Dim outerItem As Integer
        Dim textbox As TableDrillTextBox

        Try

            cellItem = 0
            For outerItem = 0 To (Me.tblLayout.RowCount - 1) Step 1
                For innerItem = 0 To (Me.tblLayout.ColumnCount - 1) Step 1
                    textbox = TryCast(Me.tblLayout.Controls(cellItem), TableDrillTextBox)
                    ' Blank or non-numeric text leaves the table cell's existing value unchanged.
                    If textbox IsNot Nothing AndAlso Not (textbox.Text.Trim = String.Empty) AndAlso IsNumeric(textbox.Text) Then
                        Me.ValuesTable.Cells(cellItem).Value = CInt(textbox.Text)
                    End If
                    cellItem += 1
                Next innerItem
            Next outerItem

            Return Me.ValuesTable
        Catch ex As IndexOutOfRangeException
            ' Nothing is returned when grid and table indexes disagree, and Edit treats that as no
            ' change.
            Exceptions.Handle(ex)
            Return Nothing
        End Try

    End Function


#End Region


#Region "Events"

    Private Sub MyTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Only digit characters and control keys such as Backspace get through; every other key
        ' press is swallowed.
        If Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Text that does not parse as an Integer is reset to 0, so that CalculateAnswers can convert
    ''' it with CInt.
    ''' </summary>
    Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

        'Local variables.
        Dim textbox As TableDrillTextBox
        Dim result As Integer

        'Get the textbox from the sender variable.
        textbox = CType(sender, TableDrillTextBox)

        'Test the textbox value.
        If Not Integer.TryParse(textbox.Text, result) Then textbox.Text = CStr(0)

        'Calculate.
        CalculateAnswers()

    End Sub

    Private Sub CalculateAnswers()

        'Local variables.
        Dim textbox As TableDrillTextBox
        Dim abs As Integer
        Dim value As Integer
        Dim base As Integer

        ' For row r and column c, the body cell at r * ColumnCount + c gets column header minus
        ' row header; with 4 columns, a row-2 header of 7 at control 8 and a column-3 header of 15
        ' at control 3 put 8 into control 11.
        For outer As Integer = 1 To (Me.tblLayout.RowCount - 1) Step 1
            abs = (outer * Me.tblLayout.ColumnCount)
            textbox = TryCast(Me.tblLayout.Controls(abs), TableDrillTextBox)
            If textbox IsNot Nothing Then base = CInt(textbox.Text)
            For inner As Integer = 1 To (Me.tblLayout.ColumnCount - 1) Step 1
                textbox = TryCast(Me.tblLayout.Controls(inner), TableDrillTextBox)
                If textbox IsNot Nothing Then value = CInt(textbox.Text)
                textbox = TryCast(Me.tblLayout.Controls((inner + abs)), TableDrillTextBox)
                textbox.Text = CStr(value - base)
            Next inner
        Next outer

    End Sub

#End Region

End Class
