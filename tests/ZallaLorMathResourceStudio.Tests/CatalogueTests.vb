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

    Public Shared ReadOnly Property CatalogueNames() As IEnumerable(Of Object())
        Get
            Return New SetReferences().Items.Select(Function(reference) New Object() {reference.ListName})
        End Get
    End Property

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
        AddHandler closer.Tick, Sub()
                                    For Each form As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso f.Modal).ToList()
                                        form.Close()
                                    Next
                                End Sub
        closer.Start()
        Dim filePath As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".mrd")
        Try
            Dim document As New Document()
            document.SetupNewDocument()
            document.AddSetElement(listName, True)
            Dim exerciseSet As ExerciseSet = Assert.IsAssignableFrom(Of ExerciseSet)(document.AcquireActiveDataSection().AcquireActiveDataElement())
            Assert.NotEmpty(exerciseSet.Items)
            Dim expected As List(Of String) = Answers(document)

            document.FilePath = filePath
            Assert.True(document.Save())
            Dim opened As New Document()
            Assert.True(opened.Open(filePath, False))
            opened.SetupAfterOpenFromFile()

            Assert.IsType(exerciseSet.GetType(), opened.DocumentData.Sections(0).DataElements(0))
            Assert.Equal(expected, Answers(opened))
        Finally
            closer.Stop()
            File.Delete(filePath)
        End Try
    End Sub

End Class
