Imports System.ComponentModel
Imports System.Threading
Imports System.Drawing.Printing
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Common
Imports ZallaLor.MathResourceStudio.MyDocument
Imports System.Windows.Forms


Partial Friend Class Workspace
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers run before this body, so the timer, document collection and set
    ''' references already exist when InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Dim at class level declares a Private field. It starts True for every new Workspace and
    ''' stays that way until something clears it.
    ''' </summary>
    Dim m_blockOnLoad As Boolean = True
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so it can be compared with combo text without
    ''' a null check.
    ''' </summary>
    Private m_currentComboZoomText As String = String.Empty
    'these have to DIM inside the class so that they are declared sitewide - WithEvents has to DIm this way or else it doesn't raise
    'events properly.
    Private WithEvents SaveDocumentTimer As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Created with the form, so Documents is never Nothing unless the setter assigns Nothing.
    ''' </summary>
    Private _documents As New ZallaLor.MathResourceStudio.MyDocument.DocumentCollection

    ''' <summary>
    ''' ReadOnly means one instance per Workspace for the form's whole life; its contents can still
    ''' change.
    ''' </summary>
    Private ReadOnly _setReferences As New SetReferences()
    Private ReadOnly _setReferencesLight As New SetReferencesLight()

    ''' <summary>
    ''' The setter replaces the whole collection without validation or notification, so anything
    ''' holding the old collection keeps the old one.
    ''' </summary>
    Friend Property Documents As ZallaLor.MathResourceStudio.MyDocument.DocumentCollection
        Get
            Return _documents
        End Get
        Set(value As ZallaLor.MathResourceStudio.MyDocument.DocumentCollection)
            _documents = value
        End Set
    End Property

    Friend Property ActiveDocument As ZallaLor.MathResourceStudio.MyDocument.Document
        Get
            Return _activeDocument
        End Get
        Set(value As ZallaLor.MathResourceStudio.MyDocument.Document)
            _activeDocument = value
        End Set
    End Property

    Friend Property MyStartPage As StartPage
        Get
            Return _myStartPage
        End Get
        Set(value As StartPage)
            _myStartPage = value
        End Set
    End Property

    ''' <summary>
    ''' Always returns the instance created with the form, so callers can keep the reference.
    ''' </summary>
    Friend ReadOnly Property SetReferences As SetReferences
        Get
            Return _setReferences
        End Get
    End Property

    Friend ReadOnly Property SetReferencesLight As SetReferencesLight
        Get
            Return _setReferencesLight
        End Get
    End Property

End Class
