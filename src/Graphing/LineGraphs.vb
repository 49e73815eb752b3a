' Defines a worksheet exercise set of blank line graphs and the exercise type that holds one graph
' each. The set keeps grid size, graph size, mirroring and the options for both scales. It exposes
' them in a property grid and saves and loads them as XML. Creating a new document runs
' ExerciseSetGenerate, which builds the exercises and then their grids. Opening a document runs
' SetupAfterOpen instead, which also applies the formatting. Every layout pass pushes the set's
' shared options down to each exercise, which hands them to its graph. Then each exercise takes
' its size from that graph.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Configuration
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Graphing
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.DocData
Imports VisualHint.SmartPropertyGrid

Namespace Graphing
''' <summary>
''' Owns the options shared by every graph in the set. The exercises themselves are rebuilt from
''' NumberOfExercises whenever the set is generated or opened, so the options, not the exercises,
''' are the state that matters here.
''' </summary>
Public Class LineGraphs
    Inherits DocData.ExerciseSet

#Region " Declarations "

    'Global Options
    Private _columns As Integer = 10
    ''' <summary>
    ''' Each graph defaults to a 10 by 10 grid. Only CreateStructure passes these counts to the
    ''' graphs, so changing them has no effect on existing exercises until the structure is rebuilt.
    ''' </summary>
    Private _rows As Integer = 10
    Private _mirrorScale As Boolean
    Private _graphSize As Integer = 300

    'Horizontal Scale Options
    Private _xVisible As Boolean = True
    Private _xStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
    Private _xOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
    ''' <summary>
    ''' The start points have no initializer, so they default to 0. With an increment of 1, a
    ''' numeric ascending scale therefore starts at 0 and counts up by 1.
    ''' </summary>
    Private _xStartPoint As Integer
    Private _xIncrement As Integer = 1

    'Vertical Scale Options
    Private _yVisible As Boolean = True
    Private _yStyle As GraphingCoordinateStyleEnumeration = GraphingCoordinateStyleEnumeration.Numbers
    Private _yOrder As GraphingOrderEnumeration = GraphingOrderEnumeration.Ascending
    Private _yStartPoint As Integer
    Private _yIncrement As Integer = 1

#End Region

#Region " Properties "

    'Global Options
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)> Public Property Columns() As Integer
        Get
            Return _columns
        End Get
        Set(ByVal value As Integer)
            ' The setter stores any value. The 2 to 40 range is declared only through the
            ' validator attribute used by the property grid.
            _columns = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 40)> Public Property Rows() As Integer
        Get
            Return _rows
        End Get
        Set(ByVal value As Integer)
            _rows = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("", "")> Public Property MirrorScale() As Boolean
        Get
            Return _mirrorScale
        End Get
        Set(ByVal value As Boolean)
            _mirrorScale = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> Public Property GraphSize() As Integer
        Get
            Return _graphSize
        End Get
        Set(ByVal value As Integer)
            ' The value is in hundredths of an inch, so the grid's 200 to 800 range gives graphs
            ' from 2 to 8 inches.
            _graphSize = value
        End Set
    End Property

    'Horizontal Scale Options
    <Browsable(True), PropertyValueDisplayedAs("", "")> Public Property XVisible() As Boolean
        Get
            Return _xVisible
        End Get
        Set(ByVal value As Boolean)
            _xVisible = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Numeric", "Alphabetic")> Public Property XStyle() As GraphingCoordinateStyleEnumeration
        Get
            Return _xStyle
        End Get
        Set(ByVal value As GraphingCoordinateStyleEnumeration)
            _xStyle = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Ascending", "Descending")> Public Property XOrder() As GraphingOrderEnumeration
        Get
            Return _xOrder
        End Get
        Set(ByVal value As GraphingOrderEnumeration)
            _xOrder = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> Public Property XStartPoint() As Integer
        Get
            Return _xStartPoint
        End Get
        Set(ByVal value As Integer)
            _xStartPoint = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> Public Property XIncrement() As Integer
        Get
            Return _xIncrement
        End Get
        Set(ByVal value As Integer)
            ' The grid validator keeps the increment at 1 or more. As before, the setter itself
            ' accepts any integer.
            _xIncrement = value
        End Set
    End Property

    'Vertical Scale Options
    <Browsable(True), PropertyValueDisplayedAs("", "")> Public Property YVisible() As Boolean
        Get
            Return _yVisible
        End Get
        Set(ByVal value As Boolean)
            _yVisible = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Numeric", "Alphabetic")> Public Property YStyle() As GraphingCoordinateStyleEnumeration
        Get
            Return _yStyle
        End Get
        Set(ByVal value As GraphingCoordinateStyleEnumeration)
            _yStyle = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Ascending", "Descending")> Public Property YOrder() As GraphingOrderEnumeration
        Get
            Return _yOrder
        End Get
        Set(ByVal value As GraphingOrderEnumeration)
            _yOrder = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> Public Property YStartPoint() As Integer
        Get
            Return _yStartPoint
        End Get
        Set(ByVal value As Integer)
            _yStartPoint = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> Public Property YIncrement() As Integer
        Get
            Return _yIncrement
        End Get
        Set(ByVal value As Integer)
            _yIncrement = value
        End Set
    End Property

#End Region

#Region " GetProperties "

    ''' <summary>
    ''' Builds the grid rows for this set. The rows sit between the base class's initial and final
    ''' rows, in the order they are appended here.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If (propGrid Is Nothing) Then
            Throw New ArgumentNullException("propGrid")
        End If

        ' pe1 is the set's top-level category and pe2 is the current subcategory or top-level row.
        ' pe2a holds rows nested inside a subcategory.
        Dim pe1 As PropertyEnumerator = Nothing
        Dim pe2 As PropertyEnumerator = Nothing
        Dim pe2a As PropertyEnumerator = Nothing
        pe1 = GetInitialProperties(propGrid)

        ' Each row is bound to this object through the property name given as the fifth argument.
        ' That string must match the property exactly, or the row cannot read or write the value.
        pe2 = propGrid.AppendProperty(pe1, PropertyIdEnumeration.UpDownButton1, "Columns", Me, "Columns", "")
        pe2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pe2.Property.Comment = "Determines the number of columns in the graph. Range 2 to 40."
        pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe2 = propGrid.AppendProperty(pe1, PropertyIdEnumeration.UpDownButton1, "Rows", Me, "Rows", "")
        pe2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pe2.Property.Comment = "Determines the number of rows in the graph. Range 2 to 40."
        pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe2 = propGrid.AppendProperty(pe1, PropertyIdEnumeration.CheckBox, "Mirror Scale", Me, "MirrorScale", "")
        pe2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe2.Property.Value.Look = New PropertyCheckboxLook
        pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe2.Property.Comment = "Determines whether the scales are mirrored on the opposite sides of the graph."

        pe2 = propGrid.AppendProperty(pe1, PropertyIdEnumeration.UpDownButton5, "Graph Size", Me, "GraphSize", "")
        pe2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pe2.Property.Comment = "Sets the graph size in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 to 800."
        pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Start the horizontal scale group. The rows appended to pe2 below nest under it rather
        ' than under pe1.
        pe2 = propGrid.AppendSubCategory(pe1, PropertyIdEnumeration.General, "Horizontal Scale")

        pe2a = propGrid.AppendProperty(pe2, PropertyIdEnumeration.CheckBox, "Visible", Me, "XVisible", "")
        pe2a.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe2a.Property.Value.Look = New PropertyCheckboxLook
        pe2a.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe2a.Property.Comment = "Determines whether the horizontal scale is visible on the graph."

        pe2a = propGrid.AppendProperty(pe2, PropertyIdEnumeration.General, "Style", Me, "XStyle", "")
        pe2a.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe2a.Property.Comment = "Sets the style for the horizontal scale."

        pe2a = propGrid.AppendProperty(pe2, PropertyIdEnumeration.General, "Order", Me, "XOrder", "")
        pe2a.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe2a.Property.Comment = "Sets the horizontal scale order."

        pe2a = propGrid.AppendProperty(pe2, PropertyIdEnumeration.UpDownButton5, "Start Point", Me, "XStartPoint", "")
        pe2a.Property.Comment = "Sets the starting point for the horizontal scale. Valid values: -999 to 999"
        pe2a.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe2a = propGrid.AppendProperty(pe2, PropertyIdEnumeration.UpDownButton5, "Increment", Me, "XIncrement", "")
        pe2a.Property.Comment = "Sets the increment for the horizontal scale. Valid values: 1 to 999"
        pe2a.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Reusing pe2 here starts a new vertical scale group. The rows that follow attach to it
        ' instead of to the horizontal group.
        pe2 = propGrid.AppendSubCategory(pe1, PropertyIdEnumeration.General, "Vertical Scale")

        pe2a = propGrid.AppendProperty(pe2, PropertyIdEnumeration.CheckBox, "Visible", Me, "YVisible", "")
        pe2a.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe2a.Property.Value.Look = New PropertyCheckboxLook
        pe2a.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe2a.Property.Comment = "Determines whether the vertical scale is visible on the graph."

        pe2a = propGrid.AppendProperty(pe2, PropertyIdEnumeration.General, "Style", Me, "YStyle", "")
        pe2a.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe2a.Property.Comment = "Sets the style for the  vertical scale."

        pe2a = propGrid.AppendProperty(pe2, PropertyIdEnumeration.General, "Order", Me, "YOrder", "")
        pe2a.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe2a.Property.Comment = "Sets the vertical scale order."

        pe2a = propGrid.AppendProperty(pe2, PropertyIdEnumeration.UpDownButton5, "Start Point", Me, "YStartPoint", "")
        pe2a.Property.Comment = "Sets the starting point for the  vertical scale. Valid values: -999 to 999"
        pe2a.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe2a = propGrid.AppendProperty(pe2, PropertyIdEnumeration.UpDownButton5, "Increment", Me, "YIncrement", "")
        pe2a.Property.Comment = "Sets the increment for the  vertical scale. Valid values: 1 to 999"
        pe2a.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Called last so the base class can append its own rows after every scale option.
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " New "

    ''' <summary>
    ''' Runs both when a document is created and when one is opened. So it only sets identity and
    ''' defaults and builds no exercises.
    ''' </summary>
    Public Sub New()
        ' This name becomes the XML element written by WriteElement.
        ElementName = "Graphing.LineGraphs"
        Name = "Line Graphs"
        Instructions.Text = My.Resources.InstructionsCompleteGraph
        HasAnswerBank = False
        ' A new set starts with two graphs unless NumberOfExercises is changed later.
        NumberOfExercises = 2 'Default setting
    End Sub

