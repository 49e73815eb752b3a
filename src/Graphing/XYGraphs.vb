' Defines an exercise set whose exercises are XY graph grids, and the exercise type that wraps one
' graph each. The set holds the grid and scale settings, shows them in a property grid, and saves
' and loads them as XML. Generating or reopening rebuilds the items in a fixed order.
' CreateExercises makes the exercises, CreateStructure builds each grid from Columns and Rows, and
' RefreshStructure pushes fonts, colours, size and scale settings into each graph before measuring
' it. Each exercise forwards layout, colour and drawing calls to its graph, while the base class
' handles the exercise number.
#If TargetFramework = "2008" Then
Option Strict On
#End If
Imports System.ComponentModel
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.My.Resources
Imports ZallaLor.MathResourceStudio.Properties

Namespace Graphing

#Region "XYGraphs"

    ''' <summary>
    ''' Exercise set with no answer bank. Its per-exercise content is a graph built from the shared
    ''' settings below, so regeneration rebuilds structure instead of producing random data.
    ''' </summary>
    Public Class XYGraphs
        Inherits ExerciseSet

#Region "Constructor"

        ''' <summary>
        ''' The set defaults to two exercises. ElementName is the element name that WriteElement
        ''' opens in the XML output.
        ''' </summary>
        Public Sub New()
            ElementName = "Graphing.XYGraphs"
            Name = "XY Graphs"
            Instructions.Text = InstructionsCompleteGraph
            HasAnswerBank = False
            NumberOfExercises = 2
        End Sub

#End Region

#Region "Page Layout Parameter Fields"

        ''' <summary>
        ''' The defaults give a 10 by 10 grid at size 300, with both scales visible and stepping by
        ''' 1.
        ''' </summary>
        Private _columns As Integer = 10
        Private _rows As Integer = 10
        Private _graphSize As Integer = 300
        Private _xVisible As Boolean = True
        Private _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
        Private _xIncrement As Integer = 1
        Private _yVisible As Boolean = True
        Private _yIncrement As Integer = 1

#End Region

#Region "Page Layout Parameter Properties"

        ''' <summary>
        ''' The setter stores any value. The 2 to 40 range comes only from the validator attribute
        ''' used by the property grid, so callers that set the property directly can go outside it.
        ''' </summary>
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)> _
        Public Property Columns() As Integer
            Get
                Return _columns
            End Get
            Set(ByVal Value As Integer)
                _columns = Value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)> _
        <Browsable(True)> _
        Public Property Rows() As Integer
            Get
                Return _rows
            End Get
            Set(ByVal Value As Integer)
                _rows = Value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
        <Browsable(True)> _
        Public Property GraphSize() As Integer
            Get
                Return _graphSize
            End Get
            Set(ByVal Value As Integer)
                _graphSize = Value
            End Set
        End Property

        <PropertyValueDisplayedAs("", "")> _
        <Browsable(True)> _
        Public Property XVisible() As Boolean
            Get
                Return _xVisible
            End Get
            Set(ByVal Value As Boolean)
                _xVisible = Value
            End Set
        End Property

        <PropertyValueDisplayedAs("Numeric", "Alphabetic")> _
        <Browsable(True)> _
        Public Property XStyle() As GraphingCoordinateStyleEnumeration
            Get
                Return _xStyle
            End Get
            Set(ByVal Value As GraphingCoordinateStyleEnumeration)
                _xStyle = Value
            End Set
        End Property

        ''' <summary>
        ''' As with the other numeric settings, the 1 to 999 range is enforced only through the grid
        ''' validator, not by the setter.
        ''' </summary>
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
        Public Property XIncrement() As Integer
            Get
                Return _xIncrement
            End Get
            Set(ByVal Value As Integer)
                _xIncrement = Value
            End Set
        End Property

        <Browsable(True)> _
        <PropertyValueDisplayedAs("", "")> _
        Public Property YVisible() As Boolean
            Get
                Return _yVisible
            End Get
            Set(ByVal Value As Boolean)
                _yVisible = Value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
        <Browsable(True)> _
        Public Property YIncrement() As Integer
            Get
                Return _yIncrement
            End Get
            Set(ByVal Value As Integer)
                _yIncrement = Value
            End Set
        End Property

#End Region

