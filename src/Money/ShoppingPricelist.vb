' Turns a collection of shopping items into "name = price" labels laid out in two columns inside a
' bordered box. CreateStructure builds the labels and decides how many go in the left column.
' RefreshStructureFormat then applies a font and measures each label, and CalculateDimensions uses
' those measured heights. So the expected order is CreateStructure, then RefreshStructureFormat,
' then CalculateDimensions, then SetLocationLeft and SetLocationTop. The adjust methods and Draw
' act on every label along with the box.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections
Imports System.Xml
Imports System.Xml.XPath

Namespace Money

    Public Class ShoppingPricelist
        Inherits ReferenceList

#Region "Declarations"
        Private _labels As New XLabelCollection
        Private _shoppingItems As New TCollection(Of ShoppingItem)
        ''' <summary>
        ''' Count of labels in the left column; indices below this value are left, the rest right.
        ''' </summary>
        Private _columnSplit As Integer
        ''' <summary>
        ''' Inset in pixels between the box edge and the labels, used on the left and at the top and
        ''' bottom.
        ''' </summary>
        Private _padding As Integer = 6
#End Region

#Region "Constructor"
        Public Sub New(ByVal shoppingItems As TCollection(Of ShoppingItem))

            _shoppingItems = shoppingItems

        End Sub
#End Region

#Region "Methods"
        Public Overrides Sub CreateStructure()

            ' Clearing first lets CreateStructure be called again without duplicating labels.
            _labels.Clear()

            Dim labelIndex As Integer

            ' populate the column arrays winth labels
            For Each item As ShoppingItem In _shoppingItems
                Dim label As New XLabel
                label.Alignment = StringAlignment.Near
                label.Text = item.Singular & " = " & Math.Utilities.NumberToCurrentCurrency(item.UnitPrice)
                ' The sequential index keeps label order equal to item order, which the column
                ' split relies on.
                _labels.Add(label, labelIndex)
                labelIndex += 1
            Next

            ' The left column takes the larger half: 4 labels give a split of 2 (indices 0-1 left,
            ' 2-3 right), while 5 labels give 5 \ 2 + 1 = 3 (indices 0-2 left, 3-4 right).
            If Math.Utilities.IsEven(_labels.Count) Then
                _columnSplit = _labels.Count \ 2
            Else
                _columnSplit = _labels.Count \ 2 + 1
            End If

        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color)

            ' set a generic font if necessary
            If font Is Nothing Then font = Utilities.GetFullStyleSansSerifFont(12)

            ' set the color of this item
            Me.Color = color

            For Each label As XLabel In _labels
                label.Font = font
                ' Measuring right after the font is set gives CalculateDimensions and
                ' SetLocationTop heights that match the new font.
                label.CalculateDimensions()
                label.Color = color
            Next

        End Sub

        ''' <summary>
        ''' Height comes only from the left column, which holds at least as many labels as the
        ''' right.
        ''' </summary>
        Public Shadows Sub CalculateDimensions()

            ' get the total height of the item based on the column with the most labels

            ' first, set the height to 0, then add the height of each label in the column
            Dim maxColumnHeight As Integer = 0

            Dim i As Integer
            For i = 0 To _columnSplit - 1
                maxColumnHeight += _labels(i).Height
            Next

            ' Padding is added once for the top and once for the bottom.
            maxColumnHeight += _padding * 2

            Height = maxColumnHeight

        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

            MyBase.SetLocationLeft(left, columnWidth)

            For i As Integer = 0 To _columnSplit - 1
                _labels(i).Left = left + _padding
            Next

            For i As Integer = _columnSplit To _labels.Count - 1
                ' The right column starts at the horizontal midpoint of the given column width.
                _labels(i).Left = left + columnWidth \ 2
            Next

        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)

            MyBase.SetLocationTop(top)

            Dim yPos As Integer = top + _padding

            ' set the top location of the labels in the column to the top of each
            ' label will be set to the height of the previous control element
            For i As Integer = 0 To _columnSplit - 1
                _labels(i).Top = yPos
                yPos += _labels(i).Height
            Next

            ' Resetting the running position makes the right column start at the same top as the
            ' left one.
            yPos = top + _padding

            For i As Integer = _columnSplit To _labels.Count - 1
                _labels(i).Top = yPos
                yPos += _labels(i).Height
            Next

        End Sub

        ''' <summary>
        ''' Only shows an informational message; no value is assigned, so the caller receives False.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        End Function

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)

            For Each label As XLabel In _labels
                label.Color = newColor
            Next

        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each label As XLabel In _labels
                label.Left += leftAdjustment
            Next

        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

            MyBase.AdjustLocationTop(topAdjustment)

            For Each label As XLabel In _labels
                label.Top += topAdjustment
            Next

        End Sub

        Public Overrides Function Clone() As Object

            ' MemberwiseClone shares the label and item collections, so both are replaced below
            ' with copies to keep the clone independent of the original.
            Dim newShoppingPriceList As ShoppingPricelist = TryCast(Me.MemberwiseClone(), ShoppingPricelist)

            newShoppingPriceList._labels = CType(_labels.Clone(), XLabelCollection)

            Dim shoppingItems As New TCollection(Of ShoppingItem)
            For Each item As ShoppingItem In _shoppingItems
                shoppingItems.Add(CType(item.Clone(), ShoppingItem))
            Next

            newShoppingPriceList._shoppingItems = shoppingItems

            Return newShoppingPriceList

        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

            ' Border thickness scales with zoom; the pen is disposed after drawing.
            Dim pen As New Pen(Color, 1 * zoom)

            ' Converts to screen space: with Left 100, zoom 1.5 and offsetLeft 20, the box is
            ' drawn at x = 130.
            Dim xScale As Single = Left * zoom
            Dim xOffset As Single = xScale - offsetLeft
            Dim yScale As Single = Top * zoom
            Dim yOffset As Single = yScale - offsetTop
            Dim widthScale As Single = Width * zoom
            Dim heightScale As Single = Height * zoom

            graphics.DrawRectangle(pen, xOffset, yOffset, widthScale, heightScale)

            For Each label As XLabel In _labels
                ' Labels receive the raw offsets and zoom and scale their own positions.
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Next

            pen.Dispose()

        End Sub

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        End Function
#End Region

    End Class

End Namespace
