' Drop-down editor that lets a user tick any of four check boxes and keeps the selection as a
' pipe-separated string in Decimals. Setup turns the stored string into checked boxes while change
' events are blocked. Each later tick rebuilds the string from the boxes in their order, and the
' OK button closes the editor service drop-down.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Drawing.Design

Namespace Properties.Editors

    Public Class EditorDecimalPlacesControl


#Region " Component Declarations "

        Private _editorService As IWindowsFormsEditorService

        ''' <summary>
        ''' True only while Setup changes boxes from code, so those changes do not rebuild
        ''' _decimals.
        ''' </summary>
        Private m_blnBlockEvents As Boolean

        Private _decimals As String = String.Empty

#End Region


#Region " Constructor "

        Public Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.

        End Sub

#End Region


#Region " Properties "

        Friend Property EditorService() As IWindowsFormsEditorService
            Get
                Return Me._editorService
            End Get
            Set(ByVal value As IWindowsFormsEditorService)
                Me._editorService = value
            End Set
        End Property

        Friend Property Decimals() As String
            Get
                Return _decimals
            End Get
            Set(ByVal value As String)
                Me._decimals = value
            End Set
        End Property

#End Region


#Region " Methods "

        Friend Sub Setup()
            ' Array position is what the stored entries refer to: an entry n checks checks(n).
            Dim checks() As CheckBox = {chk0, chk1, chk2, chk3}
            Dim iSplit As Char = "|"
            Dim list() As String = _decimals.Split(iSplit)
            Dim iIndex As Integer = 0
            Dim x As Integer = 0

            Me.m_blnBlockEvents = True
            ' Every box is cleared first so boxes missing from the string end up unchecked.
            For iIndex = 0 To 3
                checks(iIndex).Checked = False
            Next
            For iIndex = 0 To list.Length - 1
                ' Each entry must parse as an integer from 0 to 3 because it indexes the four
                ' boxes; for example "0|2" checks chk0 and chk2.
                x = Integer.Parse(list(iIndex), System.Globalization.CultureInfo.InvariantCulture)
                checks(x).Checked = True
            Next
            Me.m_blnBlockEvents = False

        End Sub

        Private Sub CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk0.CheckedChanged, chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged
            If Not Me.m_blnBlockEvents Then
                Dim checks() As CheckBox = {chk0, chk1, chk2, chk3}
                Dim iIndex As Integer = 0
                ' Rebuilt from scratch on every change from each checked box's Text, in box order,
                ' with a pipe after each; if the checked boxes read "1" and "3" this gives "1|3|"
                ' and then "1|3".
                _decimals = String.Empty
                For iIndex = 0 To checks.Length - 1
                    If checks(iIndex).Checked Then
                        _decimals += checks(iIndex).Text & "|"
                    End If
                Next
                If _decimals <> String.Empty Then
                    _decimals = _decimals.Substring(0, _decimals.Length - 1)
                Else
                    ' With nothing checked the integer 0 is stored as the string "0", which a
                    ' later Setup reads as the first box.
                    _decimals = 0
                End If
            End If
        End Sub

#End Region

        Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
            ' Decimals is already current because every tick updates it, so OK only closes the
            ' drop-down.
            Me.EditorService.CloseDropDown()
        End Sub
    End Class

End Namespace
