' Builds the fixed catalogue of worksheet sets that can be offered, as SetReference records
' holding a class name, a display name and a category. SetReferences fills its collection with the
' full catalogue of 82 entries. SetReferencesLight fills a separate collection with a five-entry
' subset. All work happens in the constructors, so a new instance is needed to get a fresh list,
' and nothing here reads the entries back or looks them up. SetReference is a plain holder whose
' three strings start empty and are only set by the lists that create it.
#Region "SetReferences"
''' <summary>
''' The catalogue is hard-coded rather than discovered, so a set class that exists elsewhere is not
''' offered until an entry naming it is added to the constructor below.
''' </summary>
Friend Class SetReferences
    '******************************************************************************
    '*  Description:  List of set references for the Manage Sets Screen.
    '******************************************************************************

#Region "Fields"
    ''' <summary>
    ''' VB runs field initializers before the constructor body, so this collection already exists
    ''' when New starts calling Me.Items.Add; moving the creation into the constructor after the
    ''' first Add would fail with a null reference.
    ''' </summary>
    Private _items As New MyCollections.TCollection(Of SetReference)
#End Region

#Region "Properties"
    ''' <summary>
    ''' Exposes the collection the constructor fills; with no setter the field cannot be replaced
    ''' from outside, but callers still reach the collection's own Add and other members.
    ''' </summary>
    Friend ReadOnly Property Items() As MyCollections.TCollection(Of SetReference)
        Get
            Return _items
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Each block below creates one record, sets its three strings and adds it, so the entries are
    ''' added in the order they are written here; the constructor takes no input and always yields
    ''' the same 82 entries.
    ''' </summary>
    Friend Sub New()
        ' One local is reused for every entry, which is why each block begins with New
        ' SetReference: SetReference is a class, so setting properties again on the same instance
        ' would change the object already handed to Add.
        Dim item As SetReference

        'If you add a new class to our set references list,
        '  be sure to also add the proper link information
        '  in My_Resources.vb (GlobalScope).


        item = New SetReference
        ' ClassName values come in two forms, a bare name such as this one and a dotted name such
        ' as AdvancedOps.MultipleOperations; both are plain strings, so the compiler does not
        ' check that a matching class exists and a misspelling goes unnoticed here.
        item.ClassName = "AdvancedAddition"
        item.ListName = "Advanced Addition"
        item.ListCategory = "Advanced Number Operations"
        ' Add is called with no check for an existing entry, so writing the same ClassName twice
        ' would put two records in the list.
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "AdvancedDivision"
        item.ListName = "Advanced Division"
        item.ListCategory = "Advanced Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "AdvancedDivisionRemainders"
        item.ListName = "Advanced Division - Remainders"
        item.ListCategory = "Advanced Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "AdvancedDivisionNoRemainders"
        item.ListName = "Advanced Division - No Remainders"
        item.ListCategory = "Advanced Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "AdvancedMultiplication"
        item.ListName = "Advanced Multiplication"
        item.ListCategory = "Advanced Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "AdvancedMultiplicationPowers"
        item.ListName = "Advanced Multiplication - Powers of Ten"
        item.ListCategory = "Advanced Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "AdvancedSubtraction"
        item.ListName = "Advanced Subtraction"
        item.ListCategory = "Advanced Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "MultipleAddends"
        item.ListName = "Multiple Addends"
        item.ListCategory = "Advanced Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        ' The prefix before the dot here differs from the wording of ListCategory, so the category
        ' text cannot be derived from the ClassName and both must be written out for each entry.
        item.ClassName = "AdvancedOps.MultipleOperations"
        item.ListName = "Multiple Operations"
        item.ListCategory = "Advanced Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        ' Categories are repeated as literal strings on each record; two entries fall in the same
        ' category only if the text matches exactly, including case and spacing.
        item.ClassName = "FractionsAddition"
        item.ListName = "Fractions Addition"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "FractionsDivision"
        item.ListName = "Fractions Division"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "FractionsMultiplication"
        item.ListName = "Fractions Multiplication"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "FractionsSubtraction"
        item.ListName = "Fractions Subtraction"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        ' Within one category the naming differs: the first four Fractions entries use bare names
        ' and these later ones carry a Fractions prefix, so a new entry has to copy the exact form
        ' its class name takes.
        item.ClassName = "Fractions.ComparingFractions"
        item.ListName = "Comparing Fractions"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Fractions.SimplifyingFractions"
        item.ListName = "Simplifying Fractions"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Fractions.FractionsDecimals"
        item.ListName = "Fractions and Decimals"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Fractions.MultiplicationXWholeNumbers"
        item.ListName = "Multiplication with Whole Numbers"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Fractions.DivisionWholeNumbers"
        item.ListName = "Division with Whole Numbers"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Fractions.EquivalentFractions"
        item.ListName = "Equivalent Fractions"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Fractions.MixedOperations"
        item.ListName = "Mixed Operations with Fractions"
        item.ListCategory = "Fractions"
        Me.Items.Add(item)

        item = New SetReference
        ' Entries with the category Tables and Drills run from here through CountingTable; the
        ' CircleDrills entries join this category even though their ClassName prefix names a
        ' different grouping.
        item.ClassName = "TableDrillAddition"
        item.ListName = "Table Drill Addition"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "TableDrillDivision"
        item.ListName = "Table Drill Division"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "TableDrillMultiplication"
        item.ListName = "Table Drill Multiplication"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "TableDrillSubtraction"
        item.ListName = "Table Drill Subtraction"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        ' ClassName, ListName and ListCategory are independent strings: this one has a prefix, its
        ' display name drops it, and its category text matches neither.
        item.ClassName = "CircleDrills.CircleDrillAddition"
        item.ListName = "Circle Drill Addition"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "CircleDrills.CircleDrillSubtraction"
        item.ListName = "Circle Drill Subtraction"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "CircleDrills.CircleDrillMultiplication"
        item.ListName = "Circle Drill Multiplication"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "CircleDrills.CircleDrillDivision"
        item.ListName = "Circle Drill Division"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "CountingTable"
        item.ListName = "Counting Table"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        ' Basic Number Operations entries are added after the Advanced and Fractions ones, so the
        ' order of the add calls follows neither difficulty nor the alphabet.
        item.ClassName = "BasicAddition"
        item.ListName = "Basic Addition"
        item.ListCategory = "Basic Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "BasicAdditionRegrouping"
        item.ListName = "Basic Addition and Regrouping"
        item.ListCategory = "Basic Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "BasicMultiplication"
        item.ListName = "Basic Multiplication"
        item.ListCategory = "Basic Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "BasicDivision"
        item.ListName = "Basic Division"
        item.ListCategory = "Basic Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "BasicSubtraction"
        item.ListName = "Basic Subtraction"
        item.ListCategory = "Basic Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "BasicSubtractionRegrouping"
        item.ListName = "Basic Subtraction and Regrouping"
        item.ListCategory = "Basic Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "BasicNumberOperations.MatchUp"
        item.ListName = "Match-Ups"
        item.ListCategory = "Basic Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        ' The entries that follow alternate between Number Concepts and Numeration, so records of
        ' one category are not adjacent; for example, Exponents comes after four Numeration
        ' entries, and Roots comes after the Algebra block.
        item.ClassName = "RomanNumerals"
        item.ListName = "Roman Numerals"
        item.ListCategory = "Number Concepts"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "ComparingNumbers"
        item.ListName = "Comparing Numbers"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Numeration.CountingPatterns"
        item.ListName = "Counting Patterns"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "RoundingNumbers"
        item.ListName = "Rounding Numbers"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "BeforeAfterBetween"
        item.ListName = "Before After Between"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        ' This is the second Number Concepts entry, separated from RomanNumerals by
        ' ComparingNumbers, CountingPatterns, RoundingNumbers and BeforeAfterBetween, all of them
        ' Numeration.
        item.ClassName = "Exponents"
        item.ListName = "Exponents"
        item.ListCategory = "Number Concepts"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "PrimeNumbers"
        item.ListName = "Prime Numbers"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Factors"
        item.ListName = "Factors"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Numeration.GreatestCommonFactor"
        item.ListName = "Greatest Common Factor"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Multiples"
        item.ListName = "Multiples"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Numeration.LowestCommonMultiple"
        item.ListName = "Lowest Common Multiple"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Algebra.EquationsI"
        item.ListName = "Equations - Single Variable (One Side)"
        item.ListCategory = "Algebra"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Algebra.EquationsDefinedVariable"
        item.ListName = "Equations - Defined Variable"
        item.ListCategory = "Algebra"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Algebra.PreAlgebraEquations1Side"
        item.ListName = "Pre-Algebra Equations (One Side)"
        item.ListCategory = "Algebra"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Algebra.NumberProblems"
        item.ListName = "Number Problems"
        item.ListCategory = "Algebra"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Roots"
        item.ListName = "Roots"
        item.ListCategory = "Number Concepts"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "ScientificNotation"
        item.ListName = "Scientific Notation"
        item.ListCategory = "Number Concepts"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "PercentBasic"
        item.ListName = "Percent of Numbers - Basic"
        item.ListCategory = "Ratio and Percent"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "PercentAdvanced"
        item.ListName = "Percent of Numbers - Advanced"
        item.ListCategory = "Ratio and Percent"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "RatioPercent.RatioConversions"
        item.ListName = "Ratio Conversions"
        item.ListCategory = "Ratio and Percent"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "PlaceValue"
        item.ListName = "Place Value"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "ExpandedNotation"
        item.ListName = "Expanded Notation"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "TellingTime"
        item.ListName = "Telling Time"
        item.ListCategory = "Time"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "TimePassages"
        item.ListName = "Time Passages"
        item.ListCategory = "Time"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Angles"
        item.ListName = "Angles"
        item.ListCategory = "Geometry"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Circles"
        item.ListName = "Circles"
        item.ListCategory = "Geometry"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Geometry.Polygons"
        item.ListName = "Polygons"
        item.ListCategory = "Geometry"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Geometry.MeasuringLines"
        item.ListName = "Measuring Lines"
        item.ListCategory = "Geometry"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Geometry.MeasuringRectangles"
        item.ListName = "Measuring Rectangles"
        item.ListCategory = "Geometry"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Geometry.PerimeterArea"
        item.ListName = "Perimeter and Area"
        item.ListCategory = "Geometry"
        Me.Items.Add(item)

        item = New SetReference
        ' This is the only ClassName with two dots, so a name may carry more than one prefix
        ' segment.
        item.ClassName = "Geometry.Pythagorean.PythagoreanTheorem"
        item.ListName = "Pythagorean Theorem"
        item.ListCategory = "Geometry"
        Me.Items.Add(item)

        item = New SetReference
        ' Quick Facts belongs to Basic Number Operations but is added after the Geometry block;
        ' nothing in this constructor sorts or groups the entries by category.
        item.ClassName = "QuickFacts"
        item.ListName = "Quick Facts"
        item.ListCategory = "Basic Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "OrderingNumbers"
        item.ListName = "Ordering Numbers"
        item.ListCategory = "Numeration"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "NumberPatterns"
        item.ListName = "Number Patterns"
        item.ListCategory = "Puzzles"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "MagicSquares"
        item.ListName = "Magic Squares"
        item.ListCategory = "Puzzles"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Puzzles.SecretTrails"
        item.ListName = "Secret Trails"
        item.ListCategory = "Puzzles"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Puzzles.AcrossDowns"
        item.ListName = "Across-Downs"
        item.ListCategory = "Puzzles"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "MetricMeasure"
        item.ListName = "Metric Weights and Measures"
        item.ListCategory = "Measurement"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "USMeasure"
        item.ListName = "US Weights and Measures"
        item.ListCategory = "Measurement"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Graphing.BarGraphs"
        item.ListName = "Bar Graphs"
        item.ListCategory = "Graphs"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Graphing.LineGraphs"
        item.ListName = "Line Graphs"
        item.ListCategory = "Graphs"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Graphing.XYGraphs"
        item.ListName = "XY Graphs"
        item.ListCategory = "Graphs"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Money.MoneyInWords"
        item.ListName = "Money in Words"
        item.ListCategory = "Money"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Money.CountingMoney"
        item.ListName = "Counting Money"
        item.ListCategory = "Money"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "Money.ShoppingProblems"
        item.ListName = "Shopping Problems"
        item.ListCategory = "Money"
        Me.Items.Add(item)

        item = New SetReference
        ' This is the last of the 82 entries, and the only one with the Coordinates category; a
        ' new entry added after it becomes the last item added.
        item.ClassName = "Coordinates.RectangularCoordinates"
        item.ListName = "Rectangular Coordinates"
        item.ListCategory = "Coordinates"
        Me.Items.Add(item)
    End Sub
