Imports System.Windows.Forms.Design

Namespace Properties.Editors

    ''' <summary>
    ''' Drop-down with one box per fact value 0 to 12 for the Quick Facts set. Values holds the ticked
    ''' values as text separated by "|".
    ''' Each box's Text is the value it stands for.
    ''' </summary>
    Public Class EditorQuickFactsControl

#Region " Component Declarations "

        Private m_blnBlockEvents As Boolean

        Private _editorService As IWindowsFormsEditorService
        Private _values As String = String.Empty

#End Region


#Region " Constructor "

        Public Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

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

        Friend Property Values() As String
            Get
                Return _values
            End Get
            Set(ByVal value As String)
                Me._values = value
            End Set
        End Property

#End Region


#Region " Methods "

        Private Function AcquireChecks() As CheckBox()
            Return New CheckBox() {chk0, chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8, chk9, chk10, chk11, chk12}
        End Function

        ''' <summary>
        ''' Ticks the box of every listed value. Values no box stands for are ignored.
        ''' </summary>
        Friend Sub Setup()
            Dim list() As String = New String() {}
            If _values IsNot Nothing Then list = _values.Split("|"c)

            ' Blocks CheckedChanged so that setting the boxes does not rebuild _values.
            Me.m_blnBlockEvents = True
            For Each check As CheckBox In AcquireChecks()
                check.Checked = Array.IndexOf(list, check.Text) > -1
            Next
            Me.m_blnBlockEvents = False
        End Sub

        ''' <summary>
        ''' Rebuilds the list from the ticked boxes in box order. With no box ticked the value is
        ''' "1|2|3|4|5|6|7|8|9", the value the editor also falls back to.
        ''' </summary>
        Private Sub CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk0.CheckedChanged, chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged, _
                chk4.CheckedChanged, chk5.CheckedChanged, chk6.CheckedChanged, chk7.CheckedChanged, _
                chk8.CheckedChanged, chk9.CheckedChanged, chk10.CheckedChanged, chk11.CheckedChanged, _
                chk12.CheckedChanged
            If Not Me.m_blnBlockEvents Then
                Dim ticked As New List(Of String)
                For Each check As CheckBox In AcquireChecks()
                    If check.Checked Then ticked.Add(check.Text)
                Next
                If ticked.Count > 0 Then
                    _values = String.Join("|", ticked.ToArray())
                Else
                    _values = "1|2|3|4|5|6|7|8|9"
                End If
            End If
        End Sub

#End Region

        Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
            Me.EditorService.CloseDropDown()
        End Sub
    End Class

End Namespace
