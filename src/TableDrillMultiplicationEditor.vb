' Dialog that lays out one ValuesTable as a grid of text boxes, one per cell in row-major order,
' so the box at row i and column j sits at control index i × ColumnCount + j and maps to the cell
' at that same index. Only the first row (column operands) and first column (row operands) are
' made editable, and leaving any box recomputes every product from those operands.
' UpdateValuesTable, called after the dialog closes, copies numeric box text back into the same
' ValuesTable object the form was built with.
Imports ZallaLor.MathResourceStudio.Math

Public Class TableDrillMultiplicationEditor

#Region " Class Members "

    Private _valuesTable As ValuesTable

#End Region

#Region " Properties "

    Public Property ValuesTable() As ValuesTable
        Get
            Return _valuesTable
        End Get
        Set(ByVal value As ValuesTable)
            _valuesTable = value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New(ByVal valuesTable As ValuesTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ValuesTable = valuesTable

        Setup(valuesTable)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim myTextBox As TableDrillTextBox

        ' Control 1 is the first column operand, so focus starts in the first editable box with
        ' the caret at its start.
        myTextBox = TryCast(tblLayout.Controls(1), TableDrillTextBox)
        If myTextBox IsNot Nothing Then
            myTextBox.Focus()
            myTextBox.SelectionStart = 0
            myTextBox.SelectionLength = 0
        End If

    End Sub

#End Region

#Region " Setup "

    Private Sub Setup(ByVal valuesTable As ValuesTable)
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim myTextBox As TableDrillTextBox
        Dim itemIndex As Integer = 0

        tblLayout.SuspendLayout()

        tblLayout.ColumnStyles.Clear()
        tblLayout.RowStyles.Clear()

        ' Each column is a fixed 30 pixels, and the width adds one pixel per column plus one; 11
        ' columns give 342 and a 412-wide form, while 3 columns give 94 and the form stays at its
        ' 200 minimum.
        tblLayout.ColumnCount = valuesTable.Columns

        For j = 0 To tblLayout.ColumnCount - 1
            tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
        Next
        tblLayout.Width = tblLayout.ColumnCount * 31 + 1

        If tblLayout.Width + 70 > 200 Then
            Me.Width = tblLayout.Width + 70
        Else
            Me.Width = 200
        End If

        tblLayout.RowCount = valuesTable.Rows
        For j = 0 To tblLayout.RowCount - 1
            tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next
        ' Rows are 20 pixels with the same one-pixel allowance, and the form adds 140; 11 rows
        ' give 232 and a 372-high form.
        tblLayout.Height = tblLayout.RowCount * 21 + 1

        Me.Height = tblLayout.Height + 140

        For i = 0 To tblLayout.RowCount - 1
            For j = 0 To tblLayout.ColumnCount - 1
                ' Boxes are added row by row, so itemIndex equals the control index later used by
                ' UpdateValuesTable and CalculateAnswers.
                myTextBox = New TableDrillTextBox(j, i, itemIndex)
                myTextBox.Text = CStr(valuesTable.Cells(itemIndex).Value)
                AddHandler myTextBox.KeyPress, AddressOf TextBox_KeyPress
                AddHandler myTextBox.Leave, AddressOf MyTextBox_Leave
                tblLayout.Controls.Add(myTextBox, j, i)
                itemIndex += 1
            Next
        Next

        ' Index i × ColumnCount is column 0 of row i, the row operand; starting at 1 skips the
        ' corner box.
        For i = 1 To tblLayout.RowCount - 1
            n = i * tblLayout.ColumnCount
            myTextBox = TryCast(tblLayout.Controls(n), TableDrillTextBox)
            If myTextBox IsNot Nothing Then
                myTextBox.ReadOnly = False
                myTextBox.ForeColor = System.Drawing.Color.Black
                myTextBox.TabStop = True
            End If
        Next

        For j = 1 To tblLayout.ColumnCount - 1
            myTextBox = TryCast(tblLayout.Controls(j), TableDrillTextBox)
            If myTextBox IsNot Nothing Then
                myTextBox.ReadOnly = False
                myTextBox.ForeColor = System.Drawing.Color.Black
                myTextBox.TabStop = True
            End If
        Next

        ' The corner box shows the multiplication symbol, and because that text is not numeric
        ' UpdateValuesTable leaves cell 0 unchanged.
        myTextBox = TryCast(tblLayout.Controls(0), TableDrillTextBox)
        If myTextBox IsNot Nothing Then
            myTextBox.Text = My.Resources.SymbolMultiplication
            myTextBox.ForeColor = System.Drawing.Color.Black
        End If

        tblLayout.ResumeLayout()

        Utilities.PauseForEvents(50)
    End Sub

    Public Function UpdateValuesTable() As ValuesTable
        Dim Index As Integer
        Dim i As Integer
        Dim j As Integer
        Dim myTextBox As TableDrillTextBox

        Try
            For i = 0 To tblLayout.RowCount - 1
                For j = 0 To tblLayout.ColumnCount - 1

                    myTextBox = TryCast(tblLayout.Controls(Index), TableDrillTextBox)
                    If myTextBox IsNot Nothing Then
                        If myTextBox.Text.Trim <> String.Empty AndAlso IsNumeric(myTextBox.Text) Then
                            ValuesTable.Cells(Index).Value = CInt(myTextBox.Text)
                        End If
                    End If

                    Index += 1
                Next
            Next
            Return ValuesTable
        Catch ex As IndexOutOfRangeException
            Exceptions.Handle(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Digits and control keys such as Backspace pass through; any other character, including a
    ''' minus sign or decimal point, is discarded.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim myTextBox As TableDrillTextBox
        Dim myNumber As Integer

        myTextBox = CType(sender, TableDrillTextBox)
        ' Text that does not parse as an Integer, including an empty box, becomes 0 so the CInt
        ' calls in CalculateAnswers do not fail on it.
        If Not Integer.TryParse(myTextBox.Text, myNumber) Then
            myTextBox.Text = CStr(0)
        End If
        CalculateAnswers()
    End Sub

    Private Sub CalculateAnswers()
        Dim Index As Integer
        Dim i As Integer
        Dim j As Integer
        Dim myTextBox As TableDrillTextBox
        Dim colValue As Integer
        Dim rowValue As Integer

        For i = 1 To tblLayout.RowCount - 1
            Index = i * tblLayout.ColumnCount

            myTextBox = TryCast(tblLayout.Controls(Index), TableDrillTextBox)
            If myTextBox IsNot Nothing Then
                rowValue = CInt(myTextBox.Text)
            End If

            For j = 1 To tblLayout.ColumnCount - 1

                myTextBox = TryCast(tblLayout.Controls(j), TableDrillTextBox)
                If myTextBox IsNot Nothing Then
                    colValue = CInt(myTextBox.Text)
                End If

                ' The product for row i and column j is at j + i × ColumnCount; with 4 columns,
                ' row 2 and column 3 land at index 11.
                myTextBox = TryCast(tblLayout.Controls(j + Index), TableDrillTextBox)
                myTextBox.Text = CStr(colValue * rowValue)

            Next
        Next

    End Sub

#End Region

End Class
