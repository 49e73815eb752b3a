' Builds table exercises laid out as a Rows by Columns grid, where a random share of cells is
' shown as hints, and adds grid size, hint level and cell size to the property grid. Generation
' creates the exercises and their structures, then draws one Hints object per exercise into
' MyHintsCollections and applies the hints by position. An update recalculates solutions and
' redraws the hints without new data. Reopening a document rebuilds the structures and reapplies
' the hints already held.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.MySystem
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections

Public MustInherit Class TableActivity
    Inherits ExerciseSet

    #Region " Variables "

   ' Holds all of the values Tables for the current Exercise
   Private _myValuesTables As New TCollection(Of ValuesTable)

   ' Sets the number of Rows in the Exercise
   Private _rows As Integer = 5

   ' Sets themnumber of columns in the Exercise
   Private _columns As Integer = 5

   ' Used to store the amount of scoaffolding
   Private _hints As HintsEnumeration = HintsEnumeration.None

   ' Used to determine the cell size
   Private _cellSize As Integer = 40

   ' Used to hold all of the hints
   Private _myHintsCollections As New TCollection(Of Hints)

    #End Region

    #Region " Methods "

    ''' <summary>
    ''' The constructor is protected because the class is abstract.
    ''' </summary>
    Protected Sub New()
        MyBase.New()

    End Sub

   ''' <summary>
   ''' Appends four rows under the node from GetInitialProperties and returns that parent node. A
   ''' null grid throws ArgumentNullException.
   ''' </summary>
   Public Overloads Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
      If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

      Dim previousEnumerator As PropertyEnumerator = Nothing
      Dim currentEnumerator As PropertyEnumerator = Nothing

      ' Create the default number and money ranges
      previousEnumerator = GetInitialProperties(propGrid)

      ' Rows
      currentEnumerator = propGrid.AppendProperty(previousEnumerator, PropertyIdEnumeration.UpDownButton1, "Rows", Me, "Rows", "")
      currentEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        currentEnumerator.Property.Comment = "Determines the number of rows in the table. Range 1 to 12."
      currentEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      ' Columns
      currentEnumerator = propGrid.AppendProperty(previousEnumerator, PropertyIdEnumeration.UpDownButton1, "Columns", Me, "Columns", "")
      currentEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        currentEnumerator.Property.Comment = "Determines the number of columns in the table. Range 1 to 12."
      currentEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      ' Hints
      currentEnumerator = propGrid.AppendProperty(previousEnumerator, PropertyIdEnumeration.General, "Hints", Me, "Hints", "")
      currentEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
      currentEnumerator.Property.Comment = "Sets the pecentage of solution hints."
        currentEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        ' Cell Size
        currentEnumerator = propGrid.AppendProperty(previousEnumerator, PropertyIdEnumeration.UpDownButton5, "Cell Size", Me, "CellSize", "")
        currentEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        currentEnumerator.Property.Comment = "Sets the cell size in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
        currentEnumerator.Property.Tag = PropertyTagEnumeration.DocumentRefresh

        Return previousEnumerator
   End Function

   ''' <summary>
   ''' Hints are drawn after CreateExercises, because AcquireHints makes one set per item. They are
   ''' applied only after every structure has been created.
   ''' </summary>
   Public Overrides Sub ExerciseSetGenerate()
      GenerateNewData()
      CreateExercises()
      CreateStructure()
      AcquireHints()
      ApplyHints()
   End Sub

    ''' <summary>
    ''' Keeps the existing exercises and data. Solutions are recalculated, then a fresh random hint
    ''' set replaces the old one.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
      CalculateSolutions()
      AcquireHints()
      ApplyHints()
   End Sub


   ''' <summary>
   ''' AcquireHints is not called here, so MyHintsCollections must already hold one entry per
   ''' exercise before ApplyHints indexes it.
   ''' </summary>
   Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
       CreateExercises()
       CreateStructure()
       RefreshStructure()
       ApplyHints()
    End Sub

   Public Sub CreateStructure()
      Dim exercise As Exercise

      ' Set the item structures
      For Each exercise In Items
         exercise.CreateStructure()
      Next
    End Sub


    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Sub RefreshStructure()

        Dim exercise As TableExercise

        ' Set the exercise structure font
        For Each exercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        ' Set the exercise structure positions
        For Each exercise In Items
            exercise.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' Each exercise gets its own random hint set over Columns times Rows cells at the current
    ''' Hints level. With 5 rows and 5 columns, each set covers 25 cells; at 12 by 12 it covers 144
    ''' cells.
    ''' </summary>
    Public Sub AcquireHints()
        Dim newHints As Hints

        ' Get the number of cells in the table
        Dim cells As Integer = Columns * Rows

        ' Reset the hints collection
        MyHintsCollections.Clear()

        ' Create random hints
        For i As Integer = 0 To Items.Count - 1
            ' Create New hints object
            newHints = New Hints()

            ' Set the hints
            newHints.GetRandomHints(cells, Me.Hints)

            ' Add the hints to the MyHintsCollection
            MyHintsCollections.Add(newHints)
        Next

    End Sub

    Public Sub CalculateSolutions()
        Dim exercise As Exercise

        ' Calculate the exercise solutions
        For Each exercise In Items
            exercise.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Pairs hints with exercises by position. MyHintsCollections needs at least as many entries as
    ''' Items, because a missing index is not handled.
    ''' </summary>
    Public Sub ApplyHints()
        Dim exercise As TableExercise
        Dim index As Integer

        For Each exercise In Items
            exercise.ApplyHints(MyHintsCollections(index))
            index += 1
        Next
    End Sub

    ''' <summary>
    ''' The target's values tables and hints are replaced with clones of this instance's
    ''' collections. The base Clone then fills in the rest, and its result is returned. A null
    ''' target throws ArgumentNullException.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExerciseSet As TableActivity) As TableActivity

        If clonedExerciseSet Is Nothing Then Throw New ArgumentNullException("clonedExerciseSet")

        clonedExerciseSet._myValuesTables = DirectCast(MyValuesTables.Clone(), TCollection(Of ValuesTable))
        clonedExerciseSet._myHintsCollections = DirectCast(MyHintsCollections.Clone(), TCollection(Of Hints))
        clonedExerciseSet = DirectCast(MyBase.Clone(clonedExerciseSet), TableActivity)
        Return clonedExerciseSet
    End Function

    #End Region

    #Region " Properties "

    Public ReadOnly Property MyValuesTables() As TCollection(Of ValuesTable)
        Get
            Return _myValuesTables
        End Get
    End Property

    ''' <summary>
    ''' The setter stores any value; the 1 to 12 range comes only from the validator attribute.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 12)> _
    <Browsable(True)> _
    Public Property Rows() As Integer
        Get
            Return _rows
        End Get
        Set(ByVal value As Integer)
            _rows = value
        End Set
    End Property


    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 12)> _
    <Browsable(True)> _
    Public Property Columns() As Integer
        Get
            Return _columns
        End Get
        Set(ByVal value As Integer)
            _columns = value
        End Set
    End Property


    <Browsable(True)> _
   <PropertyValueDisplayedAs("None", "10%", "20%", "25%", "33%", "50%", "100%")> _
   Public Property Hints() As HintsEnumeration
      Get
         Return _hints
      End Get
      Set(ByVal value As HintsEnumeration)
         _hints = value
      End Set
   End Property

   ''' <summary>
   ''' Passed to every exercise in RefreshStructure. As with Rows and Columns, the setter itself
   ''' stores any value.
   ''' </summary>
   <Browsable(True)> _
   <PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)> _
   Public Property CellSize() As Integer
      Get
         Return _cellSize
      End Get
      Set(ByVal value As Integer)
         _cellSize = value
      End Set
   End Property

    ''' <summary>
    ''' Returns the live collection that AcquireHints clears and refills and ApplyHints reads by
    ''' index.
    ''' </summary>
    Public ReadOnly Property MyHintsCollections() As TCollection(Of Hints)
        Get
            Return _myHintsCollections
        End Get
        End Property

    #End Region

    #Region " Abstract Members "

    ''' <summary>
    ''' Derived classes fill Items here; the structure and hint steps after it depend on Items being
    ''' filled.
    ''' </summary>
    Public MustOverride Sub CreateExercises()

        #End Region

End Class
