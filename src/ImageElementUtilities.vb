' Holds one module-wide collection of clipart items, created with the module and exposed through a
' read-only property, so callers can change its contents but cannot replace it.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Xml.XPath

Module ImageElementUtilities

#Region "Variables"
#Region "Publicly accessible variables"

    Private _clipartItems As TCollection(Of ClipartItem) = New TCollection(Of ClipartItem)
    Public ReadOnly Property ClipartItems() As TCollection(Of ClipartItem)
        Get
            Return _clipartItems
        End Get
    End Property


#End Region

#End Region


End Module
