' Drop-down editor that lets the user tick any of five check boxes and keeps the choice as a
' pipe-separated string in Addends. Setup must run after Addends is set, to tick the boxes it
' names. Each later tick change rebuilds the string from the texts of the ticked boxes, and the OK
' button closes the drop-down through EditorService.
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorAddendsControl

    ''' <summary>
    ''' Stays True while Setup ticks boxes, so the handler does not rebuild Addends from boxes that
    ''' are only partly set.
    ''' </summary>
    Private m_blnBlockEvents As Boolean

    Private _editorService As IWindowsFormsEditorService

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Property EditorService() As IWindowsFormsEditorService
        Set(ByVal value As IWindowsFormsEditorService)
            _editorService = value
        End Set
        Get
            Return _editorService
        End Get
    End Property

    Private _addends As String = String.Empty

    Friend Property Addends() As String
        Set(ByVal value As String)
            _addends = value
        End Set
        Get
            Return _addends
        End Get
    End Property

    Friend Sub Setup()
        Dim chkAddends() As CheckBox = {chk1, chk2, chk3, chk4, chk5}
        Dim delim As Char = "|"
        Dim chkValues() As String = _addends.Split(delim)
        Dim i As Integer = 0
        Dim j As Integer = 0

        m_blnBlockEvents = True
        For i = 0 To chkValues.Length - 1
            ' Values map to boxes by subtracting 2, so "2|4" ticks chk1 and chk3. Each value must
            ' therefore be from 2 to 6; an empty string fails to parse, and boxes that are not
            ' named keep their current state.
            j = Integer.Parse(chkValues(i), System.Globalization.CultureInfo.InvariantCulture) - 2
            chkAddends(j).Checked = True
        Next
        m_blnBlockEvents = False
    End Sub

    Private Sub CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged, chk4.CheckedChanged, chk5.CheckedChanged
        If Not m_blnBlockEvents Then

            Dim chkAddends() As CheckBox = {chk1, chk2, chk3, chk4, chk5}
            Dim i As Integer = 0
            _addends = String.Empty

            For i = 0 To chkAddends.Length - 1
                If chkAddends(i).Checked Then
                    _addends &= chkAddends(i).Text & "|"
                End If
            Next
            If _addends <> String.Empty Then
                _addends = _addends.Substring(0, _addends.Length - 1)
            Else
                ' With no box ticked, the Integer 2 is converted, so Addends becomes "2".
                _addends = 2  'Minimum value
            End If
        End If
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        EditorService.CloseDropDown()
    End Sub
End Class
End Namespace
