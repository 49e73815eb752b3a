' Dialog listing each pattern item's value in a checked list, pre-checked from its Active flag,
' which refuses to close with OK until at least one value is checked.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.MyCollections

Public Class RoundToSelector

#Region "Constructor"

    Public Sub New(ByVal items As TCollection(Of PatternItem))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each item As PatternItem In items
            Me.checkList.Items.Add(item.Value, item.Active)
        Next

    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Runs on every close, but only an OK result is checked, so cancelling always closes. With no
    ''' item checked it warns and sets e.Cancel, keeping the dialog open.
    ''' </summary>
    Private Sub PolygonSelector_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Are any values checked?
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim anyChecked As Boolean
            For a As Integer = 0 To Me.checkList.Items.Count - 1
                If Me.checkList.GetItemCheckState(a) = CheckState.Checked Then
                    anyChecked = True
                    Exit For
                End If
            Next
            If anyChecked = False Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                e.Cancel = True
            End If
        End If

    End Sub

#End Region

End Class
