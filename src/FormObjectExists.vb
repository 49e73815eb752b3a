''' <summary>
''' Asked by FormAddDesignObject when a design object of the chosen name exists. OK with
''' RadioButton1 checked means replace it; OK with RadioButton2 checked, or Cancel, means choose
''' another name.
''' </summary>
Public Class FormObjectExists

End Class
