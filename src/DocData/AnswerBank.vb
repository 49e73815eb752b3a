' Keeps a list of answers, one per exercise, in an order taken from a random number generator,
' along with the font, colors, column and spacing settings used to draw them. Create builds the
' list from an exercise collection, Open attaches saved items to exercises again, and UpdateValues
' or ChangeAnswerBank refresh answer text later. AddToDisplayElement lays the items out on a
' DisplayElement in rows of equal-width columns, asking GetNumberOfColumns how many fit.
' WriteObject saves only each item's exercise index with the settings, so after ReadObject the
' caller must run Open against the same exercises to give the items their content.
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio.DocData

Namespace DocData
#Region "AnswerBank Class"
    ''' <summary>
    ''' ExerciseIndex is used as a position in the exercise collection given to Open and
    ''' UpdateValues, so those calls need the collection in the same order as when the items were
    ''' made.
    ''' </summary>
    Public Class AnswerBank
        Implements ICloneable
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Fields
        ''' </summary>
        ''' -----------------------------------------------------------------------------
#Region " Private Fields "
        Private _visible As Boolean
        Private _myFont As Font
        Private _myColor As Color = Color.Black
        Private _myBackgroundColor As Color = Color.White
        ''' <summary>
        ''' Either "Auto", which makes GetNumberOfColumns fit as many columns as the widest answer
        ''' allows, or a number as text, which CInt converts and uses as it stands.
        ''' </summary>
        Private _columns As String = "Auto"
        ''' <summary>
        ''' Passed unchanged to each item by RefreshFormat; this class does not interpret it.
        ''' </summary>
        Private _numbering As String = "None"
        Private _border As New Properties.Common.BorderProperties()
        Private _padding As New Properties.Common.PaddingProperties()
        ''' <summary>
        ''' Added above the first row only, together with the top border and padding.
        ''' </summary>
        Private _spacing As Integer
        Private _rowSpacing As Integer
        ''' <summary>
        ''' The loops in this class read each entry as an AnswerBankItem, so an entry of another
        ''' item type makes them throw an InvalidCastException.
        ''' </summary>
        Private _items As New Items.ItemCollection
        Private _elementIndex As Integer
#End Region
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Properties
        ''' </summary>
        ''' -----------------------------------------------------------------------------
#Region " Public Properties "
        <System.ComponentModel.Browsable(True)> _
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)> _
        Public Property MyFont() As Font
            Get
                Return _myFont
            End Get
            Set(ByVal Value As Font)
                _myFont = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)> _
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal Value As Color)
                _myColor = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)> _
        Public Property MyBackgroundColor() As Color
            Get
                Return _myBackgroundColor
            End Get
            Set(ByVal Value As Color)
                _myBackgroundColor = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)> _
        Public Property Columns() As String
            Get
                Return _columns
            End Get
            Set(ByVal Value As String)
                _columns = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)> _
        Public Property Numbering() As String
            Get
                Return _numbering
            End Get
            Set(ByVal Value As String)
                _numbering = Value
            End Set
        End Property
        Public Property Border() As Properties.Common.BorderProperties
            Get
                Return _border
            End Get
            Set(ByVal Value As Properties.Common.BorderProperties)
                _border = Value
            End Set
        End Property
        Public Property Padding() As Properties.Common.PaddingProperties
            Get
                Return _padding
            End Get
            Set(ByVal Value As Properties.Common.PaddingProperties)
                _padding = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)> _
        Public Property Spacing() As Integer
            Get
                Return _spacing
            End Get
            Set(ByVal Value As Integer)
                _spacing = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)> _
        Public Property RowSpacing() As Integer
            Get
                Return _rowSpacing
            End Get
            Set(ByVal Value As Integer)
                _rowSpacing = Value
            End Set
        End Property
        Public ReadOnly Property Items() As Items.ItemCollection
            Get
                Return _items
            End Get
        End Property
        Public Property ElementIndex() As Integer
            Get
                Return _elementIndex
            End Get
            Set(ByVal Value As Integer)
                _elementIndex = Value
            End Set
        End Property
#End Region
#Region " Constructors "
        ''' <summary>
        ''' The colors, "Auto" columns and "None" numbering come from the field initializers; this
        ''' adds a 10-point font, 5 units of padding on every side and a one-unit border.
        ''' </summary>
        Public Sub New()
            MyFont = Utilities.GetFullStyleSansSerifFont(10)
            Padding.Left = 5
            Padding.Right = 5
            Padding.Top = 5
            Padding.Bottom = 5
            Border.LineWidth = 1
        End Sub
#End Region
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Create
        ''' </summary>
        ''' -----------------------------------------------------------------------------
#Region " Public Methods "
#Region "Document Manipulation "
        ''' <summary>
        ''' Replaces any existing items with one item per exercise, numbered from 1 in bank order.
        ''' The exercise for slot e is exercises(indices(e)), where indices is the array the
        ''' generator returns for an array of Count entries; an empty collection leaves the bank
        ''' empty.
        ''' </summary>
        Public Sub Create(ByVal exercises As Items.ItemCollection)
            If exercises Is Nothing Then
                Throw New ArgumentNullException("exercises")
            End If
            Dim e As Integer
            Dim exercise As Items.Exercise
            Dim indices(exercises.Count - 1) As Integer
            Items.Clear()
            Dim rng As New Math.RandomNumberGenerator
            indices = rng.GetRandomizedNumbers(indices)
            For e = 0 To exercises.Count - 1
                ' DirectCast throws if an entry of the collection is not an Exercise.
                exercise = DirectCast(exercises(indices(e)), Items.Exercise)
                Dim item As New Items.AnswerBankItem(exercise, e + 1)
                Items.Add(item)
            Next
        End Sub
        ''' <summary>
        ''' For each item in bank order, an ExerciseIndex inside the collection picks that exercise;
        ''' otherwise the exercise at the item's own position is used. Either way the item is
        ''' numbered by its position plus one, and an entry that is not an Exercise leaves the item
        ''' unopened. Example: with 3 exercises, the item at position 1 with ExerciseIndex 7 opens
        ''' exercise 1 as number 2.
        ''' </summary>
        Public Sub Open(ByVal exercises As Items.ItemCollection)
            If exercises Is Nothing Then
                Throw New ArgumentNullException("exercises")
            End If
            Dim exercise As Items.Exercise
            Dim count As Integer
            For Each answerBankItem As Items.AnswerBankItem In Items
                If answerBankItem.ExerciseIndex < exercises.Count Then
                    exercise = TryCast(exercises(answerBankItem.ExerciseIndex), Items.Exercise)
                    If exercise IsNot Nothing Then
                        answerBankItem.Open(exercise, count + 1)
                    End If
                Else
                    ' An out-of-range index together with a position past the end of the
                    ' collection leaves the item untouched.
                    If count < exercises.Count Then
                        exercise = TryCast(exercises(count), Items.Exercise)
                        If exercise IsNot Nothing Then
                            answerBankItem.Open(exercise, count + 1)
                        End If
                    End If
                End If
                ' Advances for every item, opened or not, so numbering follows the item's place in
                ' the bank.
                count += 1
            Next
        End Sub
        ''' <summary>
        ''' Items whose index is out of range or whose entry is not an Exercise keep their previous
        ''' answer.
        ''' </summary>
        Public Sub UpdateValues(ByVal exercises As Items.ItemCollection)
            If exercises Is Nothing Then
                Throw New ArgumentNullException("exercises")
            End If
            Dim count As Integer
            Dim exercise As Items.Exercise
            For Each answerBankItem As Items.AnswerBankItem In Items
                count += 1
                If answerBankItem.ExerciseIndex < exercises.Count Then
                    exercise = TryCast(exercises(answerBankItem.ExerciseIndex), Items.Exercise)
                    If exercise IsNot Nothing Then
                        answerBankItem.ChangeAnswer(exercise.AcquireFormattedSolution())
                    End If
                End If
            Next
        End Sub
        Public Sub RefreshFormat()
            For Each answerBankItem As Items.AnswerBankItem In Items
                answerBankItem.RefreshFormat(MyFont, MyColor, Numbering)
            Next
        End Sub
        ''' <summary>
        ''' Only the items are recolored; MyColor keeps its value, so a later RefreshFormat sets the
        ''' items back to MyColor.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal newColor As Color)
            For Each answerBankItem As Items.AnswerBankItem In Items
                answerBankItem.ApplyFontColorChange(newColor)
            Next
        End Sub
        ''' <summary>
        ''' Changes only the first item whose ExerciseIndex matches; no match leaves the bank
        ''' unchanged.
        ''' </summary>
        Public Sub ChangeAnswerBank(ByVal exerciseIndex As Integer, ByVal newFormattedValue As String)
            For Each answerBank As Items.AnswerBankItem In Items
                If answerBank.ExerciseIndex = exerciseIndex Then
                    answerBank.ChangeAnswer(newFormattedValue)
                    Exit Sub
                End If
            Next
        End Sub
#End Region
#Region "Display"
        ''' <summary>
        ''' With "Auto", the widest DisplayValue plus a 20-unit gap sets the column pitch after 12
        ''' units are taken off the width, and the result is at least 1. Example: width 500 and a
        ''' widest answer of 80 give (500 - 12) \ 100 = 4 columns. Any other text goes through CInt,
        ''' which throws on text that is not a number and lets zero or negative counts through.
        ''' </summary>
        Private Function GetNumberOfColumns(ByVal pageWidth As Integer, ByVal columns As String, ByVal font As Font) As Integer
            Dim numberOfColumns As Integer
            If columns = "Auto" Then
                Dim colSpacing As Integer = 20
                Dim colWidth As Integer
                Dim maxStringWidth As Integer
                For Each answerBankItem As Items.AnswerBankItem In Items
                    colWidth = Utilities.GetStringWidth(answerBankItem.DisplayValue, font)
                    If colWidth > maxStringWidth Then
                        maxStringWidth = colWidth
                    End If
                Next
                numberOfColumns = (pageWidth - 12) \ (maxStringWidth + colSpacing)
                If numberOfColumns < 1 Then
                    numberOfColumns = 1
                End If
            Else
                Return CInt(columns)
            End If
            Return numberOfColumns
        End Function
        ''' <summary>
        ''' Adds nothing when Visible is False. Otherwise copies the bank's colors, border and
        ''' padding onto the element, splits the usable width into equal columns and fills rows left
        ''' to right, adding each finished row's height to the element's height.
        ''' </summary>
        Public Sub AddToDisplayElement(ByVal displayElement As DisplayElement)
            If Not Visible Then
                Exit Sub
            End If
            Dim numberOfColumns As Integer
            Dim columnWidth As Integer
            Dim itemCount As Integer
            Dim totalItemCount As Integer
            Dim displayRow As DisplayRow
            Dim itemHeight As Integer
            Dim dataItem As Items.Item
            Dim rowWidth As Integer
            Dim rowLeft As Integer
            Dim answerBankLeftBorder As Integer = Padding.Left + Border.LineWidth
            Dim answerBankRightBorder As Integer = Padding.Right + Border.LineWidth
            rowLeft = displayElement.Padding.Left + answerBankLeftBorder
            ' The usable width leaves out the element's padding and border, and the bank's own
            ' padding and border on both sides.
            rowWidth = displayElement.Width - displayElement.Padding.Left - displayElement.Padding.Right - (displayElement.Border.LineWidth * 2) - answerBankLeftBorder - answerBankRightBorder
            displayElement.AnswerBankBackgroundColor = MyBackgroundColor
            displayElement.AnswerBankBorder = Border
            displayElement.AnswerBankPadding = Padding
            numberOfColumns = GetNumberOfColumns(rowWidth, Columns, MyFont)
            ' A count of zero or less from a numeric Columns setting gives one full-width column
            ' here, and below it makes the row check true after every item, so each item gets its
            ' own row.
            If numberOfColumns > 0 Then
                ' Integer division: 500 units over 4 columns gives columns 125 wide, and any
                ' remainder is left unused.
                columnWidth = rowWidth \ numberOfColumns
            Else
                columnWidth = rowWidth
            End If
            itemCount = 0
            If Items.Count > 0 Then
                ' Every item takes the height of the first one.
                itemHeight = Items(0).CalculateHeight()
            End If
            displayRow = New DisplayRow(rowWidth, rowLeft)
            ' Only the first row carries the top spacing, border and padding, both as its starting
            ' top and in its height.
            displayRow.CurrentTop += Spacing + Border.LineWidth + Padding.Top
            displayRow.Height = Spacing + Border.LineWidth + Padding.Top
            For Each dataItem In Items
                dataItem.ElementIndex = displayElement.DataElementIndex
                dataItem.SectionIndex = displayElement.DataSectionIndex
                dataItem.Width = columnWidth
                dataItem.Height = itemHeight
                dataItem.SetLocationLeft(displayRow.CurrentLeft, columnWidth)
                dataItem.SetLocationTop(displayRow.CurrentTop)
                displayRow.CurrentLeft += columnWidth
                displayRow.MyItems.Add(dataItem)
                totalItemCount += 1
                itemCount += 1
                ' Checked before the column limit so the last item always closes the final row,
                ' full or not, and adds the bottom border and padding. Example: 5 items in 2
                ' columns close rows after items 2, 4 and 5. With no items the loop never runs, so
                ' the first row is never added and the element's height stays as it was.
                If totalItemCount > Items.Count - 1 Then
                    itemCount = 0
                    displayRow.Height += itemHeight + RowSpacing
                    displayRow.Height += Border.LineWidth + Padding.Bottom
                    displayElement.Height += displayRow.Height
                    displayElement.Rows.Add(displayRow)
                ElseIf itemCount > numberOfColumns - 1 Then
                    itemCount = 0
                    displayRow.Height += itemHeight + RowSpacing
                    displayElement.Height += displayRow.Height
                    displayElement.Rows.Add(displayRow)
                    displayRow = New DisplayRow(rowWidth, rowLeft)
                End If
            Next
        End Sub
