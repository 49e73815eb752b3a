''' <summary>
''' Asked by FormAddQuickDocument when a quick document of the chosen name exists. OK with
''' RadioButton1 checked means replace it; OK with RadioButton2 checked, or Cancel, means choose
''' another name.
''' </summary>
Public Class FormDocumentExists

End Class
