Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.MyDocument

''' <summary>
''' Utilities.GetTextLines, reached as a text block lays its lines out in a column.
''' </summary>
Public Class UtilitiesTests

    ''' <summary>
    ''' The one-character lines "A" and "B" are the case under test: each should come back as a row
    ''' of its own with its character intact, after the longer first line.
    ''' </summary>
    <Fact>
    Public Sub TextBlock_WithAOneCharacterLine_ShowsThatCharacter()
        Dim document As New Document()
        document.AddDesignElement("Text Block")
        Dim textBlock As TextElement = CType(document.DocumentData.Sections(0).DataElements(0), TextElement)
        textBlock.Text = "Choose one:" & vbCrLf & "A" & vbCrLf & "B"
        Dim column As New DisplayColumn With {.Width = 750}
        textBlock.AddToDisplayColumn(column)
        ' Each row the column holds has one text line item first, so reading their Text in row
        ' order gives the lines as they were laid out.
        Dim lines As List(Of String) = column.Elements(0).Rows.Cast(Of DisplayRow)().Select(Function(row) CType(row.MyItems(0), Items.TextLineItem).Text).ToList()
        Assert.Equal({"Choose one:", "A", "B"}, lines)
    End Sub

End Class
