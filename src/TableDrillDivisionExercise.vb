' One division table exercise built over a ValuesTable. CalculateSolution fills the answers by
' dividing, and CreateStructure and RefreshStructureFormat turn the table into the displayed
' FlexTable. Edit lets the user change the header values through TableDrillDivisionEditor and then
' recomputes the answers.
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Components

''' <summary>Contains all data used for each TableDrillDivision</summary>
Public Class TableDrillDivisionExercise
  Inherits TableExercise

  Public Sub New(ByVal valuesTable As ValuesTable)
    MyBase.New()
    Name = "TableDrillDivision"
    MyValuesTable = valuesTable
  End Sub

  Public Overrides Sub CalculateSolution()
    MyValuesTable.DivideValues()
  End Sub

  Public Overrides Sub CreateStructure()
    MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
    Try
      ' A BadImageFormatException from the picture is swallowed, so the table is still built
      ' without the image in cell 0.
      MyFlexTable.Cells(0).AddPicture(My.Resources.division)
    Catch exception As BadImageFormatException
    End Try
  End Sub

  Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
    Dim exerciseCell As String = String.Empty
    ' Cell 0 holds the picture, so text starts at cell 1. A nonzero remainder adds a second line,
    ' so value 9 with remainder 2 shows as 9 over r2.
    For X As Integer = 1 To MyValuesTable.Cells.Count - 1
      If MyValuesTable.Cells(X).Remainder = 0 Then
        exerciseCell = CStr(MyValuesTable.Cells(X).Value)
      Else
        exerciseCell = CStr(MyValuesTable.Cells(X).Value) + vbCrLf + "r" + CStr(MyValuesTable.Cells(X).Remainder)
      End If
      MyFlexTable.Cells(X).Text = exerciseCell
    Next
    MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
  End Sub

  Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

    If Not (writer Is Nothing) Then
      'Exercise element
      writer.WriteStartElement("Exercise")

      'Write the values table
      writer = MyValuesTable.WriteDataToXml(writer)

      'Write the hints
      writer = MyHintsCollection.WriteDataToXml(writer)
      writer.WriteEndElement()
    End If

    Return writer
  End Function

  Public Overrides Function Edit() As Boolean
    ' The editor works on this exercise's own table and is disposed by Using. Any result other
    ' than OK returns the default False.
    Using editor As New TableDrillDivisionEditor(MyValuesTable)
    editor.GroupBox1.Text = ExerciseNumber.Text

    Dim result As DialogResult = editor.ShowDialog()
    If (result = DialogResult.OK) Then
      Dim updated As ValuesTable = editor.UpdateValuesTable()
      If (updated Is Nothing) Then Return False
      Me.MyValuesTable = updated
      Me.CalculateSolution()
      Return True
    End If
    End Using
  End Function

  Public Overrides Function Clone() As Object
    Dim newTableDrillDivisionExercise As TableDrillDivisionExercise = DirectCast(Me.MemberwiseClone(), TableDrillDivisionExercise)
    ' The values table, flex table, hints and exercise label each get their own copy. Other
    ' members stay as MemberwiseClone left them.
    newTableDrillDivisionExercise.MyValuesTable = DirectCast(Me.MyValuesTable.Clone(), ValuesTable)
    newTableDrillDivisionExercise.MyFlexTable = DirectCast(Me.MyFlexTable.Clone(), Components.FlexTable)
    newTableDrillDivisionExercise.MyHintsCollection = DirectCast(Me.MyHintsCollection.Clone(), MySystem.Hints)
    newTableDrillDivisionExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), Components.XLabel)
    Return newTableDrillDivisionExercise
  End Function

End Class
