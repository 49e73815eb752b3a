Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.MyDocument
Imports VisualHint.SmartPropertyGrid
Imports ExerciseItem = ZallaLor.MathResourceStudio.Items.Exercise

''' <summary>
''' The options pane of a document (its MyElementPropertyGrid), edited as the user does it: select
''' a row, type into its box, then move off the row.
''' </summary>
Public Class PropertyGridTests

    ''' <summary>
    ''' A new document with the set added as Document.AddSetElement adds it, which also loads the
    ''' set into the document's options pane.
    ''' </summary>
    Private Shared Function NewDocumentWithSet(ByVal exerciseSet As ExerciseSet) As Document
        Dim document As New Document()
        document.SetupNewDocument()
        exerciseSet.BlockMessages = True
        exerciseSet.ExerciseSetGenerate()
        document.ProcessNewElement(exerciseSet)
        Return document
    End Function

    ''' <summary>
    ''' The first row with that label, in display order.
    ''' </summary>
    Private Shared Function FindRow(ByVal rows As PropertyEnumerator, ByVal label As String) As PropertyEnumerator
        Dim row As PropertyEnumerator = rows.GetSiblingEnumerator()
        For i As Integer = 1 To row.Count
            If row.Property.DisplayName = label Then Return row
            Dim found As PropertyEnumerator = FindRow(row.Children, label)
            If found IsNot Nothing Then Return found
            row.MoveNext()
        Next
        Return Nothing
    End Function

    Private Shared Sub TypeIntoRow(ByVal grid As MyElementPropertyGrid, ByVal label As String, ByVal text As String)
        grid.SelectedPropertyEnumerator = FindRow(grid.FirstProperty, label)
        ' The text box of the grid's in-place editor.
        Dim box As TextBox = grid.Controls.Cast(Of Control)().SelectMany(Function(c) c.Controls.OfType(Of TextBox)()).Single()
        Assert.False(box.ReadOnly)
        box.Text = text
        grid.SelectedPropertyEnumerator = Nothing
    End Sub

    Private Shared Function Solutions(ByVal element As Element) As List(Of String)
        Return element.Items.OfType(Of ExerciseItem)().Select(Function(exercise) exercise.AcquireFormattedSolution()).ToList()
    End Function

    <Fact>
    Public Sub NumberOfExercisesTyped_LandsOnTheSetAndRegeneratesIt()
        Dim exerciseSet As New BasicAddition()
        Dim document As Document = NewDocumentWithSet(exerciseSet)

        TypeIntoRow(document.DocInterface.ElementPropertyGrid, "Number of Exercises", "7")

        Assert.Equal(7, exerciseSet.NumberOfExercises)
        Assert.Equal(7, exerciseSet.Items.Count)
    End Sub

    <Fact>
    Public Sub ValueOutsideTheValidatorRange_IsRefusedAndTheSetKeepsItsValue()
        Dim exerciseSet As New BasicAddition()
        Dim document As Document = NewDocumentWithSet(exerciseSet)
        Dim countBefore As Integer = exerciseSet.NumberOfExercises
        Dim solutionsBefore As List(Of String) = Solutions(exerciseSet)

        ' The row allows 1 to 100.
        TypeIntoRow(document.DocInterface.ElementPropertyGrid, "Number of Exercises", "101")

        Assert.Equal(countBefore, exerciseSet.NumberOfExercises)
        Assert.Equal(solutionsBefore, Solutions(exerciseSet))
    End Sub

    <Fact>
    Public Sub TitleTextAndFontSizeTyped_LandOnTheTitle()
        Dim document As New Document()
        document.SetupNewDocument()
        document.AddDesignElement("Title")
        Dim title As TitleElement = DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), TitleElement)
        Dim fontBefore As Font = title.MyFont

        TypeIntoRow(document.DocInterface.ElementPropertyGrid, "Text", "Weekly Review")
        TypeIntoRow(document.DocInterface.ElementPropertyGrid, "Size", "20")

        Assert.Equal("Weekly Review", title.Text)
        Assert.Equal(20.0!, title.MyFont.Size)
        Assert.Equal(fontBefore.Name, title.MyFont.Name)
        Assert.Equal(fontBefore.Style, title.MyFont.Style)
    End Sub

End Class
