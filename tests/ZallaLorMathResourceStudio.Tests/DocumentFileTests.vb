Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.MyDocument
Imports ExerciseItem = ZallaLor.MathResourceStudio.Items.Exercise

Public Class DocumentFileTests

    ''' <summary>
    ''' A new document with a Title and a Basic Addition set, added as the Workspace adds them
    ''' (the set as Document.AddSetElement builds it, without the Workspace's catalogue).
    ''' </summary>
    Private Shared Function NewDocumentWithTitleAndSet() As Document
        Dim document As New Document()
        ' SetupNewDocument prepares the document before any element is added.
        document.SetupNewDocument()
        document.AddDesignElement("Title")

        ' The set is looked up in the catalogue by its list name; First throws if no reference has
        ' that name.
        Dim reference As SetReference = New SetReferences().Items.First(Function(r) r.ListName = "Basic Addition")
        ' The class is created from its full type name, built by prefixing the namespace to the
        ' reference's ClassName.
        Dim setElement As Element = DirectCast(ZallaLor.MathResourceStudio.Math.Utilities.CreateInstance("ZallaLor.MathResourceStudio." & reference.ClassName), Element)
        setElement.BlockMessages = True
        setElement.ExerciseSetGenerate()
        ' The set is generated before ProcessNewElement adds it, so the document takes it with its
        ' exercises already made.
        document.ProcessNewElement(setElement)
        Return document
    End Function

    Private Shared Function Solutions(ByVal element As Element) As List(Of String)
        ' Only Exercise items give answers; any other items in the element are skipped.
        Return element.Items.OfType(Of ExerciseItem)().Select(Function(exercise) exercise.AcquireFormattedSolution()).ToList()
    End Function

    ''' <summary>
    ''' One line per section, element, title text and exercise answer.
    ''' </summary>
    Private Shared Function Describe(ByVal document As Document) As List(Of String)
        Dim lines As New List(Of String)
        For Each section As Section In document.DocumentData.Sections
            lines.Add(section.GetType().Name)
            For Each element As Element In section.DataElements
                lines.Add("  " & element.ElementName & " / " & element.Name)
                If TypeOf element Is TitleElement Then lines.Add("    " & DirectCast(element, TitleElement).Text)
                lines.AddRange(Solutions(element).Select(Function(solution) "    = " & solution))
            Next
        Next
        Return lines
    End Function

    <Fact>
    Public Sub CopyAndPasteOfASet_GivesAnIndependentCopy()
        Dim document As Document = NewDocumentWithTitleAndSet()
        Dim section As Section = document.AcquireActiveDataSection()
        Dim original As BasicAddition = DirectCast(section.AcquireActiveDataElement(), BasicAddition)
        Dim solutionsBefore As List(Of String) = Solutions(original)
        Dim rangeHighBefore As Long = original.Addend1.RangeHigh
        Assert.NotEmpty(solutionsBefore)

        ' The active element is the set, so the pasted copy goes after it at index 2, behind the
        ' title and the original.
        document.PasteObject(document.CopyActiveObject(), PastePositionEnumeration.PasteAfter)

        Assert.Equal(3, section.DataElements.Count)
        Dim pasted As BasicAddition = DirectCast(section.DataElements(2), BasicAddition)
        Assert.NotSame(original, pasted)
        ' The copy gets its own Key, and its items are distinct objects with equal answers.
        Assert.NotEqual(original.Key, pasted.Key)
        Assert.Equal(solutionsBefore, Solutions(pasted))
        Assert.NotSame(original.Items(0), pasted.Items(0))

        ' Changing the copy leaves the original as it was.
        pasted.Addend1.RangeHigh = rangeHighBefore + 1
        ' The copy's range and item list are both changed, to show that neither is shared with the
        ' original.
        pasted.Items.RemoveAt(0)
        Assert.Equal(rangeHighBefore, original.Addend1.RangeHigh)
        Assert.Equal(solutionsBefore, Solutions(original))
    End Sub

    <Fact>
    Public Sub DocumentWithATitleAndASet_SavedAndOpenedAgain_HasTheSameSectionsElementsAndExercises()
        Dim document As Document = NewDocumentWithTitleAndSet()
        ' The title text is set so the comparison after reopening covers it.
        DirectCast(document.AcquireActiveDataSection().DataElements(0), TitleElement).Text = "Addition practice"
        Dim expected As List(Of String) = Describe(document)
        Assert.Contains("    Addition practice", expected)
        ' At least one answer line is required, so the comparison also covers exercises.
        Assert.Contains(expected, Function(line) line.StartsWith("    = "))

        Assert.Equal(expected, Describe(SavedAndOpened(document)))
    End Sub

    <Fact>
    Public Sub ShuffledSetChangedAfterwards_ShowsTheAnswersThatAreSaved()
        Dim document As New Document()
        document.SetupNewDocument()
        Dim reference As SetReference = New SetReferences().Items.First(Function(r) r.ListName = "Percent of Numbers - Advanced")
        Dim percentSet As PercentAdvanced = DirectCast(ZallaLor.MathResourceStudio.Math.Utilities.CreateInstance("ZallaLor.MathResourceStudio." & reference.ClassName), PercentAdvanced)
        percentSet.BlockMessages = True
        percentSet.ExerciseSetGenerate()
        document.ProcessNewElement(percentSet)

        ' Shuffle, then hide the percent instead of the answer.
        document.ShuffleSet()
        percentSet.HiddenValue = PercentAdvancedHiddenValueType.Percent
        ' UpdateSet after the change of hidden value rebuilds the shuffled set, and those answers
        ' are what must survive saving.
        document.UpdateSet()
        Dim shown As List(Of String) = Solutions(percentSet)
        Assert.NotEmpty(shown)

        Dim opened As Document = SavedAndOpened(document)
        ' Single requires exactly one element across all sections, since this document has no
        ' title.
        Dim reopened As Element = opened.DocumentData.Sections.Cast(Of Section)().SelectMany(Function(s) s.DataElements.Cast(Of Element)()).Single()
        Assert.Equal(shown, Solutions(reopened))
    End Sub

    Private Shared Function SavedAndOpened(ByVal document As Document) As Document
        ' A random temporary name with the document extension is used, and the file is deleted in
        ' Finally even if an assert fails.
        Dim filePath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName() & ".mrd")
        Try
            document.FilePath = filePath
            Assert.True(document.Save())

            Dim opened As New Document()
            ' Open must succeed, and SetupAfterOpenFromFile must follow it before the document is
            ' used.
            Assert.True(opened.Open(filePath, False))
            opened.SetupAfterOpenFromFile()
            Return opened
        Finally
            System.IO.File.Delete(filePath)
        End Try
    End Function

End Class
