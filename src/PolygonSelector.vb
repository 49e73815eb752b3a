' Shows the polygon catalogue as a checklist, one row per item in catalogue order, with each
' item's Active flag as its check state. It refuses to close with OK while no row is checked.
Imports ZallaLor.MathResourceStudio.MyCollections

Public Class PolygonSelector
    Public Sub New(ByVal polygonItems As TCollection(Of MathResourceStudio.Geometry.PolygonItem))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each item As MathResourceStudio.Geometry.PolygonItem In polygonItems
            Me.CheckListValues.Items.Add(item.Name, item.Active)
        Next
    End Sub

    ''' <summary>
    ''' Cancelling the close keeps the dialog open after the warning, so callers only see OK with at
    ''' least one row checked; other results close without this check.
    ''' </summary>
    Private Sub PolygonSelector_FormClosing( _
              ByVal sender As Object, _
              ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Dim IsAtLeastOneItemChecked As Boolean = False
            For i As Integer = 0 To Me.CheckListValues.Items.Count - 1
                If Me.CheckListValues.GetItemCheckState(i) = System.Windows.Forms.CheckState.Checked Then
                    IsAtLeastOneItemChecked = True
                    Exit For
                End If
            Next
            If Not IsAtLeastOneItemChecked Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                e.Cancel = True
            End If
        End If
    End Sub

End Class
