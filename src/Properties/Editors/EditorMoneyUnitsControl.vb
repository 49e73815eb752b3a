Imports System

Namespace Properties.Editors
''' <summary>
''' Drop-down editor for a "|"-delimited list of money unit texts. Set EditorService and Units, then
''' call Setup before the control is shown.
''' </summary>
Public Class EditorMoneyUnitsControl

    ' Array of checkboxes
    Private arrChkBoxes As CheckBox()

    ' Holds the instance of the editor, which uses UITypeEditorEditStyle.DropDown to show its UI.
    Friend Property EditorService() As System.Windows.Forms.Design.IWindowsFormsEditorService
        Get
            Return _editorService
        End Get
        Set(ByVal Value As System.Windows.Forms.Design.IWindowsFormsEditorService)
            _editorService = Value
        End Set
    End Property
    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService

    ' A string to select list items by text
    Friend Property Units() As String
        Get
            Return _units
        End Get
        Set(ByVal Value As String)
            _units = Value
        End Set
    End Property
    Private _units As String = String.Empty


    ' Initializes the Control once created
    Friend Sub Setup()
        ' Populate The checkbox array (must be first)
        Me.arrChkBoxes = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7, CheckBox8}

        ' Split the unit list
        Dim delim As Char = "|"c
        ' Each entry is matched exactly against a checkbox's Text. Entries that match no box are
        ' ignored, and an empty Units splits into one empty entry.
        Dim lstDat() As String = Me.Units.Split(delim)

        ' Clear existing checks
        For i As Integer = 0 To Me.arrChkBoxes.Length - 1
            Me.arrChkBoxes(i).Checked = False
        Next

        ' Set Listed items to checked
        Dim strVal As String = String.Empty
        For i As Integer = 0 To lstDat.Length - 1
            strVal = lstDat(i)
            For j As Integer = 0 To Me.arrChkBoxes.Length - 1
                If Me.arrChkBoxes(j).Text = strVal Then
                    Me.arrChkBoxes(j).Checked = True
                    ' Only the first box with this text is ticked, so repeated entries have no
                    ' extra effect.
                    Exit For
                End If
            Next
        Next
    End Sub

    ' Closes the Control
    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' Close needs Setup to have built the checkbox array and needs EditorService to be set.
        Me.Close()
    End Sub

    Private Sub ButtonOk_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Return Then Me.Close()
    End Sub

    ' Closes the control
    Private Sub Close()
        ' Handle each node
        Dim i As Integer = 0

        ' Reset list
        Me.Units = String.Empty

        ' Iterate over checked contexts
        For i = 0 To Me.arrChkBoxes.Length - 1
            ' If Checked, add to list
            If Me.arrChkBoxes(i).Checked Then Me.Units &= Me.arrChkBoxes(i).Text & "|"
        Next

        ' Clean up last delimiter
        If Me.Units <> String.Empty Then
            ' Drops the trailing delimiter: ticked boxes "x" and "y" give "x|y|", then "x|y". The
            ' output follows box order, not input order.
            Me.Units = Me.Units.Substring(0, Me.Units.Length - 1)
        Else
            ' An empty result is never returned; with no box ticked the value becomes the text
            ' "3".
            Me.Units = CStr(3) ' if none selected, just populate a default
        End If

        ' Call the Close method on the IWindowsFormsEditorService.
        Me.EditorService.CloseDropDown()

    End Sub
End Class
End Namespace
