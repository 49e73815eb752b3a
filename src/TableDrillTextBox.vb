''' <summary>
''' Builds a borderless, read-only text box that fills its layout cell, has a top margin of 4,
''' centres red text on white, limits typed text to three characters and is skipped by the Tab key.
''' Column, Row and Cell keep the three numbers passed to the constructor, so code holding the box
''' can read them back.
''' </summary>
Public Class TableDrillTextBox
    Inherits System.Windows.Forms.TextBox
    Public Sub New(ByVal column As Integer, ByVal row As Integer, ByVal cell As Integer)
        Dim padding As New Padding(0, 4, 0, 0)
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Margin = padding

        Me.TextAlign = HorizontalAlignment.Center
        Me.BorderStyle = BorderStyle.None
        Me.MaxLength = 3
        Me.BackColor = Color.White
        Me.ForeColor = Color.Red
        Me.ReadOnly = True
        Me.TabStop = False

        Me.Column = column
        Me.Row = row
        Me.Cell = cell
    End Sub

    Private _column As Integer
    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal Value As Integer)
            _column = Value
        End Set
    End Property

    Private _row As Integer
    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal Value As Integer)
            _row = Value
        End Set
    End Property

    Private _cell As Integer
    Public Property Cell() As Integer
        Get
            Return _cell
        End Get
        Set(ByVal Value As Integer)
            _cell = Value
        End Set
    End Property
End Class
