' Dialog for editing one values table of a division drill. Setup lays out one text box per cell in
' row-major order, so control index r × ColumnCount + c is also the cell index at row r, column c.
' Row 0 holds dividends and column 0 holds divisors; these header boxes are made editable. Leaving
' any box recomputes the interior as integer quotients. UpdateValuesTable copies the box contents
' back into the table it was given.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio.Math

''' <Summary>Provides an user interface for editing values tables</Summary>
Partial Public Class TableDrillDivisionEditor
  Private _valuesTable As ValuesTable
  Public Property ValuesTable() As ValuesTable
    Get
      Return _valuesTable
    End Get
    Set(ByVal Value As ValuesTable)
      _valuesTable = Value
    End Set
  End Property

  Public Sub New(ByVal valuesTable As ValuesTable)
    MyBase.New()
    InitializeComponent()
    Me.ValuesTable = valuesTable
    Setup(valuesTable)
  End Sub

  Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    ' Control 1 is row 0, column 1, the first dividend box, which takes focus with nothing
    ' selected.
    Dim textBox As TableDrillTextBox = TryCast(tblLayout.Controls(1), TableDrillTextBox)
    If Not (textBox Is Nothing) Then
      textBox.Focus()
      textBox.SelectionStart = 0
      textBox.SelectionLength = 0
    End If
  End Sub

  Private Sub Setup(ByVal valuesTable As ValuesTable)
    tblLayout.SuspendLayout()
    tblLayout.ColumnStyles.Clear()
    tblLayout.RowStyles.Clear()

    tblLayout.ColumnCount = valuesTable.Columns
    For count As Integer = 0 To tblLayout.ColumnCount - 1
      tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
    Next
    ' Each 30-pixel column is counted as 31, plus one overall. With 6 columns the grid is 187 wide
    ' and the form 257; with 4 columns the grid is 125 and the form stays at its 200 minimum.
    tblLayout.Width = (tblLayout.ColumnCount * 31) + 1
    If ((tblLayout.Width + 70) > 200) Then Me.Width = tblLayout.Width + 70 Else Me.Width = 200

    tblLayout.RowCount = valuesTable.Rows
    For count As Integer = 0 To tblLayout.RowCount - 1
      tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
    Next
    ' Rows follow the same rule at 20 pixels each, and the form adds 140 to the grid height.
    tblLayout.Height = (tblLayout.RowCount * 21) + 1
    Me.Height = tblLayout.Height + 140

    Dim counterVar As Integer = 0
    Dim myTextBox As TableDrillTextBox
    For row As Integer = 0 To tblLayout.RowCount - 1
      For column As Integer = 0 To tblLayout.ColumnCount - 1
        myTextBox = New TableDrillTextBox(column, row, counterVar)
        ' counterVar numbers the cells in the same order the controls are added, which keeps
        ' control and cell indexes aligned for later lookups by index.
        myTextBox.Text = CStr(valuesTable.Cells(counterVar).Value)
        AddHandler myTextBox.KeyPress, AddressOf TextBox_KeyPress
        AddHandler myTextBox.Leave, AddressOf MyTextBox_Leave
        tblLayout.Controls.Add(myTextBox, column, row)
        counterVar += 1 'Increment counter
      Next
    Next

    Dim PlaceHolder As Integer
    ' Starting at 1 skips the corner cell. Only the column-0 divisor boxes and, in the next loop,
    ' the row-0 dividend boxes are set editable and made tab stops.
    For row As Integer = 1 To tblLayout.RowCount - 1
      PlaceHolder = row * tblLayout.ColumnCount
      myTextBox = TryCast(tblLayout.Controls(PlaceHolder), TableDrillTextBox)
      If Not (myTextBox Is Nothing) Then
        myTextBox.ReadOnly = False
        myTextBox.ForeColor = Color.Black
        myTextBox.TabStop = True
      End If
    Next

    For column As Integer = 1 To tblLayout.ColumnCount - 1
      myTextBox = TryCast(tblLayout.Controls(column), TableDrillTextBox)
      If Not (myTextBox Is Nothing) Then
        myTextBox.ReadOnly = False
        myTextBox.ForeColor = Color.Black
        myTextBox.TabStop = True
      End If
    Next

    myTextBox = TryCast(tblLayout.Controls(0), TableDrillTextBox)
    ' The corner box shows the text from GetHorizontalDivisionFormat in place of a value.
    If Not (myTextBox Is Nothing) Then myTextBox.Text = Math.Utilities.GetHorizontalDivisionFormat() : myTextBox.ForeColor = Color.Black
    tblLayout.ResumeLayout()
    Utilities.PauseForEvents(50)
  End Sub

  Public Function UpdateValuesTable() As ValuesTable
    Try
      Dim myCounter As Integer
      Dim myTextBox As TableDrillTextBox

      For row As Integer = 0 To tblLayout.RowCount - 1
        For column As Integer = 0 To tblLayout.ColumnCount - 1
          ' Blank or non-numeric boxes leave their cell untouched. An index error is handled and
          ' yields Nothing, which Edit treats as a failed edit.
          myTextBox = TryCast(tblLayout.Controls(myCounter), TableDrillTextBox)
          'Update the values
          If Not (myTextBox Is Nothing) AndAlso myTextBox.Text.Trim() <> String.Empty AndAlso IsNumeric(myTextBox.Text) Then
            Me.ValuesTable.Cells(myCounter).Value = CInt(myTextBox.Text)
          End If
          myCounter += 1
        Next
      Next
      Return Me.ValuesTable

    Catch exception As IndexOutOfRangeException
      Exceptions.Handle(exception)
      Return Nothing
    End Try
  End Function

  Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
    Dim isAllowed As Boolean = True
    ' isAllowed is always True, so these branches test whether the key is a digit or a control key
    ' such as Backspace. Every other key is swallowed.
    If isAllowed = Char.IsNumber(e.KeyChar) Then
      'Its a number
      e.Handled = False
    ElseIf isAllowed = Char.IsControl(e.KeyChar) Then
      'Its a control character
      e.Handled = False
    Else
      e.Handled = True
    End If
  End Sub

  Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim currentTextBox As TableDrillTextBox = DirectCast(sender, TableDrillTextBox)

    If currentTextBox.Text.Trim() = My.Resources.NumericValue0 Then
      currentTextBox.Text = My.Resources.NumericValue1
    End If

    Dim blankCounter As Integer
    ' Any text that is not an integer, including an empty box, becomes 1.
    If Not (Integer.TryParse(currentTextBox.Text, blankCounter)) Then
      currentTextBox.Text = CStr(1) 'Not a number so set to 1
    End If

    ' A value in column 0 is a divisor, so a zero there is raised to 1.
    If (currentTextBox.Column = 0) AndAlso (currentTextBox.Text = CStr(0)) Then
      currentTextBox.Text = CStr(1)
    End If
    CalculateAnswers()
  End Sub

  Private Sub CalculateAnswers()
    Dim placeHolder2 As Integer
    Dim firstNumber As Integer
    Dim secondNumber As Integer
    Dim myTextBox As TableDrillTextBox
    For row As Integer = 1 To tblLayout.RowCount - 1
      ' Row r's divisor sits at control r × ColumnCount, each column's dividend at control c in
      ' row 0, and the answer at control r × ColumnCount + c.
      placeHolder2 = row * tblLayout.ColumnCount

      'Get second operand from column zero
      myTextBox = TryCast(tblLayout.Controls(placeHolder2), TableDrillTextBox)
      If Not (myTextBox Is Nothing) Then
        secondNumber = CInt(myTextBox.Text)
      End If

      'Calculate answers
      For column As Integer = 1 To tblLayout.ColumnCount - 1
        myTextBox = TryCast(tblLayout.Controls(column), TableDrillTextBox)
        If Not (myTextBox Is Nothing) Then
          firstNumber = CInt(myTextBox.Text)
        End If
        myTextBox = TryCast(tblLayout.Controls(column + placeHolder2), TableDrillTextBox)
        ' Integer division drops the remainder, so dividend 47 over divisor 5 gives 9. When either
        ' operand is 0, the answer box keeps its text.
        If Not (firstNumber = 0) And Not (secondNumber = 0) Then
          myTextBox.Text = CStr(firstNumber \ secondNumber) 'Backslash operator gets whole number part only
        End If
      Next
    Next
  End Sub

End Class
