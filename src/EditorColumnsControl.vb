''' <summary>
''' Drop-down picker that shows a stored column layout string as one of three radio buttons and
''' writes the user's choice back as a string. A caller sets Columns and EditorService and then
''' calls Setup, which checks the matching button while the block flag keeps the handlers quiet.
''' After that, a user click on a button stores its layout string in Columns and closes the editor
''' service drop-down.
''' </summary>
Public Class EditorColumnsControl

    ''' <summary>
    ''' Starts True so no handler reacts before Setup has run.
    ''' </summary>
    Private m_blnBlockClickEvents As Boolean = True
    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService

    Friend Sub Setup()
        ' Checking a radio button from code raises CheckedChanged, which would otherwise overwrite
        ' Columns and close the drop-down straight away.
        Me.m_blnBlockClickEvents = True
        ' A value matching none of the three strings leaves every button as it was.
        Select Case Me.Columns
            Case "1 Column"
                Me.RadioButtonOneColumn.Checked = True
            Case "2 Columns"
                Me.RadioButtonTwoColumns.Checked = True
            Case "2 Columns Auto-Flow"
                Me.RadioButtonAutoColumns.Checked = True
        End Select
        Me.m_blnBlockClickEvents = False
    End Sub


    Friend Property EditorService() As System.Windows.Forms.Design.IWindowsFormsEditorService
        Get
            Return Me._editorService
        End Get
        Set(ByVal value As System.Windows.Forms.Design.IWindowsFormsEditorService)
            Me._editorService = value
        End Set
    End Property

    Private _columns As String
    Friend Property Columns() As String
        Get
            Return Me._columns
        End Get
        Set(ByVal value As String)
            Me._columns = value
        End Set
    End Property

    Private Sub RadioButtonAutoColumns_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonAutoColumns.CheckedChanged
        If Not Me.m_blnBlockClickEvents Then
            ' CheckedChanged also fires on the button being unchecked, so only the newly checked
            ' one acts.
            If Me.RadioButtonAutoColumns.Checked Then
                Me.Columns = "2 Columns Auto-Flow"
                ' EditorService has to be set before the user can click.
                Me.EditorService.CloseDropDown()
            End If
        End If
    End Sub

    Private Sub RadioButtonOneColumn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonOneColumn.CheckedChanged
        If Not Me.m_blnBlockClickEvents Then
            If Me.RadioButtonOneColumn.Checked Then
                Me.Columns = "1 Column"
                Me.EditorService.CloseDropDown()
            End If
        End If
    End Sub

    Private Sub RadioButtonTwoColumns_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonTwoColumns.CheckedChanged
        If Not Me.m_blnBlockClickEvents Then
            If Me.RadioButtonTwoColumns.Checked Then
                Me.Columns = "2 Columns"
                Me.EditorService.CloseDropDown()
            End If
        End If
    End Sub

  
End Class
