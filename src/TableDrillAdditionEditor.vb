Imports ZallaLor.MathResourceStudio.Math

''' <summary>
''' Dialog for one values table. Row 0 holds the column addends, column 0 holds the row addends,
''' cell 0 holds the symbol, and every other cell is a sum recalculated on edit.
''' </summary>
Public Class TableDrillAdditionEditor

    Private _valuesTable As ValuesTable
    Public Property ValuesTable() As ValuesTable
        Get
            Return _valuesTable
        End Get
        Set(ByVal value As ValuesTable)
            _valuesTable = value
        End Set
    End Property

    Public Sub New(ByVal valuesTable As ValuesTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.ValuesTable = valuesTable
        Me.Setup(valuesTable)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim myTextBox As TableDrillTextBox

        ' Control 1 is row 0, column 1, the first column addend, because controls are added row by
        ' row.
        myTextBox = TryCast(Me.tblLayout.Controls.Item(1), TableDrillTextBox)

        If Not myTextBox Is Nothing Then
            myTextBox.Focus()
            myTextBox.SelectionStart = 0
            myTextBox.SelectionLength = 0
        End If
    End Sub

    ''' <summary>
    ''' Controls are added row by row, so control index = row * ColumnCount + column = cell index.
    ''' The loops below and CalculateAnswers depend on this. For example, with 4 columns, row 2
    ''' column 1 is index 9.
    ''' </summary>
    Private Sub Setup(ByVal table As ValuesTable)
        Dim cellIndex As Integer
        Dim myTextBox As TableDrillTextBox

        Me.tblLayout.SuspendLayout()

        Me.tblLayout.ColumnStyles.Clear()
        Me.tblLayout.RowStyles.Clear()

        'COLUMNS
        'First set the number of columns
        Me.tblLayout.ColumnCount = table.Columns

        'Then add style as many times as necessary
        For j As Integer = 0 To Me.tblLayout.ColumnCount - 1
            Me.tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
        Next

        'Adjust the overall width
        Me.tblLayout.Width = (Me.tblLayout.ColumnCount * 31) + 1

        'Adjust the overall width of the editor
        If (Me.tblLayout.Width + 70) > 200 Then
            Me.Width = Me.tblLayout.Width + 70
        Else
            Me.Width = 200
        End If

        'ROWS
        Me.tblLayout.RowCount = table.Rows

        'Then add style as many times as necessary
        For j As Integer = 0 To Me.tblLayout.RowCount - 1
            Me.tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next

        'Adjust the overall height of the table
        Me.tblLayout.Height = (Me.tblLayout.RowCount * 21) + 1

        'Adjust the overall height of the editor
        Me.Height = Me.tblLayout.Height + 140

        'Setup the values and labels
        'Go through the rows
        For i As Integer = 0 To Me.tblLayout.RowCount - 1

            'Now go through the columns
            For j As Integer = 0 To Me.tblLayout.ColumnCount - 1
                'EDITABLE CELL
                myTextBox = New TableDrillTextBox(j, i, cellIndex)
                myTextBox.Text = table.Cells(cellIndex).Value
                AddHandler myTextBox.KeyPress, AddressOf MyTextBox_KeyPress
                AddHandler myTextBox.Leave, AddressOf MyTextBox_Leave

                'Add to table
                tblLayout.Controls.Add(myTextBox, j, i)

                cellIndex += 1
            Next
        Next

        'Set the editable fields
        'FIRST COLUMN - MAKE EDITABLE ALL BUT FIRST ROW
        For i As Integer = 1 To Me.tblLayout.RowCount - 1
            cellIndex = i * Me.tblLayout.ColumnCount
            myTextBox = TryCast(Me.tblLayout.Controls.Item(cellIndex), Global.ZallaLor.MathResourceStudio.TableDrillTextBox)

            If Not myTextBox Is Nothing Then
                myTextBox.ReadOnly = False
                myTextBox.ForeColor = Color.Black
                myTextBox.TabStop = True
            End If
        Next

        'FIRST ROW
        For j As Integer = 1 To Me.tblLayout.ColumnCount - 1
            myTextBox = TryCast(Me.tblLayout.Controls.Item(j), Global.ZallaLor.MathResourceStudio.TableDrillTextBox)

            If Not myTextBox Is Nothing Then
                myTextBox.ReadOnly = False
                myTextBox.ForeColor = Color.Black
                myTextBox.TabStop = True
            End If
        Next

        'Make the operation symbol visible
        myTextBox = TryCast(Me.tblLayout.Controls.Item(0), Global.ZallaLor.MathResourceStudio.TableDrillTextBox)

        If Not myTextBox Is Nothing Then
            myTextBox.Text = My.Resources.SymbolAddition
            myTextBox.ForeColor = Color.Black
        End If

        Me.tblLayout.ResumeLayout()

        Utilities.PauseForEvents(50)
    End Sub

    ''' <summary>
    ''' Only non-blank numeric text is stored. Any other text leaves that cell's previous value in
    ''' the table.
    ''' </summary>
    Public Function UpdateValuesTable() As ValuesTable
        Dim cellIndex As Integer
        Dim myTextBox As TableDrillTextBox

        'Go through rows and columns and store numbers
        For i As Integer = 0 To Me.tblLayout.RowCount - 1
            For j As Integer = 0 To Me.tblLayout.ColumnCount - 1
                myTextBox = TryCast(Me.tblLayout.Controls.Item(cellIndex), Global.ZallaLor.MathResourceStudio.TableDrillTextBox)

                If Not myTextBox Is Nothing Then
                    If Not myTextBox.Text.Trim = String.Empty AndAlso IsNumeric(myTextBox.Text) Then
                        ValuesTable.Cells(cellIndex).Value = CInt(myTextBox.Text)
                    End If
                End If

                cellIndex += 1
            Next
        Next

        Return ValuesTable
    End Function

    ''' <summary>
    ''' Only digits and control keys such as Backspace get through, so a minus sign cannot be typed.
    ''' </summary>
    Private Sub MyTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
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
        Dim parsedValue As Integer

        'If a textbox lost focus, process a few things
        myTextBox = CType(sender, TableDrillTextBox)

        'If no value, assume zero
        If Not Integer.TryParse(myTextBox.Text, parsedValue) Then
            myTextBox.Text = 0
        End If

        CalculateAnswers()
    End Sub

    ''' <summary>
    ''' Sum at (row i, column j) = row 0 header at column j + column 0 header at row i. For example,
    ''' with 4 columns, row 2 fills cells 9 to 11 from cells 1 to 3 plus cell 8. Sum cells are
    ''' always overwritten.
    ''' </summary>
    Private Sub CalculateAnswers()
        Dim myTextBox As TableDrillTextBox
        Dim cellIndex As Integer
        Dim signValue As Integer
        Dim numberValue As Integer

        'COLUMN ADDITION
        'Now go through the second row, second column and on
        For i As Integer = 1 To Me.tblLayout.RowCount - 1
            cellIndex = i * Me.tblLayout.ColumnCount
            myTextBox = TryCast(Me.tblLayout.Controls(cellIndex), TableDrillTextBox)

            If Not myTextBox Is Nothing Then
                signValue = CInt(myTextBox.Text)
            End If

            'Go through columns
            For j As Integer = 1 To Me.tblLayout.ColumnCount - 1
                'NORMAL CELL
                myTextBox = TryCast(Me.tblLayout.Controls.Item(j), TableDrillTextBox)

                If Not myTextBox Is Nothing Then
                    numberValue = CInt(myTextBox.Text)
                End If

                myTextBox = TryCast(Me.tblLayout.Controls(j + cellIndex), TableDrillTextBox)

                myTextBox.Text = numberValue + signValue
            Next
        Next
    End Sub
End Class
