' Declares the color editor control; its body defines no members.
Namespace Properties.Editors
Public Class EditorColorControl

End Class
End Namespace
