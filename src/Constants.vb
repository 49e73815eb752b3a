''' <summary>
''' Values shared by the whole program.
''' </summary>
Public NotInheritable Class Constants

    ''' <summary>
    ''' The XML namespace of the program's document and options files.
    ''' </summary>
    Public Const NS As String = "http://www.zallalor.com"

    ''' <summary>
    ''' The sign used for division written in a row, stored as ApplicationSettings.HorizontalDivisionFormat.
    ''' The values match the Preferences choices: obelus 0, colon 1, slash 2.
    ''' </summary>
    Public Enum DivisionEnumeration
        Dividing
        ColonSymbol
        Fraction
    End Enum

    Private Sub New()
    End Sub

End Class