#End Region

#Region " ExerciseSetGenerate "

    'Frequently Asked Question:  Why can't I build exercises in a constructor?
    'When a document is created new, Sub New is called,
    'when a document is open, Sub New is also called.
    'When a document is created new, I want to 
    '   1.  call Sub ExerciseSetGenerate (this Sub)
    '   2.  not call Sub SetupAfterOpen
    'NOTE: Sub SetupAfterOpen (NOT Sub New) is called when a document is open.

    Public Overrides Sub ExerciseSetGenerate()
        ' The exercises must exist before CreateStructure, which builds a grid inside each item of
        ' Items.
        CreateExercises()
        CreateStructure()

        'Base Call
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' The opening path has already loaded the options and NumberOfExercises. It rebuilds every
    ''' exercise from them and applies formatting before the base class finishes its setup.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        'Base Call
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first; after it, every graph is formatted again and resized with the
    ''' set's current options.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Left empty on purpose. Regenerating keeps the existing graphs, because a blank graph has no
    ''' random data to replace.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Do Nothing - Inherit data already existing
    End Sub
#End Region

#Region " CreateExercises "

    ''' <summary>
    ''' Discards any existing exercises and adds NumberOfExercises new ones with indices 0, 1 and so
    ''' on. With a count of 0 the loop runs from 0 to -1, so no exercise is added.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()

        'Create New Exercises
        Dim exercise As LineGraphsExercise
        For i As Integer = 0 To NumberOfExercises - 1
            exercise = New LineGraphsExercise
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

