' Wraps one ValuesTable as a multiplication table-drill exercise: it computes the products, draws
' the table with a picture in the corner cell, saves itself to XML, and hands the table to
' TableDrillMultiplicationEditor for editing.
Imports System.Drawing

Public Class TableDrillMultiplicationExercise
    Inherits TableExercise

#Region " Constructors "

    Public Sub New(ByVal valuesTable As Math.ValuesTable)
        MyBase.New()
        Name = "TableDrillMultiplication"
        MyValuesTable = valuesTable
    End Sub

#End Region

#Region " Methods "

    Public Overrides Sub CalculateSolution()
        MyValuesTable.MultiplyValues()

    End Sub

    Public Overrides Sub CreateStructure()
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
        ' A corner image in a bad format is ignored, leaving the table built but without a
        ' picture.
        Try
            MyFlexTable.Cells(0).AddPicture(My.Resources.multiplication)
        Catch ex As System.BadImageFormatException

        End Try
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)

        Dim strCellText As String = String.Empty
        Dim i As Integer

        ' Cell 0 is skipped because it shows the picture; values are grouped for the current
        ' culture, so 1234 shows as "1,234" under en-US and 0 as "0".
        For i = 1 To MyValuesTable.Cells.Count - 1
            strCellText = MyValuesTable.Cells(i).Value.ToString("###,##0", System.Globalization.CultureInfo.CurrentCulture)
            MyFlexTable.Cells(i).Text = strCellText
        Next

        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' A null writer returns Nothing rather than throwing.
        If writer Is Nothing Then Return Nothing

        ' The values table is written before the hints, the order
        ' TableDrillMultiplication.ReadElement reads them back in.
        writer.WriteStartElement("Exercise")
        writer = MyValuesTable.WriteDataToXml(writer)
        writer = MyHintsCollection.WriteDataToXml(writer)
        writer.WriteEndElement()

        Return writer
    End Function

#End Region

#Region " Edit "

    Public Overrides Function Edit() As Boolean
        Using myTableDrillMultiplicationEditor As New TableDrillMultiplicationEditor(MyValuesTable)
        myTableDrillMultiplicationEditor.GroupBox1.Text = ExerciseNumber.Text

        ' Only OK leads to an update; a failed update ends in False through Return, and Cancel
        ' ends in False through the Boolean default.
        Dim result As DialogResult = myTableDrillMultiplicationEditor.ShowDialog()
        If result = DialogResult.OK Then
            'Update the answer values.
            Dim updatedValuesTable As Math.ValuesTable = myTableDrillMultiplicationEditor.UpdateValuesTable()
            If updatedValuesTable Is Nothing Then
                Return False
            Else
                MyValuesTable = updatedValuesTable
                CalculateSolution()
                Return True
            End If
        End If
        End Using
    End Function

#End Region

#Region " ICloneable "

    Public Overrides Function Clone() As Object
        ' Each reference member is cloned so the copy shares no table, grid, hints or label with
        ' the original.
        Dim myClone As TableDrillMultiplicationExercise = CType(MemberwiseClone(), TableDrillMultiplicationExercise)

        myClone.MyValuesTable = CType(MyValuesTable.Clone(), Math.ValuesTable)

        myClone.MyFlexTable = CType(MyFlexTable.Clone(), Components.FlexTable)

        myClone.MyHintsCollection = CType(MyHintsCollection.Clone, MySystem.Hints)

        myClone.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)

        Return myClone
    End Function

#End Region

End Class
