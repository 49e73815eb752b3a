' Wraps one data Item for display; Dispose only drops the reference to that item and does not
' dispose it.
Imports ZallaLor.MathResourceStudio.Items

Public Class DisplayItem
#Region "Member Variables"
    Private _dataItem As Item
#End Region

#Region "Public Properties"
    Public Property MyDataItem() As Item
        Get
            Return _dataItem
        End Get
        Set(ByVal value As Item)
            _dataItem = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    Public Sub Dispose()
        Me.MyDataItem = Nothing
    End Sub
#End Region

End Class