#End Region

#Region " CreateStructure "

    ''' <summary>
    ''' Every item is treated as a LineGraphsExercise. This holds because CreateExercises fills
    ''' Items with only that type.
    ''' </summary>
    Public Sub CreateStructure()
        Dim exercise As LineGraphsExercise
        For Each exercise In Items
            exercise.CreateStructure(_columns, _rows)
        Next
    End Sub

#End Region

#Region " RefreshStructure "

    ''' <summary>
    ''' Formatting runs as a full pass before any sizing. So CalculateDimensions reads each graph's
    ''' width and height only after its font, size and scales have been applied.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise, exercise2 As LineGraphsExercise
        For Each exercise In Items
            ' The font and colors come from the set's appearance settings. The remaining arguments
            ' are this set's shared graph and scale options, in the order RefreshStructureFormat
            ' expects.
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, _mirrorScale, _graphSize, _xVisible, _xStyle, _xOrder, _xStartPoint, _xIncrement, _yVisible, _yStyle, _yOrder, _yStartPoint, _yIncrement)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise2 In Items
            exercise2.CalculateDimensions()
        Next
    End Sub

#End Region

#Region " WriteElement "

    ''' <summary>
    ''' A null writer throws. The element holds this class's General properties first and then the
    ''' base class output, nested inside before the element is closed.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write Base Class Properties
        writer = MyBase.WriteElement(writer)

        writer.WriteEndElement()

        'Return value
        Return (writer)
    End Function

