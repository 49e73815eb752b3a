' Builds a grid for arithmetic tables. Row 0 and column 0 hold header numbers, and each inner cell
' combines its row header with its column header. The usual order is Build, then SetRowValues and
' SetColumnValues, then one of AddValues, SubtractValues, MultiplyValues or DivideValues.
' SetCountingValues instead fills every cell with a running sequence. All cells live in one flat
' row-major collection, and Columns sets the stride. WriteDataToXml and ReadDataFromXml save and
' restore the settings and cell values in a fixed element order.
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums

Namespace Math
    Public Class ValuesTable
        Implements ICloneable

#Region " Private Variables "
        Private _instructions As String = String.Empty
        Private _columns As Integer ' Number of Columns
        Private _rows As Integer ' # of rows
        ''' <summary>
        ''' Row-major, so cell (row, column) sits at row * Columns + column. It is only meaningful
        ''' after Build, which keeps it in step with Rows and Columns.
        ''' </summary>
        Private _cells As New TCollection(Of ValuesCell) ' Collection of Type ValuesCell
        Private _operation As OperationsEnumeration
        Private _countFrom As Integer
        Private _countBy As Integer
#End Region

#Region " Properties "
        Public Property Instructions() As String
            Get
                Return Me._instructions
            End Get
            Set(ByVal Value As String)
                Me._instructions = Value
            End Set
        End Property

        Public Property Columns() As Integer
            Get
                Return Me._columns
            End Get
            Set(ByVal Value As Integer)
                Me._columns = Value
            End Set
        End Property

        Public Property Rows() As Integer
            Get
                Return Me._rows
            End Get
            Set(ByVal Value As Integer)
                Me._rows = Value
            End Set
        End Property

        Public ReadOnly Property Cells() As TCollection(Of ValuesCell)
            Get
                Return Me._cells
            End Get
        End Property

        Public Property Operation() As OperationsEnumeration
            Get
                Return Me._operation
            End Get
            Set(ByVal Value As OperationsEnumeration)
                Me._operation = Value
            End Set
        End Property

        Public Property CountFrom() As Integer
            Get
                Return Me._countFrom
            End Get
            Set(ByVal Value As Integer)
                Me._countFrom = Value
            End Set
        End Property

        Public Property CountBy() As Integer
            Get
                Return Me._countBy
            End Get
            Set(ByVal Value As Integer)
                Me._countBy = Value
            End Set
        End Property
#End Region

