''' <summary>
''' Where the program sends exceptions it catches and goes on from. Callers have already chosen
''' their fallback, and several of them handle the failure of a message box, so Handle shows
''' nothing: it writes the exception to the trace listeners.
''' </summary>
Public Module Exceptions

    Public Sub Handle(ByVal ex As Exception)
        If ex Is Nothing Then Exit Sub
        Trace.TraceWarning("{0}: {1}{2}{3}", ex.GetType().FullName, ex.Message, Environment.NewLine, ex.StackTrace)
    End Sub

End Module