#End Region
#Region "File Operations"
        ''' <summary>
        ''' Sets a public property by name through reflection; an unknown name is ignored. The value
        ''' is passed as a String without conversion, so a property of another type, such as Visible
        ''' or Spacing, makes SetValue throw.
        ''' </summary>
        Public Sub ApplyPropertyChange(ByVal propertyName As String, ByVal propertyValue As String)
            Dim propInfo As System.Reflection.PropertyInfo = Me.GetType.GetProperty(propertyName)
            If propInfo IsNot Nothing Then
                propInfo.SetValue(Me, propertyValue, Nothing)
            End If
        End Sub
        ''' <summary>
        ''' Writes the General properties, the border, the padding and an Indices list with one
        ''' exerciseIndex per item in bank order. Answer text is not written; Open rebuilds it from
        ''' the exercises.
        ''' </summary>
        Public Function WriteObject(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            If writer IsNot Nothing Then
                writer.WriteStartElement("AnswerBank")
                writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
                writer = Border.WriteProperties(writer)
                writer = Padding.WriteProperties(writer)
                writer.WriteStartElement("Indices", "http://www.zallalor.com")
                For Each answerBankItem As Items.AnswerBankItem In Items
                    writer.WriteElementString("exerciseIndex", CStr(answerBankItem.ExerciseIndex))
                Next
                writer.WriteEndElement()
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        ''' <summary>
        ''' Finds the first AnswerBank element in the namespace at or below the current node, reads
        ''' the settings from its children, then adds one item per non-empty exerciseIndex under
        ''' Indices. Items are appended without clearing the list first, and they carry only the
        ''' index until Open is called.
        ''' </summary>
        Public Sub ReadObject(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Throw New ArgumentNullException("iterator")
            End If
            Dim rootIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("AnswerBank", "http://www.zallalor.com", True)
            rootIterator.MoveNext()
            rootIterator = rootIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            ' An AnswerBank element with no child elements leaves the bank as it was.
            If rootIterator.Count > 0 Then
                Properties.XmlUtilities.ReadProperties(rootIterator, Me, "General", "MyAnswerBankProperties")
                Border.ReadProperties(rootIterator)
                Padding.ReadProperties(rootIterator)
                Dim indexIterator As System.Xml.XPath.XPathNodeIterator = rootIterator.Current.SelectDescendants("Indices", "http://www.zallalor.com", True)
                indexIterator.MoveNext()
                indexIterator = indexIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                While indexIterator.MoveNext()
                    Dim elementValue As String = indexIterator.Current.Value
                    If elementValue <> String.Empty Then
                        Dim answerBankItem As New Items.AnswerBankItem
                        answerBankItem.ExerciseIndex = Math.Utilities.IntegerStringToInvariantInteger(indexIterator.Current.Value)
                        Items.Add(answerBankItem)
                    End If
                End While
            End If
            iterator = Nothing
        End Sub
#End Region
#End Region
#Region " ICloneable Members "
        ''' <summary>
        ''' MemberwiseClone copies the fields, so the clone shares the Font, Border and Padding
        ''' objects with this bank; only the item list is new, filled with clones of each item.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim answerBank As AnswerBank = DirectCast(MemberwiseClone(), AnswerBank)
            Dim aitems As New Items.ItemCollection
            For Each ab As Items.AnswerBankItem In Items
                aitems.Add(DirectCast(ab.Clone(), Items.AnswerBankItem))
            Next
            answerBank._items = aitems
            Return answerBank
        End Function
#End Region
    End Class
#End Region
End Namespace
