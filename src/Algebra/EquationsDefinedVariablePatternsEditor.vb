Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Algebra
''' <summary>
''' The patterns editor of an Equations - Defined Variable set. It works as
''' EquationsIPatternsEditor, but on the patterns file that
''' ApplicationSettings.DefinedVariablePatternsFilePath names.
''' </summary>
Public Class EquationsDefinedVariablePatternsEditor
    Inherits EquationsIPatternsEditor

    Public Sub New(ByVal patterns As TCollection(Of PatternItem))
        MyBase.New(patterns)
        Me.Text = "Defined Variable Patterns"
    End Sub

    Protected Overrides Property PatternsFilePath() As String
        Get
            Return ApplicationSettings.DefinedVariablePatternsFilePath
        End Get
        Set(ByVal value As String)
            ApplicationSettings.DefinedVariablePatternsFilePath = value
        End Set
    End Property

    Protected Overrides ReadOnly Property DefaultFileName() As String
        Get
            Return "DefinedVariablePatterns.xml"
        End Get
    End Property

End Class
End Namespace
