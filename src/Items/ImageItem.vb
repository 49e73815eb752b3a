' Places one picture inside the item's box. At construction the picture is sized either to a fixed
' height with its aspect ratio kept, or stretched to fill the box. Its horizontal place follows
' ImageAlignment and is recomputed from the item's Left and Width whenever the item is set or
' moved left. Vertical changes are copied straight to the picture. Draw hands off to the picture.
Imports ZallaLor.MathResourceStudio.Components

Namespace Items
    Public Class ImageItem
        Inherits Item

#Region " State "

        Private _picture As New XPicture
        Private _imageAlignment As Enums.AlignmentEnumeration

#End Region 'State

#Region " Public Properties "

        Public Property Picture() As XPicture
            Get
                Return _picture
            End Get
            Set(ByVal value As XPicture)
                _picture = value
            End Set
        End Property

        Public Property ImageAlignment() As Enums.AlignmentEnumeration
            Get
                Return _imageAlignment
            End Get
            Set(ByVal value As Enums.AlignmentEnumeration)
                _imageAlignment = value
            End Set
        End Property

#End Region 'Public Properties

#Region "New"

        Public Sub New()
            ItemType = Enums.ItemTypeEnumeration.Image
        End Sub

        ''' <summary>
        ''' Normal keeps the aspect ratio while the item keeps the full width given; other size
        ''' modes set neither the picture's size nor the item's.
        ''' </summary>
        Public Sub New(ByVal image As Image, ByVal width As Integer, ByVal height As Integer, ByVal sizeMode As Enums.PictureSizeModeEnumeration, ByVal imageAlignment As Enums.AlignmentEnumeration)

            If image Is Nothing Then Throw New ArgumentNullException("image")

            ItemType = Enums.ItemTypeEnumeration.Image

            Picture.Image = image
            Select Case sizeMode
                Case Enums.PictureSizeModeEnumeration.Normal
                    Picture.Height = height
                    ' "/" yields a Double, rounded to the Integer width on assignment: a 200 × 100
                    ' image at height 50 becomes 100 wide.
                    Picture.Width = image.Width / image.Height * height
                    Me.Width = width
                    Me.Height = height
                Case Enums.PictureSizeModeEnumeration.Stretch
                    Picture.Height = height
                    Picture.Width = width
                    Me.Width = width
                    Me.Height = height
            End Select

            Me.ImageAlignment = imageAlignment

        End Sub

#End Region 'New

#Region " Overridden Methods "

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
            SetImageAlignment()
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left = Me.Left + leftAdjustment
            SetImageAlignment()
        End Sub

        ''' <summary>
        ''' Top is copied straight to the picture; only the horizontal position depends on
        ''' alignment.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            Picture.Top = top
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment
            Picture.Top += topAdjustment
        End Sub

#End Region 'Overridden Methods

#Region " Private Methods "

        ''' <summary>
        ''' Center uses integer division: an item 300 wide and a picture 100 wide give an offset of
        ''' 100. Right puts the picture's right edge on the item's right edge. Any other alignment
        ''' leaves Picture.Left as it was.
        ''' </summary>
        Private Sub SetImageAlignment()
            Select Case ImageAlignment
                Case Enums.AlignmentEnumeration.Left
                    Picture.Left = Left
                Case Enums.AlignmentEnumeration.Right
                    Picture.Left = Left + Width - Picture.Width
                Case Enums.AlignmentEnumeration.Center
                    Picture.Left = Left + (Width - Picture.Width) \ 2
            End Select
        End Sub

#End Region 'Private Methods

#Region " Overridden Methods "

        ''' <summary>
        ''' The copy is given the picture's Clone result in place of the shared reference that
        ''' MemberwiseClone leaves.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As ImageItem = MemberwiseClone()
            If _picture IsNot Nothing Then copy._picture = CType(_picture.Clone, XPicture)
            Return copy
        End Function

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
            ' Zoom is passed before the offsets, in a different order from this method's own
            ' parameters; stringFormat and drawKey are not read.
            Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
        End Sub

        Public Overrides Function Edit() As Boolean
            Return False
        End Function

        Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            Return writer
        End Function

#End Region 'Overridden Methods

    End Class
End Namespace
