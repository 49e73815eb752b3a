' Wraps one generated counting table as an exercise that can be displayed, edited and saved.
' CreateStructure builds a display grid the size of the values table. RefreshStructureFormat must
' follow it, copying each formatted value into the grid cell with the same index. Edit changes the
' start, step and instructions through CountingTableEditor. WriteXml emits the table and hints in
' the order CountingTable.ReadElement reads them.
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.MySystem

Public Class CountingTableExercise
    Inherits TableExercise


    Public Sub New(ByVal valuesTable As Math.ValuesTable)
        Name = "CountingTable"
        MyValuesTable = valuesTable
    End Sub

    Public Overrides Sub CreateStructure()
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal cellSize As Integer)
        Dim s As String = String.Empty
        For e As Integer = 0 To MyValuesTable.Cells.Count - 1
            ' "###,##0" groups thousands and always shows at least one digit; under en-US, 1234
            ' becomes "1,234" and 0 becomes "0".
            s = MyValuesTable.Cells.Item(e).Value.ToString("###,##0", CultureInfo.CurrentCulture)
            MyFlexTable.Cells.Item(e).Text = s
        Next
        MyFlexTable.Refresh(font, color, keyColor, cellSize, MyValuesTable.Instructions)
    End Sub

    Public Overloads Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("Exercise")
            ' Table data must come before hints, because the reader takes the first child as the
            ' table and the second as the hints.
            writer = MyValuesTable.WriteDataToXml(writer)
            writer = MyHintsCollection.WriteDataToXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Returns True only when the dialog closes with OK and the start box is non-empty; otherwise
    ''' it ends with the default False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New CountingTableEditor

        'Set the group box text to the caption for identification
        editor.GroupBox1.Text = ExerciseNumber.Text

        'Initialize the values
        editor.TextBox1.Text = CStr(MyValuesTable.CountFrom)
        editor.TextBox2.Text = CStr(MyValuesTable.CountBy)
        editor.TextBox3.Text = MyValuesTable.Instructions

        Dim result As DialogResult = editor.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then

            'Get the new values
            If editor.TextBox1.Text <> String.Empty Then
                ' CInt relies on the dialog having already confirmed, on OK, that both boxes parse
                ' as integers.
                Dim cf As Integer = CInt(editor.TextBox1.Text.Trim)
                Dim cb As Integer = CInt(editor.TextBox2.Text.Trim)
                Dim s As String = editor.TextBox3.Text.Trim

                'Change the values
                MyValuesTable.SetCountingValues(cf, cb, s)

                'Return true IAW the interface
                Return True
            End If
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references. The values table, flex table, hints and number label
        ' are then cloned so the copy does not share them.
        Dim clonedExercise As CountingTableExercise = DirectCast(MemberwiseClone(), CountingTableExercise)

        clonedExercise.MyValuesTable = DirectCast(MyValuesTable.Clone, Math.ValuesTable)
        clonedExercise.MyFlexTable = DirectCast(MyFlexTable.Clone, FlexTable)
        clonedExercise.MyHintsCollection = DirectCast(MyHintsCollection.Clone, Hints)
        clonedExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)

        Return clonedExercise
    End Function

End Class
