Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties.Common
Imports ZallaLor.MathResourceStudio.MyCollections


''' <summary>
''' A display section holds one or two display columns, depending on SectionType. An auto-column
''' section gets a single display column, and the page layout splits it into two page columns.
''' </summary>
Public Class DisplaySection

    Private _sectionType As ZallaLor.MathResourceStudio.Enums.SectionTypeEnumeration
    Public Property SectionType() As ZallaLor.MathResourceStudio.Enums.SectionTypeEnumeration
        Get
            Return _sectionType
        End Get
        Set(ByVal Value As ZallaLor.MathResourceStudio.Enums.SectionTypeEnumeration)
            _sectionType = Value
        End Set
    End Property


    Private _index As Int32
    Public Property Index() As Int32
        Get
            Return _index
        End Get
        Set(ByVal Value As Int32)
            _index = Value
        End Set
    End Property


    Private _backgroundColor As System.Drawing.Color = System.Drawing.Color.White
    Public Property BackgroundColor() As System.Drawing.Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _backgroundColor = Value
        End Set
    End Property


    Private _padding As New PaddingProperties
    Public Property Padding() As PaddingProperties
        Get
            Return _padding
        End Get
        Set(ByVal Value As PaddingProperties)
            _padding = Value
        End Set
    End Property

    Private _border As New BorderProperties
    Public Property Border() As BorderProperties
        Get
            Return _border
        End Get
        Set(ByVal Value As BorderProperties)
            _border = Value
        End Set
    End Property


    Private _columns As New TCollection(Of DisplayColumn)
    Public ReadOnly Property Columns() As TCollection(Of DisplayColumn)
        Get
            Return _columns
        End Get
    End Property

    Private _columnSpacing As Int32 = 16
    Public Property ColumnSpacing() As Int32
        Get
            Return _columnSpacing
        End Get
        Set(ByVal Value As Int32)
            _columnSpacing = Value
        End Set
    End Property


    ''' <summary>
    ''' Padding, Border and BackgroundColor must be assigned before the Select, because the column
    ''' builders read Me.Padding, Me.Border and Me.BackgroundColor. An unlisted section type leaves
    ''' Columns empty, and the layout code indexes Columns(0).
    ''' </summary>
    Public Sub New( _
    ByVal sectionType As SectionTypeEnumeration, _
    ByVal pageWidth As Int32, _
    ByVal padding As PaddingProperties, _
    ByVal border As BorderProperties, _
    ByVal columnSpacing As Int32, _
    ByVal columnWidth As Int32, _
    ByVal index As Int32, _
    ByVal backgroundColor As System.Drawing.Color)

        Me.SectionType = sectionType
        Me.Index = index
        Me.Padding = padding
        Me.Border = border
        Me.ColumnSpacing = columnSpacing
        Me.BackgroundColor = backgroundColor

        Select Case sectionType
            Case SectionTypeEnumeration.OneColumn
                Me.OneColumn(pageWidth, index)
            Case SectionTypeEnumeration.TwoColumn
                Me.TwoColumn(pageWidth, index, columnSpacing, columnWidth)
            Case SectionTypeEnumeration.AutoColumn
                Me.AutoColumn(pageWidth, index, columnSpacing)
        End Select

    End Sub

    Private Sub OneColumn(ByVal pageWidth As Int32, ByVal index As Int32)

        Dim column1 As New DisplayColumn
        Me.Columns.Add(column1)

        ' The column takes the full inside width. For example, a page width of 850, padding of 20
        ' on each side and a line width of 1 give 850 - 40 - 2 = 808.
        Me.Columns(0).Width = (pageWidth - Me.Padding.Left - _
            Me.Padding.Right - (Me.Border.LineWidth * 2))

        Me.Columns(0).SectionIndex = index
        Me.Columns(0).BackgroundColor = Me.BackgroundColor

    End Sub

    Private Sub TwoColumn(ByVal pageWidth As Int32, ByVal index As Int32, ByVal columnSpacing As Int32, ByVal columnWidth As Int32)

        Dim column As DisplayColumn
        Dim i As Int32
        For i = 0 To 1
            column = New DisplayColumn
            Me.Columns.Add(column)
        Next

        ' Column spacing is subtracted once, for the gap between the two columns.
        Dim remainingWidth As Int32 = (pageWidth - columnSpacing - _
            Me.Padding.Left - Me.Padding.Right - (Me.Border.LineWidth * 2))

        ' columnWidth is the first column's percentage of the remaining width. For example, 792 at
        ' 40 gives CInt(316.8) = 317. The second column takes the remainder, 475, so the two
        ' widths always add up exactly to remainingWidth despite rounding.
        Dim width1 As Int32 = CInt(remainingWidth * (columnWidth * 0.01))
        Dim width2 As Int32 = remainingWidth - width1

        Me.Columns(0).Width = width1
        Me.Columns(0).SectionIndex = index
        Me.Columns(0).BackgroundColor = Me.BackgroundColor
        Me.Columns(1).Width = width2
        Me.Columns(1).SectionIndex = index
        Me.Columns(1).BackgroundColor = Me.BackgroundColor

    End Sub

    'Auto columns look like two columns only words wrap and the content flows from the 
    'first column into the second column when hits the mid-point of the first column.

    Private Sub AutoColumn(ByVal pageWidth As Int32, ByVal index As Int32, ByVal columnSpacing As Int32)

        'Remark: An autocolumn section contains one display column, one page segement, but
        'has items that wrap around and and up to a mid-point the flow into a second column
        'To handle this, the items are given a width that is twice the column width.
        'Only to allow the wrap around to take place. Then the second column is constructed
        'as part of the first column so that the items flow materially (vertically) into
        'column 2 after hitting the mid-point of column 1.

        Dim column1 As New DisplayColumn
        ' Only one display column is created. The two-column look comes from the page layout,
        ' which reads Columns(0) alone for this type.
        Me.Columns.Add(column1)

        Dim remainingWidth As Int32 = (pageWidth - columnSpacing - _
            Me.Padding.Left - Me.Padding.Right - (Me.Border.LineWidth * 2))


        ' Each page column gets half the width, and CInt rounds halves to even. For example, 792
        ' gives 396, and 793 * 0.5 = 396.5 also gives 396.
        Me.Columns(0).Width = CInt(remainingWidth * 0.5)
        Me.Columns(0).SectionIndex = index
        Me.Columns(0).BackgroundColor = Me.BackgroundColor


    End Sub

    ''' <summary>
    ''' Setting the loop variable to Nothing does not remove the column from Columns.
    ''' </summary>
    Public Sub Dispose()

        Dim column As DisplayColumn
        For Each column In Me.Columns
            column.Dispose()
            column = Nothing
        Next

    End Sub


End Class