#Region " Methods "
        ''' <summary>
        ''' Clears the collection and recreates Rows * Columns blank cells in row-major order.
        ''' Example: with 3 columns and 2 rows, cell (1,2) lands at index 5. Zero or negative sizes
        ''' leave no cells.
        ''' </summary>
        Public Sub Build(ByVal operation As OperationsEnumeration, ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
            Me.Operation = operation
            ' Clear cells collection
            Me.Cells.Clear()
            Me.Columns = numberOfColumns
            Me.Rows = numberOfRows
            For r As Integer = 0 To Me.Rows - 1
                For c As Integer = 0 To Me.Columns - 1
                    Dim cell As New ValuesCell
                    cell.RowIndex = r
                    cell.ColumnIndex = c
                    Me.Cells.Add(cell)
                Next
            Next
        End Sub

        ''' <summary>
        ''' The flat index is row * Columns + column. Example: row 2, column 1 in a 4-column table
        ''' gives index 9. Column must stay below Columns, because a larger column silently maps
        ''' into the next row.
        ''' </summary>
        Private Function GetCellValue(ByVal row As Integer, ByVal column As Integer) As Integer
            ' Get the value of the cell on row x, column y
            ' Set the index
            Dim Index As Integer = row * Me.Columns + column
            Return Me.Cells(Index).Value
        End Function

        ''' <summary>
        ''' The remainder defaults to 0, so every operation except DivideValues clears any remainder
        ''' left by an earlier division.
        ''' </summary>
        Private Sub SetCellValue(ByVal row As Integer, ByVal column As Integer, ByVal value As Integer, Optional ByVal remainder As Integer = 0)
            ' Set the value of the cell on row x, column y
            ' Set the index
            Dim Index As Integer = row * Me.Columns + column

            ' Set the value
            Me.Cells(Index).Value = value
            Me.Cells(Index).Remainder = remainder
        End Sub

        ''' <summary>
        ''' Fills column 0 of rows 1 to Rows-1 with values drawn from rangeLow to rangeHigh
        ''' inclusive; the +1 is there because Random.Next excludes its upper bound. It tries to
        ''' keep the values distinct, then orders them as requested.
        ''' </summary>
        Public Sub SetRowValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer, ByVal random As Random, ByVal order As OrderEnumeration)
            ' Setting the rows
            ' Find unique values using the IsDuplicate function

            Dim counter As Integer
            Dim NotDupe As Boolean
            Dim NewValue As Integer
            Dim currentValues() As Integer = Nothing

            ' Make sure to skip first row (column 0)
            For r As Integer = 0 To Me.Rows - 2
                NotDupe = True
                counter = 0
                ' Used to make sure there's no inifinite loop
                ' when there are many cells and a small range.
                Do
                    NewValue = random.Next(rangeLow, rangeHigh + 1)

                    If IsDuplicate(NewValue, currentValues) = False Then
                        ReDim Preserve currentValues(r)
                        currentValues(r) = NewValue
                        NotDupe = False
                        Exit Do
                    End If

                    counter += 1

                Loop Until counter > 100

                ' NotDupe is still True only when all 101 draws collided with earlier values.
                If NotDupe = True Then
                    ReDim Preserve currentValues(r)
                    currentValues(r) = NewValue
                End If
            Next

            ' Both sorted orders sort ascending first, and Descending is produced by reading the
            ' array backwards. Any other order keeps the draw order. Sorting needs Rows of at
            ' least 2, since otherwise currentValues stays Nothing.
            If order = OrderEnumeration.Ascending OrElse order = OrderEnumeration.Descending Then
                Array.Sort(currentValues)
            End If

            If order = OrderEnumeration.Descending Then
                ' Starts at the largest value, so row 1 gets the biggest header and the values
                ' fall down the column.
                Dim c As Integer = currentValues.Length - 1
                ' Make sure to skip first row (column 0)
                For index As Integer = 1 To Me.Rows - 1
                    ' set the index
                    ' set the value
                    Me.SetCellValue(index, 0, currentValues(c), 0)
                    ' move to previous column
                    c -= 1
                Next
            Else
                Dim c As Integer = 0
                ' Make sure to skip first row (column 0)
                For index As Integer = 1 To Me.Rows - 1
                    Me.SetCellValue(index, 0, currentValues(c), 0)
                    c += 1
                Next
            End If
        End Sub

        ''' <summary>
        ''' Mirrors SetRowValues for row 0. It fills columns 1 to Columns-1 with distinct values
        ''' from the inclusive range and applies the same sorting and retry rules.
        ''' </summary>
        Public Sub SetColumnValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer, ByVal random As Random, ByVal order As OrderEnumeration)
            ' Setting the columns
            ' Find unique values using the IsDuplicate function

            Dim counter As Integer
            Dim NotDupe As Boolean
            Dim NewValue As Integer
            Dim currentValues() As Integer = Nothing

            For c As Integer = 0 To Me.Columns - 2
                ' NotDupe is never cleared on success here. The block after the loop therefore
                ' always runs and stores NewValue again, which on success is the value just
                ' accepted.
                NotDupe = True
                counter = 0

                Do
                    NewValue = random.Next(rangeLow, rangeHigh + 1)

                    If IsDuplicate(NewValue, currentValues) = False Then
                        ReDim Preserve currentValues(c)
                        currentValues(c) = NewValue
                        Exit Do
                    End If

                    counter += 1
                Loop Until counter > 100

                If NotDupe = True Then
                    ReDim Preserve currentValues(c)
                    currentValues(c) = NewValue
                End If
            Next

            If order = OrderEnumeration.Ascending OrElse order = OrderEnumeration.Descending Then
                Array.Sort(currentValues)
            End If

            If order = OrderEnumeration.Descending Then
                Dim c As Integer = currentValues.Length - 1
                For index As Integer = 1 To Me.Columns - 1
                    ' set the value
                    Me.SetCellValue(0, index, currentValues(c), 0)
                    ' move to previous column
                    c -= 1
                Next
            Else
                Dim c As Integer = 0
                For index As Integer = 1 To Me.Columns - 1
                    Me.SetCellValue(0, index, currentValues(c), 0)
                    c += 1
                Next
            End If
        End Sub


        ''' <summary>
        ''' Stores the settings, then fills every cell in row-major order with an arithmetic
        ''' sequence, including the corner and header cells. Example: countFrom 2 and countBy 3 give
        ''' 2, 5, 8, and so on. Build must run first, or there are no cells to fill.
        ''' </summary>
        Public Sub SetCountingValues(ByVal countFrom As Integer, ByVal countBy As Integer, ByVal instructions As String)
            ' Counting
            Me._countFrom = countFrom
            Me._countBy = countBy
            Me._instructions = instructions
            Dim tempValue As Integer = countFrom
            For Index As Integer = 0 To Me.Cells.Count - 1
                Me.Cells(Index).Value = tempValue
                tempValue += countBy
            Next
        End Sub

        ''' <summary>
        ''' Returns True on the first match. When the array is Nothing (the first draw) or the value
        ''' is absent, it falls through to the Boolean default, False.
        ''' </summary>
        Private Shared Function IsDuplicate(ByVal newValue As Integer, ByVal currentValues() As Integer) As Boolean
            ' Checks if a value is already in the array.
            If (Not (currentValues) Is Nothing) Then
                For index As Integer = 0 To currentValues.Length - 1
                    If (newValue = currentValues(index)) Then
                        Return True
                    End If
                Next
            End If
        End Function

        ''' <summary>
        ''' Each inner cell becomes row header plus column header. Example: row header 3 and column
        ''' header 5 give 8.
        ''' </summary>
        Public Sub AddValues()
            ' Addition
            For r As Integer = 1 To Me.Rows - 1
                Dim RV As Integer = Me.GetCellValue(r, 0)
                For c As Integer = 1 To Me.Columns - 1
                    Dim CV As Integer = Me.GetCellValue(0, c)
                    Me.SetCellValue(r, c, RV + CV)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Each inner cell becomes the column header minus the row header. Example: column 10 and
        ''' row 4 give 6; the result goes negative when the row header is larger.
        ''' </summary>
        Public Sub SubtractValues()
            ' Subtraction
            For r As Integer = 1 To Me.Rows - 1
                Dim RV As Integer = Me.GetCellValue(r, 0)
                For c As Integer = 1 To Me.Columns - 1
                    Dim CV As Integer = Me.GetCellValue(0, c)
                    Me.SetCellValue(r, c, CV - RV, 0)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Each inner cell becomes the product of its row and column headers. Example: 4 and 7 give
        ''' 28.
        ''' </summary>
        Public Sub MultiplyValues()
            ' Multiplication
            For r As Integer = 1 To Me.Rows - 1
                Dim RV As Integer = Me.GetCellValue(r, 0)
                For c As Integer = 1 To Me.Columns - 1
                    Dim CV As Integer = Me.GetCellValue(0, c)
                    Me.SetCellValue(r, c, CV * RV)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Integer-divides the column header by the row header and stores the quotient with its
        ''' remainder. Example: 17 by 5 gives quotient 3 and remainder 17 - 15 = 2. Because \
        ''' truncates toward zero, -7 by 2 gives -3 remainder -1.
        ''' </summary>
        Public Sub DivideValues()
            ' Division
            For r As Integer = 1 To Me.Rows - 1
                Dim RV As Integer = Me.GetCellValue(r, 0)
                For c As Integer = 1 To Me.Columns - 1
                    Dim CV As Integer = Me.GetCellValue(0, c)
                    Dim RM As New Integer
                    Dim TV As New Integer
                    Try
                        TV = CV \ RV
                    Catch ex As DivideByZeroException
                        ' A zero row header yields quotient 0 rather than stopping the whole
                        ' table.
                        TV = 0
                    End Try

                    ' When the divisor is zero, the remainder is set to RV, which is 0. This
                    ' avoids deriving a remainder from a quotient that never existed.
                    If RV = 0 Then
                        RM = RV
                    Else
                        Dim TV1 As Integer = RV * TV
                        RM = CV - TV1
                    End If
                    Me.SetCellValue(r, c, TV, RM)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Writes a ValuesTable element with six scalar children in the order ReadDataFromXml
        ''' expects. A Cells element follows, with one cell element per cell carrying only its
        ''' value. Remainders are not saved. Operation is written as its numeric text. A Nothing
        ''' writer writes nothing and is returned unchanged.
        ''' </summary>
        Public Function WriteDataToXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing = False Then
                writer.WriteStartElement("ValuesTable")
                writer.WriteElementString("Operation", Me.Operation)
                writer.WriteElementString("Rows", Me.Rows)
                writer.WriteElementString("Columns", Me.Columns)
                writer.WriteElementString("Instructions", Me.Instructions)
                writer.WriteElementString("CountFrom", Me.CountFrom)
                writer.WriteElementString("CountBy", Me.CountBy)

                writer.WriteStartElement("Cells")
                For Each cell As ValuesCell In Me.Cells()
                    writer.WriteStartElement("cell")
                    writer.WriteAttributeString("value", cell.Value)
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()

                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Expects the iterator to cover the child elements in the order WriteDataToXml writes
        ''' them. Each MoveNext steps to the next field.
        ''' </summary>
        Public Sub ReadDataFromXml(ByVal iterator As XPathNodeIterator)
            Dim i As Integer
            Dim cellIterator As XPathNodeIterator
            Dim cellsIterator As XPathNodeIterator

            If iterator Is Nothing = False AndAlso iterator.Count > 0 Then

                ' Get Operation

                iterator.MoveNext()
                Me.Operation = iterator.Current.Value

                ' Get Rows
                iterator.MoveNext()
                Dim rows As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                ' Get Columns
                iterator.MoveNext()
                Dim columns As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                ' Build Table
                Me.Build(Me.Operation, columns, rows)

                ' Get Instructions
                iterator.MoveNext()
                Me.Instructions = iterator.Current.Value

                ' Get CountFrom
                iterator.MoveNext()
                Dim countFrom As Integer
                ' CountFrom and CountBy are optional. If the current text is not an integer, the
                ' iterator does not advance, so that same node is tried as the next field and
                ' finally as the Cells node.
                If Integer.TryParse(iterator.Current.Value, countFrom) Then
                    Me.CountFrom = countFrom
                    iterator.MoveNext()
                End If

                ' Get CountBy
                Dim countBy As Integer
                If Integer.TryParse(iterator.Current.Value, countBy) Then
                    Me.CountBy = countBy
                    iterator.MoveNext()
                End If

                ' Grab data from cells
                cellsIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                If cellsIterator.Count > 0 Then
                    While cellsIterator.MoveNext
                        cellIterator = cellsIterator.Current.SelectChildren(XPathNodeType.Element)
                        ' Reads the first attribute, which matches the single value attribute that
                        ' WriteDataToXml writes on each cell.
                        cellIterator.Current.MoveToFirstAttribute()
                        Me.Cells(i).Value = Utilities.IntegerStringToInvariantInteger(cellIterator.Current.Value)
                        i += 1
                    End While
                End If

            End If
        End Sub

        ''' <summary>
        ''' A bare MemberwiseClone would share the _cells collection with the original. Swapping in
        ''' freshly cloned cells keeps edits to the copy from changing the original table.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedTable As ValuesTable = CType(Me.MemberwiseClone, ValuesTable)
            Dim clonedCells As New TCollection(Of ValuesCell)
            For Each cell As ValuesCell In Me.Cells
                clonedCells.Add(CType(cell.Clone, ValuesCell))
            Next
            clonedTable._cells = clonedCells

            Return clonedTable
        End Function
#End Region

    End Class
End Namespace
