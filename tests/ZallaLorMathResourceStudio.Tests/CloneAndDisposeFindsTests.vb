Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.Graphing

Public Class CloneAndDisposeFindsTests

    ''' <summary>
    ''' A clock gets its face image only in Refresh, so one made but never refreshed must still
    ''' clone and dispose.
    ''' </summary>
    <Fact>
    Public Sub ClockWithoutFaceImageClonesAndDisposes()
        Dim clock As New AnalogClock(15, 10)

        Dim copy As AnalogClock = CType(clock.Clone(), AnalogClock)
        copy.Dispose()
        clock.Dispose()

        Assert.Null(copy.ClockFaceImage)
    End Sub

    ''' <summary>
    ''' Moving a copied number line must leave the original's ticks and labels where they were.
    ''' </summary>
    <Fact>
    Public Sub MovingAClonedNumberLineLeavesTheOriginalInPlace()
        Dim numberLine As New Items.NumberLineItem(Color.Black, Color.Black, 300, 1)
        numberLine.Setup(10, 10, 5, 0, 1, True, New Font(FontFamily.GenericSansSerif, 10))
        Dim before As Integer() = Pixels(Sub(g) numberLine.Draw(g, 0, 0, 1, New StringFormat(), False))

        Dim copy As Items.NumberLineItem = CType(numberLine.Clone(), Items.NumberLineItem)
        copy.AdjustLocationLeft(40)
        copy.AdjustLocationTop(40)

        Assert.Equal(before, Pixels(Sub(g) numberLine.Draw(g, 0, 0, 1, New StringFormat(), False)))
    End Sub

    ''' <summary>
    ''' Moving a copied line graph must leave the original's four label strips where they were.
    ''' </summary>
    <Fact>
    Public Sub MovingAClonedLineGraphLeavesTheOriginalLabelsInPlace()
        Dim graph As New LineGraph()
        graph.Build(3, 3)
        graph.Refresh(New Font(FontFamily.GenericSansSerif, 10), Color.Black, Color.Red, True, 200,
                      True, GraphingCoordinateStyleEnumeration.Numbers, GraphingOrderEnumeration.Ascending, 1, 1,
                      True, GraphingCoordinateStyleEnumeration.Numbers, GraphingOrderEnumeration.Ascending, 1, 1)
        graph.SetLocationLeft(10)
        graph.SetLocationTop(10)
        Dim before As Integer() = Pixels(Sub(g) graph.Draw(g, 0, 0, 1, New StringFormat(), False))

        Dim copy As LineGraph = CType(graph.Clone(), LineGraph)
        copy.AdjustLocationLeft(40)
        copy.AdjustLocationTop(40)

        Assert.Equal(before, Pixels(Sub(g) graph.Draw(g, 0, 0, 1, New StringFormat(), False)))
    End Sub

    Private Shared Function Pixels(ByVal draw As Action(Of Graphics)) As Integer()
        Using bitmap As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(bitmap)
            g.Clear(Color.White)
            draw(g)
            Return (From y In Enumerable.Range(0, bitmap.Height) From x In Enumerable.Range(0, bitmap.Width) Select bitmap.GetPixel(x, y).ToArgb()).ToArray()
        End Using
    End Function

End Class
