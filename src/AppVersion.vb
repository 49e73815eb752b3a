''' <summary>
''' The version entry of the application settings. LoadAppSettings compares the saved version
''' parts itself, and WriteVersion writes the running assembly's version, so nothing is held here.
''' </summary>
Public Class AppVersion

End Class