#Region "Property Grid"

        ''' <summary>
        ''' Entries are appended to the root category returned by GetInitialProperties, and
        ''' GetFinalProperties runs last. The fifth AppendProperty argument names the property on Me
        ''' to bind, so it must match a public property name exactly, as GraphSize does under the
        ''' label Graph Size.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim rootCategory, currentEntry As PropertyEnumerator
            Dim subEntry As PropertyEnumerator = Nothing
            rootCategory = Nothing
            currentEntry = Nothing
            rootCategory = GetInitialProperties(propGrid)

            currentEntry = propGrid.AppendProperty(rootCategory, PropertyIdEnumeration.UpDownButton1, "Columns", Me, "Columns", "")
            currentEntry.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentEntry.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
            currentEntry.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            currentEntry = propGrid.AppendProperty(rootCategory, PropertyIdEnumeration.UpDownButton1, "Rows", Me, "Rows", "")
            currentEntry.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentEntry.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
            currentEntry.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            currentEntry = propGrid.AppendProperty(rootCategory, PropertyIdEnumeration.UpDownButton5, "Graph Size", Me, "GraphSize", "")
            currentEntry.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentEntry.Property.Comment = "Sets the graph size in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            currentEntry.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Each scale gets its own subcategory. This keeps the two Visible and two Increment
            ' entries, which share labels, apart; they differ only in the bound property name.
            currentEntry = propGrid.AppendSubCategory(rootCategory, PropertyIdEnumeration.General, "Horizontal Scale")
            subEntry = propGrid.AppendProperty(currentEntry, PropertyIdEnumeration.CheckBox, "Visible", Me, "XVisible", "")
            subEntry.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            subEntry.Property.Value.Look = New PropertyCheckboxLook
            subEntry.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            subEntry.Property.Comment = "Determines whether the horizontal scale is visible on the graph."
            subEntry = propGrid.AppendProperty(currentEntry, PropertyIdEnumeration.UpDownButton5, "Increment", Me, "XIncrement", "")
            subEntry.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
            subEntry.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            currentEntry = propGrid.AppendSubCategory(rootCategory, PropertyIdEnumeration.General, "Vertical Scale")
            subEntry = propGrid.AppendProperty(currentEntry, PropertyIdEnumeration.CheckBox, "Visible", Me, "YVisible", "")
            subEntry.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            subEntry.Property.Value.Look = New PropertyCheckboxLook
            subEntry.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            subEntry.Property.Comment = "Determines whether the vertical scale is visible on the graph."
            subEntry = propGrid.AppendProperty(currentEntry, PropertyIdEnumeration.UpDownButton5, "Increment", Me, "YIncrement", "")
            subEntry.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
            subEntry.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region "Test and Worksheet Generation and Refresh"

        ''' <summary>
        ''' Items are rebuilt from scratch before the base runs, so earlier exercise objects and
        ''' their graphs are discarded.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' After a document opens, the exercises are recreated, built, formatted and measured, so
        ''' dimensions are already calculated when the base setup receives the width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Unlike SetupAfterOpen, this does not recreate or rebuild the items. A change to Columns
        ''' or Rows therefore needs ExerciseSetGenerate to reach the graphs.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

        Public Overrides Sub GenerateNewData()
            'nothing to do
        End Sub

#End Region

#Region "Create Exercises, Structure"

        ''' <summary>
        ''' Clears Items and adds NumberOfExercises new exercises indexed from zero. With the
        ''' default of 2 the indexes are 0 and 1, and a count of zero or less leaves Items empty.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            Dim graphExercise As XYGraphsExercise
            For n As Integer = 0 To NumberOfExercises - 1
                graphExercise = New XYGraphsExercise
                graphExercise.ExerciseIndex = n
                Items.Add(graphExercise)
            Next
        End Sub

        ''' <summary>
        ''' Every item must be an XYGraphsExercise. CType throws InvalidCastException for any other
        ''' item type found in Items.
        ''' </summary>
        Public Sub CreateStructure()
            Dim graphExercise As XYGraphsExercise
            For Each listItem As Item In Items
                graphExercise = CType(listItem, XYGraphsExercise)
                graphExercise.CreateStructure(Columns, Rows)
            Next
        End Sub

#End Region

#Region "Refresh Structure"

        ''' <summary>
        ''' The first pass formats every graph and exercise number. The second pass measures them,
        ''' so CalculateDimensions reads sizes only after all refreshes with the current settings
        ''' are done.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim graphExercise As XYGraphsExercise
            For Each listItem As Item In Items
                graphExercise = CType(listItem, XYGraphsExercise)
                graphExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, _
                                                Appearance.MyKeyColor, _
                                                GraphSize, XVisible, XIncrement, YVisible, YIncrement)
                graphExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each listItem As Item In Items
                graphExercise = CType(listItem, XYGraphsExercise)
                graphExercise.CalculateDimensions()
            Next
        End Sub

#End Region

#Region "Reading and Writing XML"

        ''' <summary>
        ''' The set's General properties are written first, then the base writes its content inside
        ''' the same element. The end element must stay after the base call so that content stays
        ''' nested. The same writer is passed through and returned.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Options use the same nesting as WriteElement, under an Options element.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement("Options", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' A Nothing iterator is ignored silently, unlike the writers, which throw on Nothing.
        ''' Reading mirrors the write order: own General properties first, then the base.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadElement(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as ReadElement, mirroring WriteOptions.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If
        End Sub

#End Region

#Region "Editing"

        ''' <summary>
        ''' Only exercise items are handled. Any other item, a Nothing item, or an edit that returns
        ''' False falls through to the Function's default return value of False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim graphExercise As XYGraphsExercise = CType(item, XYGraphsExercise)
                If graphExercise.Edit Then
                    ' After a successful edit, the answer bank entry at this exercise's index is
                    ' replaced with the exercise's formatted solution.
                    AnswerBank.ChangeAnswerBank(graphExercise.ExerciseIndex, graphExercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End Function

#End Region

#Region "Clone"

        ''' <summary>
        ''' Starts from a memberwise copy and passes it to the Clone overload that takes the copy.
        ''' The result of that overload becomes the returned set.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim newObject As XYGraphs = CType(MemberwiseClone(), XYGraphs)
            newObject = CType(Clone(newObject), XYGraphs)
            Return newObject
        End Function

#End Region

    End Class

#End Region

#Region "XYGraphsExercise"

    ''' <summary>
    ''' Wraps one XYGraph. Positions, colours and drawing are forwarded to the graph, while the base
    ''' handles the exercise number and the outer layout values.
    ''' </summary>
    Public Class XYGraphsExercise
        Inherits Exercise

#Region "Constructors"

        ''' <summary>
        ''' Creating the graph here means Graph is set before CreateStructure or any refresh call
        ''' uses it.
        ''' </summary>
        Public Sub New()
            _graph = New XYGraph
        End Sub

#End Region

#Region "XYGraphsExercise - Fields"

#End Region

#Region "Graph - Property"

        Private _graph As XYGraph
        Public Property Graph() As XYGraph
            Get
                Return _graph
            End Get
            Set(ByVal Value As XYGraph)
                _graph = Value
            End Set
        End Property

#End Region

#Region "Refresh Structure"

        ''' <summary>
        ''' Declared Overloads because it adds a signature beside the base CreateStructure. It
        ''' rebuilds the graph grid to the given columns and rows.
        ''' </summary>
        Public Overloads Sub CreateStructure(ByVal columns As Integer, ByVal rows As Integer)
            Graph.Build(columns, rows)
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, _
                                           ByVal keyColor As Color, _
                                           ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, _
                                           ByVal horizontalIncrement As Integer, _
                                           ByVal verticalVisible As Boolean, _
                                           ByVal verticalIncrement As Integer)
            ' A missing font falls back to a 12-point sans serif font, so the graph always
            ' receives a font.
            If font Is Nothing Then
                font = Utilities.GetFullStyleSansSerifFont(12.0F)
            End If
            Graph.Refresh(font, color, keyColor, graphSize, horizontalVisible, horizontalIncrement, _
                          verticalVisible, verticalIncrement)
        End Sub

