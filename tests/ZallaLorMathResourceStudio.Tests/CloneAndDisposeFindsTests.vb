Imports ZallaLor.MathResourceStudio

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

End Class
