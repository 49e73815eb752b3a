' Holds one page setup (printer, paper, source, size, orientation, bounds and margins) as plain
' fields behind read-write properties that a property grid can show and edit. No property reads or
' changes another, so callers must keep related values consistent themselves. The setters store
' whatever they are given, including empty names, zero and negative numbers, with no check or
' event.
Imports System.Drawing.Printing

Namespace Properties.Common
Public Class PrintSettings
    ' This class simply mirrors the properties of a PageSettings object
    ' so that they can be made to appear as the expandable Print Settings
    ' item in the property grid.

    Private _printerName As String = String.Empty
    ''' <summary>
    ''' The paper name and the size fields below are independent, so renaming the paper does not
    ''' resize it.
    ''' </summary>
    Private _paperName As String = "Letter"
    Private _paperSourceName As String = String.Empty
    ''' <summary>
    ''' Read in hundredths of an inch, the unit System.Drawing.Printing uses for paper sizes, 850 by
    ''' 1100 is 8.5 by 11 inches, matching the Letter default above.
    ''' </summary>
    Private _paperWidth As Integer = 850
    Private _paperHeight As Integer = 1100
    ''' <summary>
    ''' Defaults to False, meaning portrait.
    ''' </summary>
    Private _landscape As Boolean
    ''' <summary>
    ''' Bounds start equal to the paper size, but later edits to either pair do not update the
    ''' other.
    ''' </summary>
    Private _boundsWidth As Integer = 850
    Private _boundsHeight As Integer = 1100
    ''' <summary>
    ''' With 50 on every side, the default printable area is 850 - 100 = 750 wide and 1100 - 100 =
    ''' 1000 high.
    ''' </summary>
    Private _marginsLeft As Integer = 50
    Private _marginsRight As Integer = 50
    Private _marginsTop As Integer = 50
    Private _marginsBottom As Integer = 50

    <ComponentModel.Browsable(True)> _
    Public Property PrinterName() As String
        Get
            Return _printerName
        End Get
        Set(ByVal value As String)
            _printerName = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property PaperName() As String
        Get
            Return _paperName
        End Get
        Set(ByVal value As String)
            _paperName = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property PaperSourceName() As String
        Get
            Return _paperSourceName
        End Get
        Set(ByVal value As String)
            _paperSourceName = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property PaperWidth() As Integer
        Get
            Return _paperWidth
        End Get
        Set(ByVal value As Integer)
            _paperWidth = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property PaperHeight() As Integer
        Get
            Return _paperHeight
        End Get
        Set(ByVal value As Integer)
            _paperHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Toggling this does not swap the width and height values above or below.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    Public Property Landscape() As Boolean
        Get
            Return _landscape
        End Get
        Set(ByVal value As Boolean)
            _landscape = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property BoundsWidth() As Integer
        Get
            Return _boundsWidth
        End Get
        Set(ByVal value As Integer)
            _boundsWidth = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property BoundsHeight() As Integer
        Get
            Return _boundsHeight
        End Get
        Set(ByVal value As Integer)
            _boundsHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Margins are not compared with the bounds, so they can add up to more than the page.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    Public Property MarginsLeft() As Integer
        Get
            Return _marginsLeft
        End Get
        Set(ByVal value As Integer)
            _marginsLeft = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property MarginsRight() As Integer
        Get
            Return _marginsRight
        End Get
        Set(ByVal value As Integer)
            _marginsRight = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property MarginsTop() As Integer
        Get
            Return _marginsTop
        End Get
        Set(ByVal value As Integer)
            _marginsTop = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property MarginsBottom() As Integer
        Get
            Return _marginsBottom
        End Get
        Set(ByVal value As Integer)
            _marginsBottom = value
        End Set
    End Property
End Class
End Namespace