#End Region

#Region " WriteOptions "

    ''' <summary>
    ''' Saves the same General properties as WriteElement, but wraps them in an Options element with
    ''' the base options following inside it.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        'Write Elements
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        'Write Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write Base Class Properties
        writer = MyBase.WriteOptions(writer)

        writer.WriteEndElement()

        'Return value
        Return (writer)
    End Function

#End Region

#Region " ReadElement "

    ''' <summary>
    ''' A null iterator is silently ignored, unlike the writers, which throw. Properties are read in
    ''' the same order WriteElement writes them.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If (iterator Is Nothing) Then Exit Sub

        'Read Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Read Base Class Properties
        MyBase.ReadElement(iterator)
    End Sub

#End Region

#Region " ReadOptions "

    ''' <summary>
    ''' Mirrors WriteOptions: this class's General properties first, then the base class options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If (iterator Is Nothing) Then Exit Sub

        'Read Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Read Base Class Properties
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region " EditItem "

    ''' <summary>
    ''' CType throws if an item marked as an exercise is not a LineGraphsExercise. When the item is
    ''' null, not an exercise, or Edit returns False, no Return runs and the function yields the
    ''' Boolean default, False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        Dim exercise As LineGraphsExercise

        If (Not item Is Nothing) Then
            If (item.ItemType = ItemTypeEnumeration.Exercise) Then
                exercise = CType(item, LineGraphsExercise)
                If (exercise.Edit) Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                    Return True
                End If
            End If
        End If
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        ' MemberwiseClone makes a shallow copy. The result is passed to the base Clone overload,
        ' which receives the copy.
        Dim obj As LineGraphs = DirectCast(Me.MemberwiseClone, LineGraphs)
        obj = DirectCast(Clone(obj), LineGraphs)

        'Since we want a Deep Copy we must fully clone each element
        Return (obj)
    End Function

#End Region

End Class 'End LineGraphs

#Region " LineGraphsExercise "

''' <summary>
''' One exercise on the sheet. It pairs the inherited exercise number label with a single LineGraph
''' and keeps the two aligned when the exercise is laid out or moved.
''' </summary>
Public Class LineGraphsExercise
    Inherits Items.Exercise

