' Acts as a drop-down property editor that maps a "|"-separated letter string onto eight
' checkboxes and back. The caller sets Letters and EditorService, then calls Setup, which clears
' every box and checks the boxes whose text matches a token. Clicking OK, or releasing Enter on
' it, runs Close. Close rebuilds Letters from the checked boxes and closes the drop-down.
Namespace Properties.Editors
Public Class EditorVariableLettersControl

    Private arrChkBoxes() As CheckBox
    Friend Property EditorService() As System.Windows.Forms.Design.IWindowsFormsEditorService

    Friend Property Letters() As String = String.Empty

    Friend Sub Setup()

        ' Setup must run before Close, which reads this array. Its order sets the order in which
        ' Close writes letters back.
        Me.arrChkBoxes = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7, CheckBox8}

        Dim chAto_values_splitter As Char = Chr(124)
        Dim arry() As String = Me.Letters.Split(chAto_values_splitter)

        For n As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(n).Checked = False
        Next

        Dim strchar As String = String.Empty
        'Letters will have the letters separated by "|", 
        'so split it by that character within a loop and then match
        'against the items in each checkbox in this usercontrol.
        For n As Integer = 0 To arry.Length - 1
            strchar = arry(n)
            For x As Integer = 0 To arrChkBoxes.Length - 1
                ' Tokens that match no checkbox text are ignored, and Exit For stops at the first
                ' box with that text.
                If arrChkBoxes(x).Text = strchar Then
                    arrChkBoxes(x).Checked = True
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Me.Close()
    End Sub

    Private Sub ButtonOk_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.Close()
        End If
    End Sub

    Private Sub Close()

        Dim i As Integer = 0

        Me.Letters = String.Empty

        For i = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(i).Checked Then
                Me.Letters &= arrChkBoxes(i).Text & "|"
            End If
        Next
        If Me.Letters <> String.Empty Then
            ' Drops the trailing bar, so checked boxes "x" and "z" give "x|z|" and then "x|z".
            Me.Letters = Me.Letters.Substring(0, Me.Letters.Length - 1)
        Else
            'user isn't allowed to select no variables
            Me.Letters = "y"
        End If

        Me.EditorService.CloseDropDown()
    End Sub
End Class
End Namespace