#End Region

#Region "Calculate Dimensions, Set Locations, Draw, Edit"

        ''' <summary>
        ''' Outer width adds a 4-unit gap and the numbering area to the graph width. For example, a
        ''' 300-wide graph with a 30-wide numbering area gives 334. Only the inner height is set
        ''' here.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerWidth = Graph.Width
            OuterWidth = Graph.Width + 4 + ExerciseNumberingAreaWidth
            InnerHeight = Graph.Height
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' Places the graph past the numbering area plus the same 4-unit gap used in
            ' CalculateDimensions. With left 50 and numbering width 30, the graph starts at 84.
            Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            ' Exercise and graph receive the same top, so the number and the graph line up along
            ' their top edge.
            Graph.SetLocationTop(top)
        End Sub

        ''' <summary>
        ''' Only the graph gets the new key colour. The set passes the key colour to the graph again
        ''' on each RefreshStructure.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Graph.RefreshKeyColor(keyColor)
        End Sub

        ''' <summary>
        ''' Shows a message that no editor is available and returns the default False. As a result,
        ''' EditItem never updates the answer bank for these exercises.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            MessageBox.Show(MessageNoEditor, My.Application.Info.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information, _
                            MessageBoxDefaultButton.Button1, _
                            Utilities.GetMessageBoxOptions())
        End Function

        ''' <summary>
        ''' A graph has no solution text, which fits the set having HasAnswerBank turned off.
        ''' </summary>
        Public Overrides Function AcquireFormattedSolution() As String
            Return Nothing
        End Function

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
            Graph.ApplyFontColorChange(newColor)
        End Sub

        ''' <summary>
        ''' The exercise and its graph move by the same amount, which keeps the offset set in
        ''' SetLocationLeft.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Graph.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' The same paired shift applies vertically, so the graph keeps the top it shares with the
        ''' exercise.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Graph.AdjustLocationTop(topAdjustment)
        End Sub

#End Region

#Region "Writing As XML"

#End Region

#Region "Clone"

        Public Overrides Function Clone() As Object
            ' A memberwise copy shares ExerciseNumber and Graph references with the original. Both
            ' are therefore replaced with the results of their own Clone methods before the copy
            ' is returned.
            Dim newObject As XYGraphsExercise = CType(MyBase.MemberwiseClone(), XYGraphsExercise)
            newObject.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
            newObject.Graph = CType(Graph.Clone(), XYGraph)
            Return newObject
        End Function

#End Region

#Region "Draw"

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                                      ByVal offsetTop As Integer, ByVal zoom As Single, _
                                      ByVal stringFormat As StringFormat, _
                                      ByVal drawKey As Boolean)
            ' The number and the graph draw with the same offsets, zoom and string format. Only
            ' the graph receives drawKey.
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End Sub

#End Region

#Region "Write As XML"

        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class

#End Region

End Namespace
