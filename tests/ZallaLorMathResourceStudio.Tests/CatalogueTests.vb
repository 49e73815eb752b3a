Imports System.IO
Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.MyDocument
Imports ExerciseItem = ZallaLor.MathResourceStudio.Items.Exercise

''' <summary>
''' Every entry of the Exercise Sets catalogue, added to a new document as the Workspace adds it,
''' saved, and opened again.
''' </summary>
Public Class CatalogueTests

    ''' <summary>
    ''' Gives the theory one case per catalogue entry: each case is a one-item argument array
    ''' holding the entry's list name, which the test then passes to AddSetElement.
    ''' </summary>
    Public Shared ReadOnly Property CatalogueNames() As IEnumerable(Of Object())
        Get
            Return New SetReferences().Items.Select(Function(reference) New Object() {reference.ListName})
        End Get
    End Property

    ''' <summary>
    ''' Collects the formatted solution of each exercise item in the first element of the first
    ''' section, in item order. In a new document with one set added, that element is the added set.
    ''' Items that are not exercises are skipped by OfType.
    ''' </summary>
    Private Shared Function Answers(ByVal document As Document) As List(Of String)
        Dim element As Element = document.DocumentData.Sections(0).DataElements(0)
        Return element.Items.OfType(Of ExerciseItem)().Select(Function(exercise) exercise.AcquireFormattedSolution()).ToList()
    End Function

    <Theory>
    <MemberData(NameOf(CatalogueNames))>
    Public Sub CatalogueEntry_IsAddedGeneratedSavedAndOpenedWithTheSameAnswers(ByVal listName As String)
        ' Counting Money warns that no coin pictures lie beside the program and takes its
        ' built-in ones; the warning is closed as the user closes it.
        Dim closer As New System.Windows.Forms.Timer With {.Interval = 100}
        ' Ticks arrive while a modal dialog runs its own message loop. ToList copies the open
        ' forms first, so the loop never walks the collection that Close changes.
        AddHandler closer.Tick, Sub()
                                    For Each form As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso f.Modal).ToList()
                                        form.Close()
                                    Next
                                End Sub
        closer.Start()
        ' A random file name in the temp folder keeps each theory case's file apart. The Finally
        ' deletes it even when an assertion fails, and File.Delete does nothing if the save never
        ' wrote it.
        Dim filePath As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".mrd")
        Try
            Dim document As New Document()
            document.SetupNewDocument()
            document.AddSetElement(listName, True)
            ' IsAssignableFrom accepts any ExerciseSet subclass, since catalogue entries are of
            ' different types. NotEmpty keeps the later comparison from passing on two empty
            ' lists.
            Dim exerciseSet As ExerciseSet = Assert.IsAssignableFrom(Of ExerciseSet)(document.AcquireActiveDataSection().AcquireActiveDataElement())
            Assert.NotEmpty(exerciseSet.Items)
            ' The answers are taken before saving, so the comparison after reopening checks that
            ' saving and opening keep each solution unchanged.
            Dim expected As List(Of String) = Answers(document)

            document.FilePath = filePath
            Assert.True(document.Save())
            Dim opened As New Document()
            Assert.True(opened.Open(filePath, False))
            opened.SetupAfterOpenFromFile()

            ' Passing the runtime type makes IsType demand exactly the saved class, not just a
            ' base class of it.
            Assert.IsType(exerciseSet.GetType(), opened.DocumentData.Sections(0).DataElements(0))
            Assert.Equal(expected, Answers(opened))
        Finally
            closer.Stop()
            File.Delete(filePath)
        End Try
    End Sub

    <Fact>
    Public Sub PerimeterAndArea_IsoscelesPerimeterIsBasePlusTwoSidesOverHalfTheBase()
        Dim document As New Document()
        document.SetupNewDocument()
        document.AddSetElement("Perimeter and Area", True)
        Dim perimeterArea As Geometry.PerimeterArea = Assert.IsType(Of Geometry.PerimeterArea)(document.AcquireActiveDataSection().AcquireActiveDataElement())
        ' Restricting the polygons to triangles lets isosceles triangles turn up among the
        ' generated shapes.
        perimeterArea.Polygons = Geometry.PerimeterAreaPolygonEnumerations.Triangles
        ' Whole numbers round the equal side to units; Decimals takes tenths and rounds it to hundredths.
        For Each mode As Geometry.PerimeterAreaFractionalEnumeration In {Geometry.PerimeterAreaFractionalEnumeration.None, Geometry.PerimeterAreaFractionalEnumeration.Decimals}
            perimeterArea.FractionalValues = mode
            perimeterArea.ExerciseSetGenerate()
            ' Width and height times ValuesAdjustment are whole numbers, and scale maps them back
            ' to units. For example, 37 gives a base of 37 with None and 3.7 with Decimals.
            Dim scale As Decimal = If(mode = Geometry.PerimeterAreaFractionalEnumeration.None, 1D, 0.1D)
            Dim isosceles As List(Of Integer) = Enumerable.Range(0, perimeterArea.ValueSets.Count).Where(Function(i) perimeterArea.ValueSets(i).ShapeType = "triangleIsosceles").ToList()
            Assert.NotEmpty(isosceles)
            For Each i As Integer In isosceles
                Dim valueSet As Geometry.PerimeterAreaValueSet = perimeterArea.ValueSets(i)
                Dim base As Decimal = Convert.ToInt32(valueSet.ShapeWidth * valueSet.ValuesAdjustment) * scale
                Dim height As Decimal = Convert.ToInt32(valueSet.ShapeHeight * valueSet.ValuesAdjustment) * scale
                ' The equal side is the hypotenuse over half the base. For example, base 6 and
                ' height 4 give sqrt(3² + 4²) = 5, so the expected perimeter is 6 + 2 × 5 = 16.
                ' Decimals rounds the side to two places instead of none.
                Dim side As Decimal = CDec(System.Math.Round(System.Math.Sqrt((base / 2) ^ 2 + height ^ 2), If(scale = 1D, 0, 2)))
                Dim solution As String = DirectCast(perimeterArea.Items(i), ExerciseItem).AcquireFormattedSolution()
                ' The solution text is read by skipping its first two characters and taking the
                ' text up to the first space as the perimeter.
                Assert.Equal(base + 2 * side, Decimal.Parse(solution.Substring(2).Split(" "c)(0)))
            Next
        Next
    End Sub

    <Fact>
    Public Sub CircleDrillDivision_EditedCentreShowsTheSameAnswersTimesTheNewCentre()
        Dim document As New Document()
        document.SetupNewDocument()
        document.AddSetElement("Circle Drill Division", True)
        Dim division As CircleDrills.CircleDrillDivision = Assert.IsType(Of CircleDrills.CircleDrillDivision)(document.AcquireActiveDataSection().AcquireActiveDataElement())
        Dim exercise As CircleDrills.CircleDrillExercise = DirectCast(division.Items(0), CircleDrills.CircleDrillExercise)
        ' The ten solutions are read before any edit, so they can be checked against the values
        ' afterwards.
        Dim answers As List(Of Decimal) = Enumerable.Range(0, 10).Select(Function(i) exercise.ValueSet.AcquireSolution(i)).ToList()
        ' The editor opens twice; each time the user types 5 as the centre and presses OK.
        Dim okWithFive As New System.Windows.Forms.Timer With {.Interval = 100}
        ' Setting DialogResult on a form shown modally closes it, so each tick answers any open
        ' editor dialog.
        AddHandler okWithFive.Tick, Sub()
                                        For Each editor As CircleDrills.CircleDrillEditor In Application.OpenForms.OfType(Of CircleDrills.CircleDrillEditor)().Where(Function(f) f.Visible).ToList()
                                            editor.TextBox1.Text = "5"
                                            editor.DialogResult = DialogResult.OK
                                        Next
                                    End Sub
        okWithFive.Start()
        Try
            Assert.True(division.EditItem(exercise))
            Assert.True(division.EditItem(exercise))
        Finally
            okWithFive.Stop()
        End Try
        ' Both edits use 5 as the centre. Values equal to the original solutions times 5 show that
        ' the second edit does not compound the first, and the next line shows the solutions stay
        ' as they were.
        Assert.Equal(answers.Select(Function(answer) answer * 5), Enumerable.Range(0, 10).Select(Function(i) exercise.ValueSet.AcquireValue(i)))
        Assert.Equal(answers, Enumerable.Range(0, 10).Select(Function(i) exercise.ValueSet.AcquireSolution(i)))
    End Sub

    <Fact>
    Public Sub TableDrillMultiplication_PastedCopyShowsTheHintsChosenForIt()
        Dim document As New Document()
        document.SetupNewDocument()
        document.AddSetElement("Table Drill Multiplication", True)
        Dim original As TableActivity = Assert.IsAssignableFrom(Of TableActivity)(document.AcquireActiveDataSection().AcquireActiveDataElement())
        ' A copied and pasted set is a clone; the user then sets its hints to 100%.
        Dim copy As TableActivity = DirectCast(original.Clone(), TableActivity)
        copy.Hints = Enums.HintsEnumeration.Hundred
        copy.ExerciseSetUpdate()
        For Each exercise As TableExercise In copy.Items
            ' Row 0 and column 0 are skipped as headers. No body cell of the copy may have Answer
            ' set, which shows the update used the hints chosen for the copy.
            Assert.All(exercise.MyFlexTable.Cells.Where(Function(cell) cell.RowIndex > 0 AndAlso cell.ColumnIndex > 0), Sub(cell) Assert.False(cell.Answer))
        Next
    End Sub

End Class
