' Lets the user name a new design object and checks for a clash with an existing file of that
' name. KeyPress blocks the characters Windows forbids in file names. TextChanged enables OK only
' while the name has a non-blank character. On OK the name becomes a .dsg path in the Design
' Objects folder under the documents path from GlobalSettings. If that file exists, a
' FormObjectExists prompt either deletes it and closes with OK, or keeps this dialog open; no file
' is created here.
Imports System.IO
Imports System.Windows
Imports System.Windows.Forms

Public Class FormAddDesignObject

    Private Sub TextBoxName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxName.KeyPress

        ' Setting Handled for any of these nine keys stops the character from reaching the text
        ' box; other keys pass through unchanged.
        Select Case (e.KeyChar)

            Case """"c 'Quotes character (double tick)
                e.Handled = True

            Case "\"c 'Backward slash
                e.Handled = True

            Case "/"c 'Forward slash
                e.Handled = True

            Case ":"c 'Colon :
                e.Handled = True

            Case "*"c 'Asterick
                e.Handled = True

            Case "?"c 'Question mark
                e.Handled = True

            Case "<"c ' Less than symbol 
                e.Handled = True

            Case ">"c ' Greater than symbol 
                e.Handled = True

            Case "|"c ' the pipe
                e.Handled = True

        End Select

    End Sub

    Private Sub TextBoxName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxName.TextChanged

        ' A name of only spaces, such as "   ", trims to empty and leaves OK disabled.
        If TextBoxName.Text.Trim <> String.Empty Then
            ButtonOk.Enabled = True
        Else
            ButtonOk.Enabled = False
        End If

    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click

        ' For the name "Gear", FileLocation becomes the documents path, then \Design
        ' Objects\Gear.dsg.
        Dim FolderLocation As String = GlobalSettings.AcquireValriTecDocumentsPath & "\" & "Design Objects"
        Dim FileLocation As String = FolderLocation & "\" & TextBoxName.Text & ".dsg"

        If File.Exists(FileLocation) Then

            Dim Ask As New FormObjectExists
            Dim result As DialogResult = Ask.ShowDialog

            If result = Windows.Forms.DialogResult.OK Then
                ' RadioButton1 checked is the overwrite choice: the old file is removed before
                ' closing with OK.
                If Ask.RadioButton1.Checked = True Then

                    File.Delete(FileLocation)
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()

                Else

                    ' The dialog stays open; the name is then selected for retyping.
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    TextBoxName.SelectionStart = 0
                    TextBoxName.SelectionLength = TextBoxName.Text.Length()

                End If

            Else

                ' Cancelling the prompt is treated like declining to overwrite, and None keeps
                ' this modal form open.
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                TextBoxName.SelectionStart = 0
                TextBoxName.SelectionLength = TextBoxName.Text.Length()

            End If

            ' Forms shown with ShowDialog are not disposed when they close, so the prompt is
            ' released here on both of its branches.
            Ask.Dispose()

        Else

            ' With no clash there is nothing to ask, so the dialog closes with OK at once.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        End If

    End Sub

End Class
