Public Class TimePassagesEditor
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Puts the cursor in the starting-hour box each time the dialog comes to the front.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.NumericUpDown1.Focus()
    End Sub

End Class
