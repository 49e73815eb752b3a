Option Strict On

Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Math


''' <summary>
''' One subtraction grid exercise, built on a values table shared with its activity.
''' </summary>
Public Class TableDrillSubtractionExercise
    Inherits TableExercise


#Region "Constructor"

    Public Sub New(ByVal valuesTable As ValuesTable)
        MyBase.Name = "TableDrillSubtraction"
        ' Keeps the table passed in, so CalculateSolution and Edit change the activity's table
        ' too.
        Me.MyValuesTable = valuesTable
    End Sub

#End Region


#Region "Public Methods"

    Public Overrides Sub CalculateSolution()
        Me.MyValuesTable.SubtractValues()    'Update values table, which was passed by reference.
    End Sub

    ''' <summary>
    ''' The display table matches the values table in size, and cell 0 gets the operator
    ''' picture. If the image is not recognized, cell 0 stays without a picture.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        'Local variables.
        Dim picture As Bitmap

        'Create a new structure based on the number of columns and rows in the values table.
        Me.MyFlexTable.Build(Me.MyValuesTable.Columns, Me.MyValuesTable.Rows)

        'Add handle for the exception that the image isn't recognized.
        Try
            picture = My.Resources.subtraction
            Me.MyFlexTable.Cells(0).AddPicture(picture)
        Catch ex As BadImageFormatException
            'Do nothing.
        End Try

    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)

        'The table structure's display values are based on the current values table.
        For count As Integer = 1 To (Me.MyValuesTable.Cells.Count - 1) Step 1
            Me.MyFlexTable.Cells(count).Text = CStr(Me.MyValuesTable.Cells(count).Value)
        Next count

        'Set table appearance.
        Me.MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)

    End Sub

    ''' <summary>
    ''' Returns Nothing for a null writer. The values table is written before the hints, which
    ''' is the order ReadElement expects.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        'Validate parameters.
        If writer Is Nothing Then Return Nothing

        'Create exercise type element.
        'Call worker functions to fill it.
        writer.WriteStartElement("Exercise")
        writer = Me.MyValuesTable.WriteDataToXml(writer)
        writer = Me.MyHintsCollection.WriteDataToXml(writer)
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' True only when the editor closes with OK and returns a table. The differences are then
    ''' recalculated from the edited headers.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        'Local variables.
        Dim editor As TableDrillSubtractionEditor
        Dim result As DialogResult

        'Create the editor, using the existing table as its data model.
        editor = New TableDrillSubtractionEditor(Me.MyValuesTable)

        'Set groupbox text.
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        'Then display the editor.
        result = editor.ShowDialog

        'Take action based on clicked button.
        If result = DialogResult.OK Then
            'Update our values table from the editor.
            Dim updated As ValuesTable = editor.UpdateValuesTable()
            editor.Dispose()
            ' Nothing here means the editor hit an index mismatch while copying cells.
            If updated Is Nothing Then Return False
            Me.MyValuesTable = updated
            Me.CalculateSolution()
            Return True
        Else
            editor.Dispose()
            Return False 'No change.
        End If

    End Function

#End Region


#Region "Interface"

    Public Overrides Function Clone() As Object

        Dim copy As TableDrillSubtractionExercise
        copy = DirectCast(MemberwiseClone(), TableDrillSubtractionExercise)

        'Take care of referenced objects. Clone if the object implements ICloneable, otherwise new & copy.
        copy.MyValuesTable = DirectCast(Me.MyValuesTable.Clone(), ValuesTable)
        copy.MyFlexTable = DirectCast(Me.MyFlexTable.Clone(), Components.FlexTable)
        copy.MyHintsCollection = DirectCast(Me.MyHintsCollection.Clone(), MySystem.Hints)
        copy.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), Components.XLabel)

        Return copy

    End Function

#End Region

End Class
