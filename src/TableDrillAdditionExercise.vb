' Represents one addition table drill exercise built around a single ValuesTable.
' CalculateSolution fills in the sums through AddValues, and CreateStructure builds a display
' table of the same size with an addition picture in the corner cell. RefreshStructureFormat then
' copies every cell after the corner into the display as formatted text. WriteXml writes the
' answer key before the hints, which is the order TableDrillAddition.ReadElement expects. Edit
' opens a dialog on the same table and recalculates the sums after OK.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math

Public Class TableDrillAdditionExercise
    Inherits TableExercise

#Region "Overrides / Overloads"

#Region "Public Sub New()"
    Public Sub New(ByVal valuesTable As ValuesTable)
        ' Call to base class
        MyBase.New()

        Me.Name = "TableDrillAddition"

        ' The table is kept as passed in, so TableDrillAddition and this exercise refer to the
        ' same object.
        Me.MyValuesTable = valuesTable
    End Sub
#End Region

#Region "Public Overrides Sub CalculateSolution()"
    Public Overrides Sub CalculateSolution()

        Me.MyValuesTable.AddValues()

    End Sub
#End Region

#Region "Public Overrides Sub CreateStructure()"
    Public Overrides Sub CreateStructure()

        Me.MyFlexTable.Build(Me.MyValuesTable.Columns, Me.MyValuesTable.Rows)

        Try
            ' A BadImageFormatException while adding the picture is ignored, and the corner cell
            ' is left without it.
            Me.MyFlexTable.Cells(0).AddPicture(My.Resources.addition)
        Catch ex As System.BadImageFormatException

        End Try

    End Sub
#End Region

#Region "Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellsize As Integer)"
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal cellSize As Integer)
        Dim sValue As String = String.Empty

        'DATA
        For i As Integer = 1 To Me.MyValuesTable.Cells.Count - 1
            ' The pattern groups thousands and always shows at least one digit; for example, 1234
            ' gives "1,234" in en-US and 0 gives "0". The loop starts at 1 so the corner cell
            ' keeps its picture.
            sValue = Me.MyValuesTable.Cells(i).Value.ToString("###,##0", CultureInfo.CurrentCulture)
            Me.MyFlexTable.Cells(i).Text = sValue
        Next

        Me.MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub
#End Region

#Region "Xml Input/Output"

    'WRITE XML
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            ' This element has no namespace, unlike the Exercises wrapper that encloses it.
            writer.WriteStartElement("Exercise")

            ' Write AnswerKey first
            writer = Me.MyValuesTable.WriteDataToXml(writer)

            ' BUILD QUESTIONS, PROBLEMS, AND HINTS
            writer = Me.MyHintsCollection.WriteDataToXml(writer)

            writer.WriteEndElement() 'Exercise Element
        End If


        Return writer
    End Function
#End Region

    'EDIT
    Public Overrides Function Edit() As Boolean
        Dim editor As TableDrillAdditionEditor
        Dim result As DialogResult

        editor = New TableDrillAdditionEditor(Me.MyValuesTable)
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        ' Only an OK result changes the exercise; any other result skips to the final Dispose.
        result = editor.ShowDialog()

        If result = DialogResult.OK Then
            ' UpdateValuesTable writes each numeric, non-blank text box into the same table the
            ' editor received and returns that table, so blank or non-numeric cells keep their old
            ' values.
            Me.MyValuesTable = editor.UpdateValuesTable
            editor.Dispose()

            'Make sure edits went OK
            If Me.MyValuesTable Is Nothing Then
                Return False
            End If

            'RE-CALCULATE SOLUTION
            Me.CalculateSolution()

            ' The sums have been recalculated from the edited addends by this point.
            Return True
        End If

        ' On a cancelled dialog the function ends without a Return, so it yields the Boolean
        ' default, False.
        editor.Dispose()
    End Function

    'CLONE
    Public Overrides Function Clone() As Object
        Dim exercise As TableDrillAdditionExercise

        ' The values table, flex table, hints and label are replaced, so the clone shares none of
        ' them with this exercise.
        exercise = CType(Me.MemberwiseClone(), TableDrillAdditionExercise)

        exercise.MyValuesTable = CType(Me.MyValuesTable.Clone, ValuesTable)

        exercise.MyFlexTable = CType(Me.MyFlexTable.Clone, ZallaLor.MathResourceStudio.Components.FlexTable)

        exercise.MyHintsCollection = CType(Me.MyHintsCollection.Clone, ZallaLor.MathResourceStudio.MySystem.Hints)

        exercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, ZallaLor.MathResourceStudio.Components.XLabel)

        Return exercise
    End Function

#End Region

End Class
