' Lays out one polygon exercise: a shape stacked above an answer label and a horizontal answer
' line, all placed to the right of the exercise numbering area. The value-set constructor copies
' the polygon's name and side count from a PolygonsValueSet. The label text comes from that set's
' Solution when RefreshStructureFormat runs. RefreshStructureFormat must run before
' CalculateDimensions, which reads the sizes it sets; the SetLocation and AdjustLocation methods
' then place or shift all three parts together. PolygonsValueSet holds the name, side count and
' image key, derives the solution text for a task, and reads and writes itself as one XML element.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items

Namespace Geometry
Public Class PolygonsExercise
    Inherits Exercise

#Region " Private Variables "
    ''' <summary>
    ''' Answer key text, drawn only when the key is requested; its width and height drive both the
    ''' layout size and where the answer line goes.
    ''' </summary>
    Private _labelAnswer As New XLabel
    ''' <summary>
    ''' Underline beneath the answer label; its colour follows the font colour, not the key colour.
    ''' </summary>
    Private _lineAnswer As New XLine
    Private _polygon As New Polygon
    ''' <summary>
    ''' Source of the answer text and, through the value-set constructor, of the polygon's name and
    ''' sides; the default constructor leaves it an empty set.
    ''' </summary>
    Private _valueSet As New PolygonsValueSet
    Private disposedValue As Boolean
#End Region ' Private Variables

#Region " Properties "
    Public Property Polygon() As Polygon
        Get
            Return _polygon
        End Get
        Set(ByVal Value As Polygon)
            _polygon = Value
        End Set
    End Property  ' Polygon

    Public Property ValueSet() As PolygonsValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal Value As PolygonsValueSet)
            _valueSet = Value
        End Set
    End Property  ' ValueSet
#End Region  ' Properties

#Region " Constructors "
    ''' <summary>
    ''' Standard Constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Value Set Constructor
    ''' </summary>
    Public Sub New(ByVal valueSet As PolygonsValueSet)
        MyBase.New()
        ' The polygon takes its name and side count from the set before AcquireMetaImage is
        ' called. The solution is not calculated here, so the label shows whatever Solution holds
        ' when RefreshStructureFormat runs.
        _valueSet = valueSet
        _polygon.Name = valueSet.Name
        _polygon.Sides = valueSet.Sides
        _polygon.AcquireMetaImage()
    End Sub
#End Region  ' Constructors

#Region "Subs and Functions"
    Public Overrides Sub CreateStructure()
        ' Near alignment puts the answer text at the label's left edge, which SetLocationLeft
        ' lines up with the polygon's left edge.
        _labelAnswer.Alignment = Drawing.StringAlignment.Near
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, _
                                            ByVal color As Drawing.Color, _
                                            ByVal keyColor As Drawing.Color, _
                                            ByVal size As Integer)
        ' A missing font falls back to 12-point regular Arial from the worksheet font helper, so
        ' the label still has a font before it is measured.
        If font Is Nothing Then
            font = Utilities.GetSafeWorksheetFont("Arial", 12.0F, Drawing.FontStyle.Regular)
        End If
        ' The polygon is kept square: a size of 100 gives a 100 by 100 shape.
        _polygon.Height = size
        _polygon.Width = size
        _labelAnswer.Text = _valueSet.Solution
        _labelAnswer.Font = font
        _labelAnswer.Color = keyColor
        ' Measuring the label here fills in the Width and Height that CalculateDimensions and
        ' SetLocationTop read later, so this method must run before them.
        _labelAnswer.CalculateDimensions()
        _lineAnswer.Color = color
    End Sub

    Public Overrides Sub CalculateDimensions()
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub

#Region "Size and Location"
    Private Sub CalculateInnerWidthHorizontal()
        ' Inner width is the wider of shape and label, and outer width adds the numbering area.
        ' For example, polygon 100, label 140 and numbering 30 give inner 140 and outer 170.
        Dim innerWidth As Integer
        ' Find larger of answer and polygon
        If _polygon.Width > _labelAnswer.Width Then
            innerWidth = _polygon.Width
        Else
            innerWidth = _labelAnswer.Width
        End If
        Me.InnerWidth = innerWidth
        Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Stack height is the polygon, a 2-unit gap, the label, then the line's Width: 100 + 2 +
        ' 20 + 1 gives 123. The gap must match the 2 used in SetLocationTop.
        Me.InnerHeight = _polygon.Height + 2 + _labelAnswer.Height + _lineAnswer.Width
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labelAnswer.Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' Shape and label share the left edge just past the numbering area. The line runs from
        ' there to the column's right edge, so it spans the rest of the column, not just the
        ' label.
        MyBase.SetLocationLeft(left, columnWidth)
        _polygon.Left = left + Me.ExerciseNumberingAreaWidth
        _labelAnswer.Left = left + Me.ExerciseNumberingAreaWidth
        _lineAnswer.X1 = left + Me.ExerciseNumberingAreaWidth
        _lineAnswer.X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        _polygon.Top = top
        ' The label sits 2 units below the shape, matching the gap in
        ' CalculateInnerHeightHorizontal, so the polygon height must already be set.
        _labelAnswer.Top = top + _polygon.Height + 2
        ' Both ends share the label's bottom y, keeping the line horizontal and directly under the
        ' answer text.
        _lineAnswer.Y1 = _labelAnswer.Top + _labelAnswer.Height
        _lineAnswer.Y2 = _labelAnswer.Top + _labelAnswer.Height
    End Sub
#End Region ' Size and Location

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        ' Only the answer label takes the key colour; the line keeps the font colour.
        _labelAnswer.Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' No polygon editor exists: the message is shown and the function ends without assigning a
        ' result, so it returns the default False.
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, _
             MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lineAnswer.Visible = visible
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        ' Font colour changes reach only the answer line; the shape and label keep their colours.
        _lineAnswer.Color = newColor
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Every part moves by the same amount, so the relative layout set by SetLocationLeft is
        ' kept.
        MyBase.AdjustLocationLeft(leftAdjustment)
        _labelAnswer.Left += leftAdjustment
        _lineAnswer.X1 += leftAdjustment
        _lineAnswer.X2 += leftAdjustment
        _polygon.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' Every part moves by the same amount, keeping the shape, label and line stacked as
        ' SetLocationTop placed them.
        MyBase.AdjustLocationTop(topAdjustment)
        _labelAnswer.Top += topAdjustment
        _lineAnswer.Y1 += topAdjustment
        _lineAnswer.Y2 += topAdjustment
        _polygon.Top += topAdjustment
    End Sub
#End Region ' "Subs and Functions"

#Region "Cloning"
    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the parts by reference, so the value set, each drawn part and the
        ' number label are cloned in turn; without this, moving the copy would also move the
        ' original's parts.
        Dim newPolygonExercise As PolygonsExercise = CType(MyClass.MemberwiseClone, PolygonsExercise)
        newPolygonExercise._valueSet = CType(_valueSet.Clone, PolygonsValueSet)
        newPolygonExercise._polygon = CType(_polygon.Clone, Polygon)
        newPolygonExercise._labelAnswer = CType(_labelAnswer.Clone, XLabel)
        newPolygonExercise._lineAnswer = CType(_lineAnswer.Clone, XLine)
        newPolygonExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return newPolygonExercise
    End Function
#End Region 'Cloning

#Region "Drawing, Reports and Pages"
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                                    ByVal offsetLeft As Integer, _
                                    ByVal offsetTop As Integer, _
                                    ByVal zoom As Single, _
                                    ByVal stringFormat As System.Drawing.StringFormat, _
                                    ByVal drawKey As Boolean)
        ' The number and polygon are always drawn. The key label is drawn only when drawKey is
        ' set, and the line only when it is both visible and active.
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        _polygon.Draw(graphics, zoom, offsetLeft, offsetTop, stringFormat)
        If drawKey Then _labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        If _lineAnswer.Visible And _lineAnswer.Active Then _lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub
#End Region ' "Drawing, Reports and Pages"

#Region "XML Management"
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region ' XML Management

#Region "Disposal"
    ''' <summary>
    ''' Implements the dispose method to cleanup and 
    ''' release system resources which should be called 
    ''' when the instance is destroyed.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the polygon is disposed, and only on an explicit Dispose; disposedValue then makes
        ' any later call skip the disposal.
        If Not Me.disposedValue Then
            If disposing Then
                If _polygon IsNot Nothing Then _polygon.Dispose()
            End If

        End If
        Me.disposedValue = True

    End Sub
#End Region 'Disposal
End Class

#Region "PolygonsValueSet"
''' <summary>
''' Data for one polygon. Solution has no initial value, so it is Nothing until CalculateSolution or
''' its setter assigns it.
''' </summary>
Public Class PolygonsValueSet
    Implements ICloneable
#Region " Private Variables "
    Private _imageKey As String = String.Empty
    Private _name As String = String.Empty
    Private _sides As Integer
    Private _solution As String
#End Region ' Private Variables

#Region " Properties "
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property ' Name 

    Public Property Sides() As Integer
        Get
            Return _sides
        End Get
        Set(ByVal value As Integer)
            _sides = value
        End Set
    End Property ' Sides 

    ' This is not saved in the XML file; it is calculated as needed
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal Value As String)
            _solution = Value
        End Set
    End Property  ' Solution
#End Region ' Properties

#Region "Subs and Functions"
    ''' <summary>
    ''' Calculates the solution based upon the stated task
    ''' </summary>
    ''' <param name="task">Task to perform</param>
    Public Sub CalculateSolution(ByVal task As PolygonsTaskEnumeration)
        ' Identify gives the bare name. IdentifySidesVertices reuses the side count for vertices,
        ' since a polygon has as many of each: "Hexagon" with 6 sides gives "Hexagon S=6 V=6". Any
        ' other task leaves Solution unchanged.
        Select Case task
            Case PolygonsTaskEnumeration.Identify
                Me.Solution = _name
            Case PolygonsTaskEnumeration.IdentifySidesVertices
                _solution = _name & " S=" & CStr(_sides) & " V=" & CStr(_sides)
        End Select
    End Sub

    ''' <summary>
    ''' Tests whether a valueSet is the same as a target valueSet
    ''' </summary>
    Public Function IsEqual(ByVal target As PolygonsValueSet) As Boolean
        If target Is Nothing Then Throw New ArgumentNullException("target")
        ' Only names are compared, so two sets with the same name but different sides count as
        ' equal; a differing name falls through to the default False.
        If target.Name = _name Then Return True
    End Function
#End Region ' Subs and Functions

#Region "XML Management"
    ''' <summary>
    ''' Writes the data as an XML Element
    ''' </summary>
    ''' <param name="writer">System.Xml.XmlTextWriter</param>
    ''' <returns>System.Xml.XmlTextWriter</returns>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing = False Then
            ' Attributes are written in the order imageKey, name, sides, which ReadXml depends on.
            ' Sides uses the invariant culture so the number reads back the same regardless of
            ' locale.
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("imageKey", _imageKey)
            writer.WriteAttributeString("name", _name)
            writer.WriteAttributeString("sides", _sides.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the data from an XML Element
    ''' </summary>
    ''' <param name="iterator">XPathNodeIterator</param>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing = False Then
            ' Attributes are read by position, not by name, so they must appear as imageKey, name,
            ' sides, just as WriteXml emits them.
            iterator.Current.MoveToFirstAttribute()
            _imageKey = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            _name = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            _sides = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub
#End Region 'XML Management

#Region "Cloning"
    ''' <summary>
    ''' Implements cloning functionality
    ''' </summary>
    ''' <returns>Clone of this valueSet</returns>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because the fields are Strings and an Integer, and strings are
        ' immutable.
        Return CType(MyClass.MemberwiseClone, PolygonsValueSet)
    End Function
#End Region ' Cloning
End Class
#End Region ' PolygonValueSet
End Namespace
