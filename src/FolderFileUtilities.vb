' Opens a file for reading or writing and turns the usual open failures into a warning built from
' the exception's own message, shown through Utilities.ShowWarningMessage unless noErrorMessage is
' True. Neither function rethrows the exceptions it catches: on any of them it returns Nothing, so
' callers must test the result before use and must close the stream they get back. Exception types
' not listed in a Catch still reach the caller.
Imports System.IO

Public Module FolderFileUtilities
    ''' <summary>
    ''' Read-only open of an existing file; a missing file or folder gives Nothing rather than a new
    ''' file.
    ''' </summary>
    Public Function OpenFileStreamReadOnly(ByVal filePath As String, ByVal noErrorMessage As Boolean) As FileStream
        Dim fileStream As FileStream = Nothing
        Try
            ' FileShare.None holds the file exclusively while the stream is open, so opening a
            ' file already held by another handle fails with an IOException and ends in the last
            ' Catch.
            fileStream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch bb As ArgumentNullException
            If noErrorMessage = False Then Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened + " " & bb.Message)
        Catch aa As ArgumentOutOfRangeException
            If noErrorMessage = False Then Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened + " " & aa.Message)
        Catch ax As ArgumentException
            If noErrorMessage = False Then Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened + " " & ax.Message)
        Catch uax As UnauthorizedAccessException
            If noErrorMessage = False Then Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened + " " & uax.Message)
        Catch nsx As NotSupportedException
            If noErrorMessage = False Then Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened + " " & nsx.Message)
        Catch dnfx As DirectoryNotFoundException
            If noErrorMessage = False Then Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened + " " & dnfx.Message)
        Catch ptlx As PathTooLongException
            If noErrorMessage = False Then Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened + " " & ptlx.Message)
        Catch ffnx As FileNotFoundException
            If noErrorMessage = False Then Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened + " " & ffnx.Message)
        Catch iox As IOException
            If noErrorMessage = False Then Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened + " " & iox.Message)
        End Try
        'return
        Return fileStream
    End Function

    ''' <summary>
    ''' Write open that replaces any existing content; the same failures yield Nothing and the fixed
    ''' "Data cannot be saved" warning.
    ''' </summary>
    Public Function OpenFileStreamWrite(ByVal filePath As String, ByVal noErrorMessage As Boolean) As FileStream

        Dim fileStream As FileStream = Nothing

        Try
            ' FileMode.Create makes the file if absent and truncates it to zero length if present,
            ' so the old data is gone as soon as this succeeds.
            fileStream = New FileStream(filePath, FileMode.Create, FileAccess.Write)
        Catch bb As ArgumentNullException
            If noErrorMessage = False Then Utilities.ShowWarningMessage("Data cannot be saved. Reason: " & bb.Message)
        Catch aa As ArgumentOutOfRangeException
            If noErrorMessage = False Then Utilities.ShowWarningMessage("Data cannot be saved. Reason: " & aa.Message)
        Catch ax As ArgumentException
            If noErrorMessage = False Then Utilities.ShowWarningMessage("Data cannot be saved. Reason: " & ax.Message)
        Catch uax As UnauthorizedAccessException
            If noErrorMessage = False Then Utilities.ShowWarningMessage("Data cannot be saved. Reason: " & uax.Message)
        Catch nsx As NotSupportedException
            If noErrorMessage = False Then Utilities.ShowWarningMessage("Data cannot be saved. Reason: " & nsx.Message)
        Catch dnfx As DirectoryNotFoundException
            If noErrorMessage = False Then Utilities.ShowWarningMessage("Data cannot be saved. Reason: " & dnfx.Message)
        Catch ptlx As PathTooLongException
            If noErrorMessage = False Then Utilities.ShowWarningMessage("Data cannot be saved. Reason: " & ptlx.Message)
        Catch ffnx As FileNotFoundException
            If noErrorMessage = False Then Utilities.ShowWarningMessage("Data cannot be saved. Reason: " & ffnx.Message)
        Catch iox As IOException
            If noErrorMessage = False Then Utilities.ShowWarningMessage("Data cannot be saved. Reason: " & iox.Message)
        End Try
        'return
        Return fileStream
    End Function

End Module
