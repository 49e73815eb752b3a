' Defines a bar-graph exercise set, whose grid size and scale settings are edited in a property
' grid and then applied to each exercise's BarGraph. CreateExercises first replaces Items with
' NumberOfExercises new BarGraphsExercise objects. CreateStructure then builds each graph with
' Columns and Rows. RefreshStructure formats each graph with the appearance and scale settings,
' refreshes its number label, and then measures every exercise in a second pass.
' ExerciseSetGenerate and SetupAfterOpen run these steps in that order before calling the base
' class. The set's settings go to and from XML through XmlUtilities with the "General" argument,
' and the exercises write no XML of their own.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Components
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Properties
Namespace Graphing
    ''' <summary>
    ''' The setters store any value they are given. The min/max ranges appear only in the
    ''' PropertyValidator attributes that the grid uses, so code that assigns these properties
    ''' directly is not held to those ranges.
    ''' </summary>
    Public Class BarGraphs
        Inherits DocData.ExerciseSet

#Region "Declarations"
#Region "Scope and Design"
        ''' <summary>
        ''' Columns and Rows reach the graphs only through CreateStructure, so a change takes effect
        ''' at the next ExerciseSetGenerate or SetupAfterOpen, not at Refresh.
        ''' </summary>
        Private _columns As Int32 = 10
        Private _rows As Int32 = 10
        ''' <summary>
        ''' Passed to BarGraph.Refresh as mirrorCoordinates. The grid text describes it as repeating
        ''' the scales on the opposite sides.
        ''' </summary>
        Private _mirrorScale As Boolean
        ''' <summary>
        ''' The grid comment measures this in hundredths of an inch, so the default 300 is three
        ''' inches. The validator allows 200 to 800.
        ''' </summary>
        Private _graphSize As Int32 = 300
#End Region

#Region "Scale"
        ''' <summary>
        ''' These five horizontal-scale fields feed the horizontal parameters of BarGraph.Refresh,
        ''' in the same order as they are declared.
        ''' </summary>
        Private _xVisible As Boolean = True
        Private _xStyle As GraphingCoordinateStyleEnumeration = _
            GraphingCoordinateStyleEnumeration.Numbers
        Private _xOrder As GraphingOrderEnumeration = _
            GraphingOrderEnumeration.Ascending
        Private _xStartPoint As Int32 = 1
        Private _xIncrement As Int32 = 1

        ''' <summary>
        ''' These are the vertical counterparts of the horizontal fields above. They fill the last
        ''' five parameters of BarGraph.Refresh.
        ''' </summary>
        Private _yVisible As Boolean = True
        Private _yStyle As GraphingCoordinateStyleEnumeration = _
            GraphingCoordinateStyleEnumeration.Numbers
        Private _yOrder As GraphingOrderEnumeration = _
            GraphingOrderEnumeration.Ascending
        Private _yStartPoint As Int32 = 1
        Private _yIncrement As Int32 = 1
#End Region
#End Region

#Region "Properties"
#Region "Scope and Design"

        ''' <summary>
        ''' The validator limits the grid to 2 through 40 columns. The same limits apply to Rows.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40), Browsable(True)> Public Property Columns() As Int32
            Get
                Return _columns
            End Get
            Set(ByVal value As Int32)
                _columns = value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40), Browsable(True)> Public Property Rows() As Int32
            Get
                Return _rows
            End Get
            Set(ByVal value As Int32)
                _rows = value
            End Set
        End Property

        <PropertyValueDisplayedAs("", ""), Browsable(True)> Public Property MirrorScale() As Boolean
            Get
                Return _mirrorScale
            End Get
            Set(ByVal value As Boolean)
                _mirrorScale = value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800), Browsable(True)> Public Property GraphSize() As Int32
            Get
                Return _graphSize
            End Get
            Set(ByVal value As Int32)
                _graphSize = value
            End Set
        End Property

#End Region

#Region "Scale"
        <PropertyValueDisplayedAs("", ""), Browsable(True)> Public Property XVisible() As Boolean
            Get
                Return _xVisible
            End Get
            Set(ByVal value As Boolean)
                _xVisible = value
            End Set
        End Property

        ''' <summary>
        ''' The grid labels the two style values "Numeric" and "Alphabetic". YStyle uses the same
        ''' labels.
        ''' </summary>
        <PropertyValueDisplayedAs("Numeric", "Alphabetic"), Browsable(True)> Public Property XStyle() As GraphingCoordinateStyleEnumeration
            Get
                Return _xStyle
            End Get
            Set(ByVal value As GraphingCoordinateStyleEnumeration)
                _xStyle = value
            End Set
        End Property

        <PropertyValueDisplayedAs("Ascending", "Descending"), Browsable(True)> Public Property XOrder() As GraphingOrderEnumeration
            Get
                Return _xOrder
            End Get
            Set(ByVal value As GraphingOrderEnumeration)
                _xOrder = value
            End Set
        End Property

        ''' <summary>
        ''' The start point may be negative, but the increment validator below starts at 1. Through
        ''' the grid, a scale therefore never steps by zero or backwards.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), Browsable(True)> Public Property XStartPoint() As Int32
            Get
                Return _xStartPoint
            End Get
            Set(ByVal value As Int32)
                _xStartPoint = value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)> Public Property XIncrement() As Int32
            Get
                Return _xIncrement
            End Get
            Set(ByVal value As Int32)
                _xIncrement = value
            End Set
        End Property

        <PropertyValueDisplayedAs("", ""), Browsable(True)> Public Property YVisible() As Boolean
            Get
                Return _yVisible
            End Get
            Set(ByVal value As Boolean)
                _yVisible = value
            End Set
        End Property

        <PropertyValueDisplayedAs("Numeric", "Alphabetic"), Browsable(True)> _
        Public Property YStyle() As GraphingCoordinateStyleEnumeration
            Get
                Return _yStyle
            End Get
            Set(ByVal value As GraphingCoordinateStyleEnumeration)
                _yStyle = value
            End Set
        End Property

        <PropertyValueDisplayedAs("Ascending", "Descending"), Browsable(True)> _
        Public Property YOrder() As GraphingOrderEnumeration
            Get
                Return _yOrder
            End Get
            Set(ByVal value As GraphingOrderEnumeration)
                _yOrder = value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999), Browsable(True)> Public Property YStartPoint() As Int32
            Get
                Return _yStartPoint
            End Get
            Set(ByVal value As Int32)
                _yStartPoint = value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)> Public Property YIncrement() As Int32
            Get
                Return _yIncrement
            End Get
            Set(ByVal value As Int32)
                _yIncrement = value
            End Set
        End Property