#End Region

End Class
#End Region

#Region "SetReferencesLight"
''' <summary>
''' The entries here match, field for field, entries in SetReferences, but they are separate string
''' literals, so an edit to one of these sets in SetReferences is not picked up here and has to be
''' repeated by hand.
''' </summary>
Friend Class SetReferencesLight
    '******************************************************************************
    '*  Description:  List of set references for the Manage Sets Screen.
    '******************************************************************************
    '
    ' Purpose: In application version 4.3 and higher, a separate version (applicaiton suite) of MRS was created.
    '           This suite is named, "MRS Elementary Suite." In MRS Elementary Suite only certain sets are used.
    '           This new SetReferencesLight class is used for the purpose of restricting sets to only allow
    '           the use of sets placed in it. Everytime the word 'Light' is used in the name, that is in reference
    '           to MRS Elementary Suite.
    '
    '******************************************************************************

#Region "Fields"
    ''' <summary>
    ''' Each class has its own field and creates its own collection, so an instance of this class
    ''' holds only the records its constructor adds and shares none with SetReferences.
    ''' </summary>
    Private _items As New MyCollections.TCollection(Of SetReference)
#End Region

#Region "Properties"
    Friend ReadOnly Property Items() As MyCollections.TCollection(Of SetReference)
        Get
            Return _items
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' The constructor builds five records in a fixed order; this is the same relative order the
    ''' five have in the full catalogue, where they are added at widely spaced points.
    ''' </summary>
    Friend Sub New()
        Dim item As SetReference

        item = New SetReference
        ' The ClassName, ListName and ListCategory here are identical to the Table Drill Addition
        ' entry in SetReferences.
        item.ClassName = "TableDrillAddition"
        item.ListName = "Table Drill Addition"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "TableDrillMultiplication"
        item.ListName = "Table Drill Multiplication"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        item.ClassName = "CountingTable"
        item.ListName = "Counting Table"
        item.ListCategory = "Tables and Drills"
        Me.Items.Add(item)

        item = New SetReference
        ' Match-Ups is kept with its dotted ClassName and Basic Number Operations category exactly
        ' as written in the full catalogue.
        item.ClassName = "BasicNumberOperations.MatchUp"
        item.ListName = "Match-Ups"
        item.ListCategory = "Basic Number Operations"
        Me.Items.Add(item)

        item = New SetReference
        ' Quick Facts is added last here, as it is in the full list relative to the other four;
        ' three of the five entries use Tables and Drills and two use Basic Number Operations.
        item.ClassName = "QuickFacts"
        item.ListName = "Quick Facts"
        item.ListCategory = "Basic Number Operations"
        Me.Items.Add(item)
    End Sub
#End Region

End Class
#End Region

#Region "SetReference"
'******************************************************************************
'*  Name: SetReference
'*  Description: Provides a structure for storing specific information about
'*      each set that is available.  For any set you wish to add to our
'*      Manage sets screen, you must add it to the list of SetReferences.
'******************************************************************************
Friend Class SetReference

    '************************************************
    '*  Fields
    '************************************************
    Private _className As String
    ''' <summary>
    ''' Each record holds three independent strings with no link between them; the two lists above
    ''' set all three for every record they create.
    ''' </summary>
    Private _listName As String
    Private _listCategory As String

    '************************************************
    '*  Properties
    '************************************************
    Friend Property ClassName() As String
        Get
            ' The getters return the stored string as is, with no formatting or lookup.
            Return _className
        End Get
        Set(ByVal Value As String)
            ' The setters accept any value, including Nothing or an empty string, with no
            ' validation, so a bad class name is stored as given.
            _className = Value
        End Set
    End Property

    Friend Property ListName() As String
        Get
            Return _listName
        End Get
        Set(ByVal Value As String)
            _listName = Value
        End Set
    End Property

    Friend Property ListCategory() As String
        Get
            Return _listCategory
        End Get
        Set(ByVal Value As String)
            _listCategory = Value
        End Set
    End Property

    '************************************************
    '*  Methods
    '************************************************
    Public Sub New()
        ' Starting all three fields at String.Empty means a record whose properties are never
        ' assigned reads back empty strings rather than Nothing.
        _className = String.Empty
        _listName = String.Empty
        _listCategory = String.Empty
    End Sub
End Class
#End Region