#Region " Declarations "

    ''' <summary>
    ''' Each exercise owns its own graph from construction. Clone replaces it so that copies do not
    ''' share it.
    ''' </summary>
    Private _graph As LineGraph = New LineGraph

#End Region

#Region " Properties "

    Public Property Graph() As LineGraph
        Get
            Return _graph
        End Get
        Set(ByVal value As LineGraph)
            _graph = value
        End Set
    End Property

#End Region

#Region " CreateStructure "

    ''' <summary>
    ''' Rebuilds this graph's grid with the given column and row counts.
    ''' </summary>
    Public Sub CreateStructure(ByVal columns As Integer, ByVal rows As Integer)
        Graph.Build(columns, rows)
    End Sub

#End Region

#Region " RefreshStructureFormat "

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer)
        ' A missing font falls back to a 12-point sans serif font, so the graph always receives
        ' one.
        If (font Is Nothing) Then
            font = Utilities.GetFullStyleSansSerifFont(12.0F)
        End If
        Graph.Refresh(font, color, keyColor, mirrorCoordinates, graphSize, horizontalVisible, horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, verticalVisible, verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement)
    End Sub

#End Region

#Region " CalculateDimensions "

    Public Overrides Sub CalculateDimensions()
        'Sets the width & height of the exercise from the graph

        Me.InnerWidth = Graph.Width
        ' The outer width adds a 4-unit gap and the numbering area to the graph width. For
        ' example, a 300-wide graph with a 30-wide numbering area gives 334. SetLocationLeft uses
        ' the same 4-unit gap, so the two must change together.
        Me.OuterWidth = Graph.Width + 4 + Me.ExerciseNumberingAreaWidth
        Me.InnerHeight = Graph.Height
    End Sub

#End Region

#Region " SetLocationLeft "

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The graph starts after the numbering area plus the same 4-unit gap. For example, left 50
        ' with a 30-wide numbering area places the graph at 84.
        Graph.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth + 4)
    End Sub

#End Region

#Region " SetLocationTop "

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' The graph shares the exercise's top edge, so the number and the graph line up.
        Graph.SetLocationTop(top)
    End Sub

#End Region

#Region " ApplyKeyColorChange "

    ''' <summary>
    ''' Only the graph uses the key color. Neither the base exercise nor the number label receives
    ''' it.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Graph.RefreshKeyColor(keyColor)
    End Sub

#End Region

#Region " Edit "

    Public Overrides Function Edit() As Boolean
        ' Shows a notice that this exercise type has no editor. Returning False tells EditItem
        ' that nothing changed.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        Return (False)
    End Function

#End Region

#Region " AcquireFormattedSolution "

    ''' <summary>
    ''' A blank graph has no solution text, so Nothing is returned.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return Nothing
    End Function

#End Region

#Region " ApplyFontColorChange "

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        Graph.ApplyFontColorChange(newColor)
    End Sub

#End Region

#Region " AdjustLocationLeft "

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' The base exercise and the graph are shifted by the same amount, so the graph keeps its
        ' offset from the number area.
        Graph.AdjustLocationLeft(leftAdjustment)
    End Sub

#End Region

#Region " AdjustLocationTop "

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        ' The same vertical shift goes to both, so they stay aligned.
        Graph.AdjustLocationTop(topAdjustment)
    End Sub

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        'Shallow Copy (Single-level)
        Dim obj As LineGraphsExercise = DirectCast(Me.MemberwiseClone, LineGraphsExercise)

        'Deep Copy (Multi-level) -- Since Classes are implicit shared references, we must...
        obj.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
        ' Without these clones, the copy would share the original's label and graph, and changing
        ' one would change the other.
        obj.Graph = DirectCast(Me.Graph.Clone, LineGraph)

        Return (obj)
    End Function

#End Region

#Region " Draw "

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
                              ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        ' The number is drawn first and then the graph, both with the same offsets and zoom.
        ' drawKey is passed only to the graph.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Graph.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
    End Sub

#End Region

#Region " XmlWriter "
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class 'End LineGraphsExercise

#End Region

End Namespace
