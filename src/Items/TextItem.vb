' Wraps a text label as a page item. The constructor fills in the label and sizes the item from
' the label's measured width and height. The location overrides keep the label's Left and Top
' equal to the item's, or shifted by the same amount, and Draw hands all rendering to the label.
Imports ZallaLor.MathResourceStudio.Components

Namespace Items
Public Class TextItem
    Inherits Item

#Region "Member Variables"
    Private _textLabel As New XLabel
#End Region

#Region "Constructor"
    Public Sub New(ByVal text As String, ByVal font As Drawing.Font, ByVal color As Drawing.Color)
        MyBase.New()
        Me.ItemType = Enums.ItemTypeEnumeration.Text
        Me.TextLabel.Text = text
        Me.TextLabel.Font = font
        Me.TextLabel.Color = color

        ' Text and font must be set before measuring, because the item's size comes from them.
        Me.Width = Me.TextLabel.CalculateWidth()
        Me.Height = Me.TextLabel.CalculateHeight()
    End Sub
#End Region

#Region "Public Properties"
    Public Property TextLabel() As XLabel
        Get
            Return _textLabel
        End Get
        Set(ByVal value As Components.XLabel)
            ' Assigning a new label does not resize or move the item, so the caller has to keep
            ' the two in step.
            _textLabel = value
        End Set
    End Property
#End Region

#Region "Override Methods"
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        Me.Left = left
        Me.TextLabel.Left = Me.Left
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        Me.TextLabel.Left += leftAdjustment
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Me.TextLabel.Top = Me.Top
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        Me.TextLabel.Top += topAdjustment
    End Sub
#End Region

#Region "Public Methods"
    Public Overrides Function Clone() As Object
        Dim clonedObject As TextItem
        clonedObject = MemberwiseClone()
        Dim clonedTextLabel As Components.XLabel
        ' A memberwise copy shares the label with the original, so the copy is given the label's
        ' Clone result instead of the same label object.
        clonedTextLabel = Me.TextLabel.Clone()
        clonedObject.TextLabel = clonedTextLabel
        Return clonedObject
    End Function

    Public Overrides Sub Draw(ByVal graphics As drawing.Graphics,
            ByVal offsetLeft As Integer, ByVal offsetTop As Integer,
            ByVal zoom As Single, ByVal stringFormat As Drawing.StringFormat,
            ByVal drawKey As Boolean)
        Me.TextLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
    End Sub

    Public Overrides Function Edit() As Boolean
    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'Not used
        Return writer
    End Function
#End Region


End Class
End Namespace
