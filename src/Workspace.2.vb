Imports System.Drawing.Printing

Partial Class Workspace
    Inherits System.Windows.Forms.Form

End Class
