' Replacement for the Crownwood.DotNetMagic library, written for this program from its callers
' (Workspace.Designer.vb, Introduction.Designer.vb): the visual style setting.
Namespace Crownwood.DotNetMagic.Common

    ''' <summary>
    ''' The look asked of a control. The program sets IDE2005 on the document tabs and Plain on the
    ''' Introduction wizard; both are drawn here in the system colours.
    ''' </summary>
    Public Enum VisualStyle
        IDE2005
        Plain
    End Enum

End Namespace