#End Region
#End Region

#Region "Methods"
        ''' <summary>
        ''' Builds the editor in three stages: the base's initial entries, this set's entries, then
        ''' the base's final entries. Every entry added here is bound to a property of Me by name
        ''' and tagged ExerciseSetGenerate.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            ' pe1 is the parent that GetInitialProperties returns. pe3 is reused for each
            ' top-level entry and later holds each subcategory. pe4 holds the entries nested
            ' inside a subcategory.
            Dim pe1 As PropertyEnumerator = Nothing
            Dim pe3 As PropertyEnumerator = Nothing
            Dim pe4 As PropertyEnumerator = Nothing
            pe1 = GetInitialProperties(propGrid)

            pe3 = propGrid.AppendProperty(pe1, PropertyIdEnumeration.UpDownButton1, "Columns", Me, "Columns", "")
            pe3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe3.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
            pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pe3 = propGrid.AppendProperty(pe1, PropertyIdEnumeration.UpDownButton1, "Rows", Me, "Rows", "")
            pe3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe3.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
            pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pe3 = propGrid.AppendProperty(pe1, PropertyIdEnumeration.CheckBox, _
                    "Mirror Scale", Me, "MirrorScale", "")
            pe3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe3.Property.Value.Look = New PropertyCheckboxLook
            pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe3.Property.Comment = ("Determines whether the scales are mirrored on the opposite sides " & _
                                   "of the graph.")

            pe3 = propGrid.AppendProperty(pe1, PropertyIdEnumeration.UpDownButton5, _
                    "Graph Size", Me, "GraphSize", "")
            pe3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe3.Property.Comment = "Sets the graph size in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
            pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Scale
            pe3 = propGrid.AppendSubCategory(pe1, PropertyIdEnumeration.General, "Horizontal Scale")
            ' pe3 now points at the "Horizontal Scale" subcategory, so each entry appended to pe3
            ' below is nested under it.
            pe4 = propGrid.AppendProperty(pe3, PropertyIdEnumeration.CheckBox, _
                    "Visible", Me, "XVisible", "")
            pe4.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe4.Property.Value.Look = New PropertyCheckboxLook
            pe4.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe4.Property.Comment = "Determines whether the horizontal scale is visible on the graph."

            ' Style and Order get no Feel here, unlike the checkbox and up-down entries. Their
            ' editing is left to the grid's handling of the enumeration type.
            pe4 = propGrid.AppendProperty(pe3, PropertyIdEnumeration.General, _
                       "Style", Me, "XStyle", "")
            pe4.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe4.Property.Comment = "Sets the style for the horizontal scale."

            pe4 = propGrid.AppendProperty(pe3, PropertyIdEnumeration.General, _
                    "Order", Me, "XOrder", "")
            pe4.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe4.Property.Comment = "Sets the horizontal scale order."

            ' This entry uses UpDownButton5 like Graph Size, but no "editupdown" Feel is
            ' registered for it.
            pe4 = propGrid.AppendProperty(pe3, PropertyIdEnumeration.UpDownButton5, _
                    "Start Point", Me, "XStartPoint", "")
            pe4.Property.Comment = "Sets the starting point for the horizontal scale. Valid values: -999 to 999"
            pe4.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pe4 = propGrid.AppendProperty(pe3, PropertyIdEnumeration.UpDownButton5, _
                    "Increment", Me, "XIncrement", "")
            pe4.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
            pe4.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Scale
            pe3 = propGrid.AppendSubCategory(pe1, PropertyIdEnumeration.General, "Vertical Scale")
            ' pe3 is reassigned to the "Vertical Scale" subcategory, and the five vertical entries
            ' mirror the horizontal ones.
            pe4 = propGrid.AppendProperty(pe3, PropertyIdEnumeration.CheckBox, _
                    "Visible", Me, "YVisible", "")
            pe4.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe4.Property.Value.Look = New PropertyCheckboxLook
            pe4.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe4.Property.Comment = "Determines whether the vertical scale is visible on the graph."

            pe4 = propGrid.AppendProperty(pe3, PropertyIdEnumeration.General, _
                       "Style", Me, "YStyle", "")
            pe4.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe4.Property.Comment = "Sets the style for the  vertical scale."

            pe4 = propGrid.AppendProperty(pe3, PropertyIdEnumeration.General, _
                    "Order", Me, "YOrder", "")
            pe4.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe4.Property.Comment = "Sets the vertical scale order."

            pe4 = propGrid.AppendProperty(pe3, PropertyIdEnumeration.UpDownButton5, _
                    "Start Point", Me, "YStartPoint", "")
            pe4.Property.Comment = "Sets the starting point for the  vertical scale. Valid values: -999 to 999"
            pe4.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            pe4 = propGrid.AppendProperty(pe3, PropertyIdEnumeration.UpDownButton5, _
                    "Increment", Me, "YIncrement", "")
            pe4.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
            pe4.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Done.
            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' ElementName becomes the XML element name in WriteElement. A new set starts with two
        ''' exercises and no answer bank.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ElementName = "Graphing.BarGraphs"
            Name = "Bar Graphs"
            Instructions.Text = My.Resources.InstructionsCompleteGraph
            HasAnswerBank = False
            NumberOfExercises = 2     ' Default value.
        End Sub

        ''' <summary>
        ''' CreateExercises must run before CreateStructure, because CreateStructure only builds the
        ''' graphs already in Items.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Exercises are not read back from XML, so after a document loads they are recreated from
        ''' the loaded settings. They are then formatted and measured before width is passed to the
        ''' base.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Int32)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first, and then the current settings are reapplied to the existing
        ''' graphs without rebuilding them.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Does nothing, because an exercise holds only the grid built by CreateStructure.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
        End Sub

#Region "Methods"
        ''' <summary>
        ''' Any previous exercises are discarded. With NumberOfExercises = 2 the loop creates
        ''' indexes 0 and 1, and with 0 it creates none and leaves Items empty.
        ''' </summary>
        Public Sub CreateExercises()
            ' Clear the list first...

            Me.Items.Clear()
            For i As Int32 = 0 To (NumberOfExercises - 1)
                Dim ex As BarGraphsExercise = New BarGraphsExercise
                ex.ExerciseIndex = i
                Me.Items.Add(ex)
            Next
        End Sub

        Public Sub CreateStructure()
            ' The For Each casts every item to BarGraphsExercise, so an item of any other type
            ' raises InvalidCastException.
            For Each ex As BarGraphsExercise In Items
                ex.CreateStructure(Me.Columns, Me.Rows)
            Next
        End Sub

        ''' <summary>
        ''' The loops run in two passes. CalculateDimensions reads Graph.Width, Graph.Height and
        ''' ExerciseNumberingAreaWidth, so it runs only after every graph and number label has been
        ''' refreshed with the current size and fonts.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each ex As BarGraphsExercise In Items
                ex.RefreshStructureFormat(Appearance.MyFont, _
                        Appearance.MyColor, Appearance.MyKeyColor, _
                        Me.MirrorScale, Me.GraphSize, _
                        Me.XVisible, Me.XStyle, Me.XOrder, Me.XStartPoint, Me.XIncrement, _
                        Me.YVisible, Me.YStyle, Me.YOrder, Me.YStartPoint, Me.YIncrement)
                ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each ex As BarGraphsExercise In Items
                ex.CalculateDimensions()
            Next
        End Sub
#End Region

#Region "Serialization"
        ''' <summary>
        ''' Opens an element named ElementName in the namespace and writes this set's properties.
        ''' The base then writes its content inside the same element before it is closed, so the
        ''' base data sits nested within it.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            ' Write the properties of this element.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Follows the same pattern as WriteElement, but wraps this set's properties and the base
        ''' options in an "Options" element.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement("Options", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' A null iterator returns without changing any settings or calling the base. Otherwise
        ''' this set's properties are read before the common ones.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            XmlUtilities.ReadProperties(iterator, Me, "General")

            ' Read the common properties 
            ' of an ExerciseSet.
            MyBase.ReadElement(iterator)
        End Sub

        ''' <summary>
        ''' Reads this set's options before the base options, mirroring the order used by
        ''' WriteOptions.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            XmlUtilities.ReadProperties(iterator, Me, "General")

            ' Read common options for an ExerciseSet.
            MyBase.ReadOptions(iterator)
        End Sub
#End Region

#Region "Overrides Sub Methods"

        ''' <summary>
        ''' A null or non-exercise item gives Nothing, which as a Boolean is False. An exercise item
        ''' is cast to BarGraphsExercise and throws if it is another kind. When Edit returns True,
        ''' the answer bank entry at that exercise's index is replaced. Otherwise the function ends
        ''' with its default, False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return Nothing
            Dim ex As BarGraphsExercise = CType(item, BarGraphsExercise)
            If ex.Edit Then
                AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, _
                    ex.AcquireFormattedSolution)
                Return True
            End If
        End Function

        ''' <summary>
        ''' Every field declared in this class is a value type, so MemberwiseClone copies all the
        ''' settings. The copy is then passed to the base Clone, which completes the rest.
        ''' </summary>
        Public Overrides Function Clone() As Object
            ' Start by cloning the primitives, then 
            ' manually clone the references...

            ' Clone the primitives.
            Dim eseTemp As BarGraphs = CType(MemberwiseClone(), BarGraphs)

            ' Now call the base-class's 'Clone' method and cast the return 
            ' value as a BarGraphs type.
            eseTemp = CType(MyBase.Clone(eseTemp), BarGraphs)

            Return eseTemp
        End Function
#End Region
#End Region
    End Class

    ''' <summary>
    ''' Represents one exercise: a number label followed by a BarGraph. Sizing, positioning,
    ''' recoloring and drawing are all forwarded to the graph, which sits ExerciseNumberingAreaWidth
    ''' plus 4 to the right of the exercise's left edge.
    ''' </summary>
    Public Class BarGraphsExercise
        Inherits Exercise

#Region "Declarations"
        ''' <summary>
        ''' Each exercise gets its own BarGraph. Clone replaces it with a copy of the graph, so
        ''' copies do not share one graph object.
        ''' </summary>
        Private _graph As New BarGraph
#End Region

#Region "Properties"
        Public Property Graph() As BarGraph
            Get
                Return _graph
            End Get
            Set(ByVal value As BarGraph)
                _graph = value
            End Set
        End Property
#End Region

#Region "Methods"
        Public Sub CreateStructure(ByVal columns As Int32, ByVal rows As Int32)
            Graph.Build(columns, rows)
        End Sub

        ''' <summary>
        ''' A null font is replaced with a 12-point sans-serif font from Utilities, and all other
        ''' arguments are passed to Graph.Refresh unchanged.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, _
                ByVal mirrorCoordinates As Boolean, ByVal graphSize As Int32, _
                ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, _
                ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Int32, _
                ByVal horizontalIncrement As Int32, ByVal verticalVisible As Boolean, _
                ByVal verticalStyle As GraphingCoordinateStyleEnumeration, _
                ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Int32, _
                ByVal verticalIncrement As Int32)
            If font Is Nothing Then font = Utilities.GetFullStyleSansSerifFont(12.0!)
            Graph.Refresh(font, color, keyColor, mirrorCoordinates, graphSize, _
                horizontalVisible, horizontalStyle, horizontalOrder, _
                horizontalStartPoint, horizontalIncrement, verticalVisible, _
                verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement)
        End Sub

        ''' <summary>
        ''' Inner sizes equal the graph's size. For example, a graph 300 wide with a numbering area
        ''' 30 wide gives OuterWidth = 300 + 4 + 30 = 334. The 4 matches the gap used in
        ''' SetLocationLeft.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerWidth = Graph.Width
            OuterWidth = Graph.Width + 4 + ExerciseNumberingAreaWidth
            InnerHeight = Graph.Height
        End Sub

        ''' <summary>
        ''' With left = 100 and a numbering area 30 wide, the graph's left edge is 100 + 30 + 4 =
        ''' 134. This keeps it clear of the number label counted in OuterWidth.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Int32, ByVal columnWidth As Int32)
            MyBase.SetLocationLeft(left, columnWidth)
            Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
        End Sub

        ''' <summary>
        ''' The graph shares the exercise's top, so the number label and the graph start on the same
        ''' line.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Int32)
            MyBase.SetLocationTop(top)
            Graph.SetLocationTop(top)
        End Sub

        ''' <summary>
        ''' Only the graph receives the key color. The number label is not passed it.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Graph.RefreshKeyColor(keyColor)
        End Sub

        ''' <summary>
        ''' Shows an information message and returns False, so BarGraphs.EditItem returns False
        ''' without touching the answer bank.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            ' There is currently no editor object for this shape.
            MessageBox.Show(My.Resources.MessageNoEditor, _
                My.Application.Info.ProductName, _
                MessageBoxButtons.OK, MessageBoxIcon.Information, _
                MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
            Return False
        End Function

        ''' <summary>
        ''' No text solution exists for this exercise, so Nothing is returned.
        ''' </summary>
        Public Overrides Function AcquireFormattedSolution() As String
            Return Nothing
        End Function

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
            ' Change the colors of the text
            Graph.ApplyFontColorChange(newColor)
        End Sub

        ''' <summary>
        ''' The base position and the graph move by the same amount, so the numbering-area offset
        ''' set in SetLocationLeft is preserved.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Graph.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' Shifts the exercise and its graph by the same vertical amount, keeping their tops
        ''' aligned as SetLocationTop placed them.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Int32)
            MyBase.AdjustLocationTop(topAdjustment)
            Graph.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' MemberwiseClone would leave the copy sharing the number label and the graph. Both are
        ''' cloned separately so the copy can be moved or reformatted on its own.
        ''' </summary>
        Public Overrides Function Clone() As Object
            ' Start by cloning the primitives, then 
            ' manually clone the references.

            ' Clone the primitives.
            Dim thisObject As BarGraphsExercise = CType(Me.MemberwiseClone, BarGraphsExercise)

            ' Clone the references.
            thisObject.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
            thisObject.Graph = CType(Me.Graph.Clone, BarGraph)

            Return thisObject
        End Function

        ''' <summary>
        ''' The number label and then the graph are drawn with the same offsets, zoom and format.
        ''' Only the graph receives drawKey.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, _
                ByVal offsetLeft As Int32, ByVal offsetTop As Int32, _
                ByVal zoom As Single, ByVal stringFormat As StringFormat, drawKey As Boolean)
            ' Draw the exercise number
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

            ' Draw the graph.
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End Sub

        ''' <summary>
        ''' Returns Nothing and writes nothing. The exercises are rebuilt from the set's settings by
        ''' SetupAfterOpen.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function
#End Region
    End Class
End Namespace
