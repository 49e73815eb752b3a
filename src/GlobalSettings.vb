' Keeps process-wide state in a module and resolves the per-user folders the program works in.
' AcquireValriTecDocumentsPath builds the base folder under the user's documents. The data, custom
' text and documents functions fall back to that base only when their ApplicationSettings entry is
' empty. Each one creates its folder if it is missing and writes the result back into
' ApplicationSettings. Every failure shows a message and returns String.Empty, so each caller
' checks for String.Empty before appending to a path. AcquireCustomTextFilePath builds on
' AcquireCustomTextDirectory, which also places .vqr files from the application's startup folder
' into the custom text folder.
Imports ZallaLor.MathResourceStudio.Properties

Public Module GlobalSettings

    ''' <summary>
    ''' Seeded with pure red, green and blue as packed Integer values from RGB; the array is public,
    ''' so any code can change its entries.
    ''' </summary>
    Public CustomColors() As Integer = {RGB(255, 0, 0), RGB(0, 255, 0), RGB(0, 0, 255)}
    ''' <summary>
    ''' With its leading backslash, this value joins directly onto a folder path that ends without a
    ''' separator.
    ''' </summary>
    Private _helpFile As String = "\MathResourceStudio.chm"

    Property HelpFile() As String
        Get
            Return _helpFile
        End Get
        Set(ByVal Value As String)
            _helpFile = value
        End Set
    End Property
    ''' <summary>
    ''' Holds an empty Color until SetModifiedControlColor has run.
    ''' </summary>
    Private _specialControlColor As Color

    Property SpecialControlColor() As Color
        Get
            Return _specialControlColor
        End Get
        Set(ByVal Value As Color)
            _specialControlColor = value
        End Set
    End Property
    Private _blockSaveAppSettings As Boolean

    Property BlockSaveAppSettings() As Boolean
        Get
            Return _blockSaveAppSettings
        End Get
        Set(ByVal Value As Boolean)
            _blockSaveAppSettings = value
        End Set
    End Property
    Private _openWithFilePath As String = String.Empty


    Property OpenWithFilePath() As String
        Get
            Return _openWithFilePath
        End Get
        Set(ByVal Value As String)
            _openWithFilePath = value
        End Set
    End Property

    Private _evaluation As Boolean

    Property Evaluation() As Boolean
        Get
            Return _evaluation
        End Get
        Set(ByVal Value As Boolean)
            _evaluation = value
        End Set
    End Property

    Private _light As Boolean

    Property Light() As Boolean
        Get
            Return _light
        End Get
        Set(ByVal Value As Boolean)
            _light = value
        End Set
    End Property

    ''' <summary>
    ''' A PrintSettings instance exists from the moment the module is loaded, so this property is
    ''' Nothing only if a caller assigns Nothing.
    ''' </summary>
    Private _printSettings As New Properties.Common.PrintSettings

    Property PrintSettings() As Common.PrintSettings
        Get
            Return _printSettings
        End Get
        Set(ByVal Value As Common.PrintSettings)
            _printSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the ValriTec folder under the user's documents folder and creates it if missing. Any
    ''' failure to create it shows a warning and returns String.Empty. Callers must test for
    ''' String.Empty before appending subfolders.
    ''' </summary>
    Public Function AcquireValriTecDocumentsPath() As String

        'path valritec in documents folder
        Dim zallaLorPersonalDocumentsFolder As String = String.Empty

        'get user personal documents directory
        Dim personalDocumentsDirectory As String = String.Empty

        ' On ArgumentException the same call is tried once more; if that also fails, the directory
        ' stays String.Empty and the result below becomes "\ValriTec".
        Try
            personalDocumentsDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Catch ex As ArgumentException
            Try
                personalDocumentsDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Catch ex2 As ArgumentException
            End Try
        End Try

        ' Example: a documents folder of C:\Docs gives C:\Docs\ValriTec, with no trailing
        ' separator, so callers append "\Name".
        zallaLorPersonalDocumentsFolder = personalDocumentsDirectory & _
        "\ValriTec"

        'does documents path exist
        If Not (IO.Directory.Exists(zallaLorPersonalDocumentsFolder)) Then
            ' The catches for PathTooLongException, FileNotFoundException and
            ' DirectoryNotFoundException come before IO.IOException, their base type; moving
            ' IOException higher would make them unreachable. Any exception type not listed
            ' propagates to the caller.
            Try
                IO.Directory.CreateDirectory(zallaLorPersonalDocumentsFolder)
            Catch ex As UnauthorizedAccessException
                Utilities.ShowWarningMessage( _
                    "Failed to create the ValriTec product folder in personal documents " & _
                    "folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As NotSupportedException
                Utilities.ShowWarningMessage( _
                    "Failed to create the ValriTec product folder in personal documents " & _
                    "folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As ArgumentException
                Utilities.ShowWarningMessage( _
                    "Failed to create the ValriTec product folder in personal documents " & _
                    "folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.PathTooLongException
                Utilities.ShowWarningMessage( _
                    "Failed to create the ValriTec product folder in personal documents " & _
                    "folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.FileNotFoundException
                Utilities.ShowWarningMessage( _
                    "Failed to create the ValriTec product folder in personal documents " & _
                    "folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.DirectoryNotFoundException
                Utilities.ShowWarningMessage( _
                    "Failed to create the ValriTec product folder in personal documents " & _
                    "folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.IOException
                Utilities.ShowWarningMessage( _
                    "Failed to create the ValriTec product folder in personal documents " & _
                    "folder. Reason: " & ex.Message)
                Return String.Empty
            End Try
        End If

        ' The path is returned whether it already existed or was just created.
        Return zallaLorPersonalDocumentsFolder

    End Function

    ''' <summary>
    ''' Returns the ValriTec\Math Resource Studio folder under roaming application data and creates
    ''' both levels if missing. Every failure returns String.Empty.
    ''' </summary>
    Public Function AcquireApplicationDataPath() As String
        'application data path
        Dim appDataPath As String = String.Empty

        'get user application data directory
        Dim appDataDirectory As String = String.Empty
        ' An ArgumentException is swallowed, leaving appDataDirectory empty, so the path below
        ' becomes "\ValriTec\Math Resource Studio". A DllNotFoundException shows an error and
        ' returns at once.
        Try
            appDataDirectory = Environment.GetFolderPath( _
            Environment.SpecialFolder.ApplicationData)
        Catch ex As ArgumentException
        Catch ex As DllNotFoundException
            Utilities.ShowErrorMessage("Windows is missing a key system file. Details: " & ex.Message)
            Return String.Empty
        End Try


        ' CreateDirectory creates every missing level, so ValriTec and Math Resource Studio are
        ' both made by one call.
        appDataPath = appDataDirectory & "\ValriTec\Math Resource Studio"
        'does application data path exist
        If Not (IO.Directory.Exists(appDataPath)) Then
            Try
                IO.Directory.CreateDirectory(appDataPath)
            Catch ex As UnauthorizedAccessException
                Utilities.ShowWarningMessage( _
                    "Failed to create the application folder in application data folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As NotSupportedException
                Utilities.ShowWarningMessage( _
                    "Failed to create the application folder in application data folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As ArgumentException
                Utilities.ShowWarningMessage( _
                    "Failed to create the application folder in application data folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.PathTooLongException
                Utilities.ShowWarningMessage( _
                    "Failed to create the application folder in application data folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.DirectoryNotFoundException
                Utilities.ShowWarningMessage( _
                    "Failed to create the application folder in application data folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.IOException
                Utilities.ShowWarningMessage( _
                    "Failed to create the application folder in application data folder. Reason: " & ex.Message)
                Return String.Empty
            End Try
        End If

        Return appDataPath

    End Function

    ''' <summary>
    ''' Runs the three folder setups in order and discards their results; their effect is the
    ''' folders they create and the ApplicationSettings entries they write. Each one that finds its
    ''' setting empty calls AcquireValriTecDocumentsPath on its own, so a failure there can show the
    ''' same warning more than once.
    ''' </summary>
    Public Sub SetupMyDocumentsFolders()
        AcquireDataDirectory()
        AcquireCustomTextDirectory()
        AcquireDocumentsDirectory()
    End Sub

    ''' <summary>
    ''' A folder already stored in settings is used as is, even outside the ValriTec folder. It is
    ''' recreated in place if it was deleted. The default under ValriTec is used only when the
    ''' setting is empty.
    ''' </summary>
    Public Function AcquireDataDirectory() As String

        ' A folder already stored in settings is used as is, even when it lies outside the
        ' ValriTec folder.
        Dim dataDirectory As String = ApplicationSettings.DataFolder
        If dataDirectory = String.Empty Then
            Dim zallaLorDocumentsPath As String = GlobalSettings.AcquireValriTecDocumentsPath()
            ' On failure the setting is left untouched, so the next call tries the default again.
            If zallaLorDocumentsPath = String.Empty Then Return String.Empty
            dataDirectory = zallaLorDocumentsPath & "\Data"
        End If

        'does data directory exist?
        If Not (IO.Directory.Exists(dataDirectory)) Then
            Try
                IO.Directory.CreateDirectory(dataDirectory)
            Catch ex As UnauthorizedAccessException
                Utilities.ShowWarningMessage( _
                    "Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As NotSupportedException
                Utilities.ShowWarningMessage( _
                    "Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As ArgumentException
                Utilities.ShowWarningMessage( _
                    "Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.PathTooLongException
                Utilities.ShowWarningMessage( _
                    "Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.DirectoryNotFoundException
                Utilities.ShowWarningMessage( _
                    "Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.IOException
                Utilities.ShowWarningMessage( _
                    "Failed to create the data folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            End Try
        End If

        ' Written back only on success, so later calls skip the default branch and reuse this
        ' folder.
        ApplicationSettings.DataFolder = dataDirectory

        Return dataDirectory

    End Function

    Public Function AcquireCustomTextDirectory() As String

        ' Follows the same rules as AcquireDataDirectory: a stored folder wins, and the default is
        ' ValriTec\Custom Text.
        Dim customTextDirectory As String = ApplicationSettings.CustomTextFolder
        If customTextDirectory = String.Empty Then
            Dim zallaLorDocumentsPath As String = GlobalSettings.AcquireValriTecDocumentsPath()
            If zallaLorDocumentsPath = String.Empty Then Return String.Empty
            customTextDirectory = zallaLorDocumentsPath & "\Custom Text"
        End If

        'does custom text directory exist?
        If Not (IO.Directory.Exists(customTextDirectory)) Then
            Try
                IO.Directory.CreateDirectory(customTextDirectory)
            Catch ex As UnauthorizedAccessException
                Utilities.ShowWarningMessage( _
                    "Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As NotSupportedException
                Utilities.ShowWarningMessage( _
                    "Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As ArgumentException
                Utilities.ShowWarningMessage( _
                    "Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.PathTooLongException
                Utilities.ShowWarningMessage( _
                    "Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.DirectoryNotFoundException
                Utilities.ShowWarningMessage( _
                    "Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.IOException
                Utilities.ShowWarningMessage( _
                    "Failed to create the custom text folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            End Try
        End If

        'copy files from the application folder to the my documents folder
        Dim sourceFolder As String = Application.StartupPath & "\Custom Text"

        ' Runs on every call, after the target folder is known to exist. It receives the startup
        ' folder's Custom Text subfolder, the target folder and the ".vqr" extension.
        Utilities.PlaceFiles(sourceFolder, customTextDirectory, ".vqr")
        
        ' The setting is written only after the folder exists and the files have been placed.
        ApplicationSettings.CustomTextFolder = customTextDirectory


        Return customTextDirectory

    End Function

    Public Function AcquireDocumentsDirectory() As String

        ' Follows the same rules as AcquireDataDirectory: a stored folder wins, and the default is
        ' ValriTec\Documents. Unlike the custom text folder, no files are placed here.
        Dim documentsDirectory As String = ApplicationSettings.DocumentsFolder
        If documentsDirectory = String.Empty Then
            Dim zallaLorDocumentsPath As String = GlobalSettings.AcquireValriTecDocumentsPath()
            If zallaLorDocumentsPath = String.Empty Then Return String.Empty
            documentsDirectory = zallaLorDocumentsPath & "\Documents"
        End If

        'does documents directory exist?
        If Not (IO.Directory.Exists(documentsDirectory)) Then
            Try
                IO.Directory.CreateDirectory(documentsDirectory)
            Catch ex As UnauthorizedAccessException
                Utilities.ShowWarningMessage( _
                    "Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As NotSupportedException
                Utilities.ShowWarningMessage( _
                    "Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As ArgumentException
                Utilities.ShowWarningMessage( _
                    "Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.PathTooLongException
                Utilities.ShowWarningMessage( _
                    "Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.DirectoryNotFoundException
                Utilities.ShowWarningMessage( _
                    "Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            Catch ex As IO.IOException
                Utilities.ShowWarningMessage( _
                    "Failed to create the documents folder in personal documents folder. Reason: " & ex.Message)
                Return String.Empty
            End Try
        End If

        ApplicationSettings.DocumentsFolder = documentsDirectory
        Return documentsDirectory

    End Function

    ''' <summary>
    ''' Uses the stored custom text file if it still exists; otherwise it falls back to riddles.vqr
    ''' in the custom text folder. Example: if the setting points to a deleted D:\x.vqr, the result
    ''' becomes &lt;custom text folder&gt;\riddles.vqr, provided that file is present after the .vqr
    ''' files have been placed.
    ''' </summary>
    Public Function AcquireCustomTextFilePath() As String

        'get user application setting custom text file path
        Dim customTextFilePath As String = ApplicationSettings.CustomTextFile

        'does settings file path exist? (fix it if it doesn't)
        If customTextFilePath = String.Empty Then
            Dim customTextDirectory As String = AcquireCustomTextDirectory()
            If customTextDirectory = String.Empty Then Return String.Empty
            ' An empty setting and a setting that points to a missing file are both handled by
            ' this same fallback.
            customTextFilePath = customTextDirectory & "\riddles.vqr"
        ElseIf Not (IO.File.Exists(customTextFilePath)) Then
            Dim customTextDirectory As String = AcquireCustomTextDirectory()
            If customTextDirectory = String.Empty Then Return String.Empty
            customTextFilePath = customTextDirectory & "\riddles.vqr"
        End If

        'does custom text file path exist?
        If Not (IO.File.Exists(customTextFilePath)) Then
            ' If even the fallback file is absent, String.Empty is returned and the stored setting
            ' is not changed.
            Return String.Empty
        End If

        'set custom text file path in session
        ApplicationSettings.CustomTextFile = customTextFilePath

        ' Returned only after the setting has been updated, so the next call takes the
        ' existing-file path directly.
        Return customTextFilePath

    End Function

    ''' <summary>
    ''' Must run before SpecialControlColor is read; until then the property holds an empty Color.
    ''' The colour is derived from the current system Control colour, with -30 passed to
    ''' Utilities.ChangeColorBrightness.
    ''' </summary>
    Public Sub SetModifiedControlColor()
        Dim col As Color = New Color
        col = Utilities.ChangeColorBrightness(Drawing.SystemColors.Control, -30)
        SpecialControlColor = col
    End Sub

End Module
