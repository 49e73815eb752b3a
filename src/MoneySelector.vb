#Region " Imports "

Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Money

#End Region

''' <summary>
''' A dialog listing coin values as check boxes, with each box checked if that value is active.
''' </summary>
Public Class MoneySelector

    Public Sub New(ByVal moneyImages As TCollection(Of MoneyImage))
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim values As String = String.Empty

        For Each image As MoneyImage In moneyImages
            ' Shown in the current culture's currency format, e.g. 0.25 as "$0.25" in en-US.
            values = image.Value.ToString("C", Globalization.CultureInfo.CurrentCulture)
            ' The list is sorted as text, so an item's position need not match moneyImages. For
            ' example, "$10.00" sorts before "$2.00".
            CheckListValues.Items.Add(values, image.Active)
        Next
    End Sub

#Region " Form Events "
    ''' <summary>
    ''' Closing with OK is refused unless at least one value is checked. Cancel always closes.
    ''' </summary>
    Private Sub MoneySelector_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Check the dialog result was OK.
        If (Me.DialogResult = DialogResult.OK) Then
            Dim activeFound As Boolean

            ' Check to see if at least one item is selected.
            For i As Integer = 0 To (Me.CheckListValues.Items.Count - 1)
                If (Me.CheckListValues.GetItemCheckState(i) = CheckState.Checked) Then
                    activeFound = True
                    Exit For
                End If
            Next

            ' If no item is active, send a message.
            If (Not activeFound) Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                e.Cancel = True
            End If
        End If
    End Sub
#End Region

End Class
