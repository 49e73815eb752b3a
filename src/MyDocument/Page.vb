' Holds the page model for a laid-out document. Header turns three text templates from
' MyHeaderProperties into left, centred and right-aligned labels with an optional rule below them.
' The property classes carry user settings for headers and footers and copy themselves, and Page
' records one sheet's geometry, its header, footer and section segments. A caller builds a Header,
' hands it to Page.AddHeader (and a footer to AddFooter), calls SetInitialVerticalPositioning,
' then calls IncrementVerticalPositioning as content is placed. Page.Draw later stamps the page
' number into header and footer and paints everything, while PageCollection keeps each Page's
' Index equal to its position.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace MyDocument

#Region " Header "
    ''' <summary>
    ''' Until Build runs, the label collection is empty and _visible is False, so SetPageNumber and
    ''' Draw do nothing. Build fixes the label texts with dates substituted, and SetPageNumber then
    ''' swaps the page token on every call without losing the template.
    ''' </summary>
    Public Class Header
        ''' <summary>
        ''' After Build this holds three labels, aligned left, centre and right in that order; index
        ''' 0 to 2 matches Field1 to Field3, which SetPageNumber relies on.
        ''' </summary>
        Private _labels As New Components.XLabelCollection
        ''' <summary>
        ''' Rule under the text row; Build places it one unit below the measured text height.
        ''' </summary>
        Private _myLine As New Components.XLine

        ''' <summary>
        ''' Set by Build: 0 when the header is hidden, otherwise text height plus line width plus
        ''' 15. Page.AddHeader copies this value, so Build has to run before AddHeader for the page
        ''' to reserve the right space.
        ''' </summary>
        Public Property Height As Integer
        Public Property StartPage As Integer
        ''' <summary>
        ''' Raw templates copied from the properties by Build; SetPageNumber checks these, not the
        ''' label texts, for the "&lt;p&gt;" token.
        ''' </summary>
        Public Property Field1 As String = String.Empty
        Public Property Field2 As String = String.Empty
        Public Property Field3 As String = String.Empty

        ' should represent size on PrintDocument
        Private _width As Integer
        ''' <summary>
        ''' Origin passed to Build; every label and the rule start from here.
        ''' </summary>
        Private _left As Integer
        Private _top As Integer
        ''' <summary>
        ''' Label texts after the date tokens are replaced but before any page number. SetPageNumber
        ''' always starts from these, so repeated calls never build on an earlier number. Sized for
        ''' exactly three labels.
        ''' </summary>
        Private _baseTexts() As String = {String.Empty, String.Empty, String.Empty}

        ''' <summary>
        ''' Set by Build from the properties; Draw paints nothing while this is False.
        ''' </summary>
        Private _visible As Boolean

        ''' <summary>
        ''' Rebuilds the labels from scratch on each call, so calling it again with new properties
        ''' replaces the earlier state. Throws ArgumentNullException when myProperties is Nothing,
        ''' before any field is changed.
        ''' </summary>
        Public Sub Build(ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal myProperties As MyHeaderProperties)
            If myProperties Is Nothing Then Throw New ArgumentNullException("myProperties")
            Dim height1, i As Integer
            _width = width
            _top = top
            _left = left

            ' Templates are copied even when the header is hidden, so SetPageNumber still sees
            ' them.
            StartPage = myProperties.StartPage
            Field1 = myProperties.Fields.Field1
            Field2 = myProperties.Fields.Field2
            Field3 = myProperties.Fields.Field3

            ' Clear out list and start from scratch
            _labels.Clear()

            ' Create fields list
            For i = 0 To 2
                ' Labels are created before the Visible check, so a hidden header still holds
                ' three labels, just without text, font or size.
                Dim newLabel As New Components.XLabel

                ' Most formats will be near
                newLabel.LineAlignment = StringAlignment.Near

                ' Set alignment
                Select Case i
                    Case 0
                        newLabel.Alignment = StringAlignment.Near
                    Case 1
                        newLabel.Alignment = StringAlignment.Center
                    Case 2
                        newLabel.Alignment = StringAlignment.Far
                End Select

                ' Add to collection
                _labels.Add(newLabel)
            Next

            ' Hidden header: Height becomes 0, so a page reserves no room for it, and the method
            ' returns before fonts, texts, sizes, the rule and _baseTexts are set.
            If myProperties.Visible = False Then
                _visible = False
                Height = 0
                Exit Sub
            Else
                _visible = True
            End If

            ' Assign fields and fonts to each label in list
            For i = 0 To _labels.Count - 1
                ' Label i takes Field(i+1), so index 0 is the left field, 1 the centre and 2 the
                ' right.
                Dim theLabel As Components.XLabel = _labels(i)
                theLabel.Font = myProperties.Fields.MyFont
                theLabel.Color = myProperties.Fields.MyColor

                ' Set the text
                Select Case i
                    Case 0
                        theLabel.Text = Field1
                    Case 1
                        theLabel.Text = Field2
                    Case 2
                        theLabel.Text = Field3
                End Select
            Next

            ' Date tokens are expanded here, once, at Build time: "<D>" becomes the long date and
            ' "<d>" the short date of the current culture. Neither pattern holds regex
            ' metacharacters, so each matches literally, and RegexOptions.None keeps the match
            ' case-sensitive, so the two tokens stay distinct.
            Dim sPattern As String = String.Empty
            Dim sDate As String = String.Empty

            ' <D>
            sPattern = "<D>"

            Try
                ' If formatting with the culture fails with FormatException, the default DateTime
                ' text is used instead of letting Build fail.
                sDate = Now.Date.ToString("D", CultureInfo.CurrentCulture)
            Catch ex As FormatException
                sDate = Now.Date.ToString()
            End Try

            For Each theLabel As Components.XLabel In _labels
                ' Every occurrence in every label is replaced, so a field such as "Printed <D>"
                ' ends with the long date where the token was.
                theLabel.Text = Regex.Replace(theLabel.Text, sPattern, sDate, RegexOptions.None)
            Next

            ' <d>
            sPattern = "<d>"

            Try
                sDate = Now.Date.ToString("d", CultureInfo.CurrentCulture)
            Catch ex As FormatException
                sDate = Now.Date.ToString()
            End Try

            For Each theLabel As Components.XLabel In _labels
                theLabel.Text = Regex.Replace(theLabel.Text, sPattern, sDate, RegexOptions.None)
            Next

            ' Snapshot taken after date substitution, so SetPageNumber can restore a clean
            ' template for each page.
            For i = 0 To _labels.Count - 1
                _baseTexts(i) = _labels(i).Text
            Next

            ' The row is measured only if at least one label has visible text. Whitespace-only
            ' texts count as empty, so a header whose fields are all blank reserves only the line
            ' width plus 15.
            Dim nonEmpty As Boolean
            For Each theLabel As Components.XLabel In _labels
                If theLabel.Text.Trim() <> String.Empty Then
                    nonEmpty = True
                End If
            Next

            If nonEmpty Then
                Dim theLabel As Components.XLabel = _labels(0)
                ' All labels got the same font above, so measuring a sample string in the first
                ' label's font gives the single row height used for every label.
                height1 = Utilities.GetSingleLineStringHeight("Some Text", theLabel.Font)
            Else
                height1 = 0
            End If

            ' Set sizes
            For Each theLabel As Components.XLabel In _labels
                ' All three labels get the same box spanning the full width; their Near, Center
                ' and Far alignments put the texts at left, middle and right inside it.
                theLabel.Left = _left
                theLabel.Width = _width
                theLabel.Height = height1
                theLabel.Top = _top
            Next

            ' Create line
            _myLine.Visible = myProperties.Line.Visible
            ' LineWidth is an enumeration; its numeric value is used as the pen width and is also
            ' added into Height below.
            _myLine.Width = CInt(myProperties.Line.LineWidth)
            _myLine.Color = myProperties.Line.MyColor
            _myLine.X1 = left
            _myLine.X2 = left + width
            ' The rule sits one unit below the text row and spans the same horizontal range, left
            ' to left + width, as the labels.
            _myLine.Y1 = top + height1 + 1
            _myLine.Y2 = top + height1 + 1

            ' With a text height of 16 and a line width that converts to 1, Height = 16 + 1 + 15 =
            ' 32. The line width is added even when the line is not visible.
            Height = height1 + _myLine.Width

            Height += 15
        End Sub

        ''' <summary>
        ''' Page.Draw calls this just before drawing the header, so a template "Page &lt;p&gt;"
        ''' drawn on page 7 reads "Page 7".
        ''' </summary>
        Public Sub SetPageNumber(ByVal pageNumber As Integer)
            Dim i As Integer

            ' The Contains check is ordinal and case-sensitive, so only fields holding a lowercase
            ' "<p>" qualify. The replacement itself ignores case, so a qualifying field also has
            ' any "<P>" replaced.
            Dim sPattern As String = "<p>"
            Dim sPage As String = CStr(pageNumber)
            For Each theLabel As Components.XLabel In _labels
                ' Each replacement starts again from the text stored by Build, not from the label's
                ' current text, so calling this for page 2 after page 1 gives "2" rather than
                ' leaving the label at "1". Labels whose field has no "<p>" keep the text Build
                ' gave them.
                Select Case i
                    Case 0
                        If Field1.Contains(sPattern) Then
                            theLabel.Text = Regex.Replace(_baseTexts(0), sPattern, sPage, RegexOptions.IgnoreCase)
                        End If
                    Case 1
                        If Field2.Contains(sPattern) Then
                            theLabel.Text = Regex.Replace(_baseTexts(1), sPattern, sPage, RegexOptions.IgnoreCase)
                        End If

                    Case 2
                        If Field3.Contains(sPattern) Then
                            theLabel.Text = Regex.Replace(_baseTexts(2), sPattern, sPage, RegexOptions.IgnoreCase)
                        End If
                End Select
                ' Manual counter ties each enumerated label to its field and assumes the
                ' collection enumerates in index order.
                i += 1
            Next
        End Sub

        ''' <summary>
        ''' Does nothing unless the last Build left _visible True. Labels draw first and the rule
        ''' over them, all shifted by the offsets and scaled by zoom. A Nothing graphics throws even
        ''' when the header is hidden.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If _visible Then
                For Each theLabel As Components.XLabel In _labels
                    theLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                Next
                ' draw line
                If _myLine.Visible Then
                    _myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            End If
        End Sub

    End Class

#End Region

#Region " MyFooterProperties "

    ''' <summary>
    ''' Footer settings with the same shape as MyHeaderProperties; Visible defaults to True and
    ''' StartPage to 1.
    ''' </summary>
    Public Class MyFooterProperties
        Implements ICloneable

        Private _visible As Boolean = True
        Private _startPage As Integer = 1
        Private _fields As New FooterFieldProperties
        Private _line As New FooterLineProperties

        <Browsable(True)> _
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property
        <Browsable(True)> _
        Public Property StartPage() As Integer
            Get
                Return _startPage
            End Get
            Set(ByVal Value As Integer)
                _startPage = Value
            End Set
        End Property
        Public Property Fields() As FooterFieldProperties
            Get
                Return _fields
            End Get
            Set(ByVal Value As FooterFieldProperties)
                _fields = Value
            End Set
        End Property
        Public Property Line() As FooterLineProperties
            Get
                Return _line
            End Get
            Set(ByVal Value As FooterLineProperties)
                _line = Value
            End Set
        End Property

        ''' <summary>
        ''' MemberwiseClone copies the scalar fields, then Fields and Line are cloned as well, so
        ''' edits to the copy's field or line settings do not reach the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim result As MyFooterProperties = DirectCast(MemberwiseClone(), MyFooterProperties)

            result.Fields = DirectCast(Fields.Clone(), FooterFieldProperties)
            result.Line = DirectCast(Line.Clone(), FooterLineProperties)

            Return result
        End Function

    End Class

#End Region

#Region " FooterFieldProperties "

    ''' <summary>
    ''' Default footer texts: Field2 wraps the "&lt;p&gt;" page token in dashes, and the other two
    ''' fields hold fixed text.
    ''' </summary>
    Public Class FooterFieldProperties
        Implements ICloneable

        Private _pageNumberField As Enums.PageNumberFieldEnumeration = Enums.PageNumberFieldEnumeration.Center
        Private _field1 As String = "Sample Publisher"
        Private _field2 As String = "- <p> -"
        Private _field3 As String = "Math Resource Studio"
        Private _myFont As Font
        Private _myColor As Color = Color.Black

        <Browsable(True)> _
        Public Property PageNumberField() As Enums.PageNumberFieldEnumeration
            Get
                Return _pageNumberField
            End Get
            Set(ByVal Value As Enums.PageNumberFieldEnumeration)
                _pageNumberField = Value
            End Set
        End Property
        <Browsable(True)> _
        Public Property Field1() As String
            Get
                Return _field1
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then
                    Exit Property
                End If
                ' Setter rule for each field: Nothing is ignored and the old value kept, and text
                ' longer than 100 characters is cut to its first 100, so a 150-character entry
                ' keeps characters 0 to 99.
                If Value.Length > 100 Then
                    _field1 = Value.Substring(0, 100)
                Else
                    _field1 = Value
                End If
            End Set
        End Property
        <Browsable(True)> _
        Public Property Field2() As String
            Get
                Return _field2
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then
                    Exit Property
                End If
                If Value.Length > 100 Then
                    _field2 = Value.Substring(0, 100)
                Else
                    _field2 = Value
                End If
            End Set
        End Property
        <Browsable(True)> _
        Public Property Field3() As String
            Get
                Return _field3
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then
                    Exit Property
                End If
                If Value.Length > 100 Then
                    _field3 = Value.Substring(0, 100)
                Else
                    _field3 = Value
                End If
            End Set
        End Property
        <Browsable(True)> _
        Public Property MyFont() As Font
            Get
                Return _myFont
            End Get
            Set(ByVal Value As Font)
                _myFont = Value
            End Set
        End Property
        <Browsable(True)> _
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal Value As Color)
                _myColor = Value
            End Set
        End Property

        ''' <summary>
        ''' Each instance gets its own 10-point font from Utilities at construction.
        ''' </summary>
        Public Sub New()
            MyFont = Utilities.GetFullStyleSansSerifFont(10.0F)
        End Sub

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy. Strings, colour and enum are immutable or value
        ''' types, but the Font reference is shared between the original and the clone.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Return DirectCast(Me.MemberwiseClone(), FooterFieldProperties)

        End Function

    End Class

#End Region

#Region " FooterLineProperties "

    ''' <summary>
    ''' Pen settings for a footer rule; all three fields are value types.
    ''' </summary>
    Public Class FooterLineProperties
        Implements ICloneable

        Private _visible As Boolean = True
        Private _myColor As Color = Color.Black
        Private _lineWidth As Enums.LineWidthEnumeration = Enums.LineWidthEnumeration.W1

        <Browsable(True)> _
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property
        <Browsable(True)> _
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal Value As Color)
                _myColor = Value
            End Set
        End Property
        <Browsable(True)> _
        Public Property LineWidth() As Enums.LineWidthEnumeration
            Get
                Return _lineWidth
            End Get
            Set(ByVal Value As Enums.LineWidthEnumeration)
                _lineWidth = Value
            End Set
        End Property

        ''' <summary>
        ''' A memberwise copy is enough here because every field is a value type.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Return DirectCast(Me.MemberwiseClone(), FooterLineProperties)

        End Function

    End Class

#End Region

#Region " MyHeaderProperties "

    ''' <summary>
    ''' Input to Header.Build: Visible decides whether the header takes any space, Fields supplies
    ''' texts, font and colour, and Line describes the rule beneath.
    ''' </summary>
    Public Class MyHeaderProperties
        Implements ICloneable

        Private _visible As Boolean = True
        Private _startPage As Integer = 1
        Private _fields As New HeaderFieldProperties
        Private _line As New HeaderLineProperties

        <Browsable(True)> _
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property
        <Browsable(True)> _
        Public Property StartPage() As Integer
            Get
                Return _startPage
            End Get
            Set(ByVal Value As Integer)
                _startPage = Value
            End Set
        End Property
        Public Property Fields() As HeaderFieldProperties
            Get
                Return _fields
            End Get
            Set(ByVal Value As HeaderFieldProperties)
                _fields = Value
            End Set
        End Property
        Public Property Line() As HeaderLineProperties
            Get
                Return _line
            End Get
            Set(ByVal Value As HeaderLineProperties)
                _line = Value
            End Set
        End Property

        ''' <summary>
        ''' Same copying as the footer settings: Fields and Line are cloned so the copy does not
        ''' share them with the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim result As MyHeaderProperties = DirectCast(MemberwiseClone(), MyHeaderProperties)

            result.Fields = DirectCast(Fields.Clone(), HeaderFieldProperties)
            result.Line = DirectCast(Line.Clone(), HeaderLineProperties)

            Return result
        End Function

    End Class

#End Region

#Region " HeaderFieldProperties "

    Public Class HeaderFieldProperties
        Implements ICloneable

        ''' <summary>
        ''' Defaults: a caption on the left, the short-date token in the centre (expanded by Build)
        ''' and nothing on the right.
        ''' </summary>
        Private _pageNumberField As Enums.PageNumberFieldEnumeration = Enums.PageNumberFieldEnumeration.None
        Private _field1 As String = "Name:"
        Private _field2 As String = "<d>"
        Private _field3 As String = String.Empty
        Private _myFont As Font
        Private _myColor As Color = Color.Black

        <Browsable(True)> _
        Public Property PageNumberField() As Enums.PageNumberFieldEnumeration
            Get
                Return _pageNumberField
            End Get
            Set(ByVal Value As Enums.PageNumberFieldEnumeration)
                _pageNumberField = Value
            End Set
        End Property
        <Browsable(True)> _
        Public Property Field1() As String
            Get
                Return _field1
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then
                    Exit Property
                End If
                ' Same setter rule as the footer fields: Nothing is ignored, and text longer than
                ' 100 characters is truncated to 100.
                If Value.Length > 100 Then
                    _field1 = Value.Substring(0, 100)
                Else
                    _field1 = Value
                End If
            End Set
        End Property
        <Browsable(True)> _
        Public Property Field2() As String
            Get
                Return _field2
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then
                    Exit Property
                End If
                If Value.Length > 100 Then
                    _field2 = Value.Substring(0, 100)
                Else
                    _field2 = Value
                End If
            End Set
        End Property
        <Browsable(True)> _
        Public Property Field3() As String
            Get
                Return _field3
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then
                    Exit Property
                End If
                If Value.Length > 100 Then
                    _field3 = Value.Substring(0, 100)
                Else
                    _field3 = Value
                End If
            End Set
        End Property
        <Browsable(True)> _
        Public Property MyFont() As Font
            Get
                Return _myFont
            End Get
            Set(ByVal Value As Font)
                _myFont = Value
            End Set
        End Property
        <Browsable(True)> _
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal Value As Color)
                _myColor = Value
            End Set
        End Property

        ''' <summary>
        ''' Header.Build applies this 10-point font to all three labels and measures the row height
        ''' with it.
        ''' </summary>
        Public Sub New()
            MyFont = Utilities.GetFullStyleSansSerifFont(10.0F)
        End Sub

        ''' <summary>
        ''' Shallow copy; the Font reference is shared with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Return DirectCast(Me.MemberwiseClone(), HeaderFieldProperties)

        End Function

    End Class

#End Region

#Region " HeaderLineProperties "

    ''' <summary>
    ''' Pen settings for the header rule; Header.Build converts LineWidth with CInt and adds it to
    ''' the header height.
    ''' </summary>
    Public Class HeaderLineProperties
        Implements ICloneable

        Private _visible As Boolean = True
        Private _myColor As Color = Color.Black
        Private _lineWidth As Enums.LineWidthEnumeration = Enums.LineWidthEnumeration.W1

        <Browsable(True)> _
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property
        <Browsable(True)> _
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal Value As Color)
                _myColor = Value
            End Set
        End Property
        <Browsable(True)> _
        Public Property LineWidth() As Enums.LineWidthEnumeration
            Get
                Return _lineWidth
            End Get
            Set(ByVal Value As Enums.LineWidthEnumeration)
                _lineWidth = Value
            End Set
        End Property

        Public Function Clone() As Object Implements System.ICloneable.Clone

            Return DirectCast(Me.MemberwiseClone(), HeaderLineProperties)

        End Function

    End Class

#End Region

#Region " Page "

    ''' <summary>
    ''' One printed sheet: fixed geometry from the constructor, header and footer heights captured
    ''' when they are attached, and a running vertical cursor used while section segments are laid
    ''' out.
    ''' </summary>
    Public Class Page

        ''' <summary>
        ''' Position in the owning PageCollection, kept in step by that collection.
        ''' </summary>
        Private _index As Integer
        Private _key As String = String.Empty
        Private _paperWidth As Integer
        Private _width As Integer
        Private _height As Integer
        Private _insideLeft As Integer
        Private _insideTop As Integer
        ' assigned in constructor
        Private _insideWidth As Integer
        ' assigned in constructor
        Private _insideHeight As Integer
        Private _pageNumber As Integer
        ' For paginating
        Private _headerHeight As Integer
        ' CurrentTop includes the header height
        Private _currentTop As Integer
        ''' <summary>
        ''' Height left for content between CurrentTop and the footer; shrinks as content is placed.
        ''' </summary>
        Private _spaceRemaining As Integer
        ' For paginating
        Private _footerHeight As Integer

        Private _header As Header
        Private _footer As Footer
        ''' <summary>
        ''' Drawn in collection order by Draw, after the header and footer.
        ''' </summary>
        Private _sectionSegments As New MyCollections.TCollection(Of PageSectionSegment)
        Private _currentSectionSegment As PageSectionSegment

        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal Value As Integer)
                _index = Value
            End Set
        End Property
        Public Property Key() As String
            Get
                Return _key
            End Get
            Set(ByVal Value As String)
                _key = Value
            End Set
        End Property
        Public Property PaperWidth() As Integer
            Get
                Return _paperWidth
            End Get
            Set(ByVal Value As Integer)
                _paperWidth = Value
            End Set
        End Property
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal Value As Integer)
                _width = Value
            End Set
        End Property
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal Value As Integer)
                _height = Value
            End Set
        End Property
        Public Property InsideLeft() As Integer
            Get
                Return _insideLeft
            End Get
            Set(ByVal Value As Integer)
                _insideLeft = Value
            End Set
        End Property
        Public Property InsideTop() As Integer
            Get
                Return _insideTop
            End Get
            Set(ByVal Value As Integer)
                _insideTop = Value
            End Set
        End Property
        Public Property InsideWidth() As Integer
            Get
                Return _insideWidth
            End Get
            Set(ByVal Value As Integer)
                _insideWidth = Value
            End Set
        End Property
        Public Property InsideHeight() As Integer
            Get
                Return _insideHeight
            End Get
            Set(ByVal Value As Integer)
                _insideHeight = Value
            End Set
        End Property
        Public Property PageNumber() As Integer
            Get
                Return _pageNumber
            End Get
            Set(ByVal Value As Integer)
                _pageNumber = Value
            End Set
        End Property
        ' For paginating
        Public Property HeaderHeight() As Integer
            Get
                Return _headerHeight
            End Get
            Set(ByVal Value As Integer)
                _headerHeight = Value
            End Set
        End Property
        ' CurrentTop includes the header height
        Public Property CurrentTop() As Integer
            Get
                Return _currentTop
            End Get
            Set(ByVal Value As Integer)
                _currentTop = Value
            End Set
        End Property
        Public Property SpaceRemaining() As Integer
            Get
                Return _spaceRemaining
            End Get
            Set(ByVal Value As Integer)
                _spaceRemaining = Value
            End Set
        End Property
        ' For paginating
        Public Property FooterHeight() As Integer
            Get
                Return _footerHeight
            End Get
            Set(ByVal Value As Integer)
                _footerHeight = Value
            End Set
        End Property

        Public Property Header() As Header
            Get
                Return _header
            End Get
            Set(ByVal Value As Header)
                _header = Value
            End Set
        End Property
        Public Property Footer() As Footer
            Get
                Return _footer
            End Get
            Set(ByVal Value As Footer)
                _footer = Value
            End Set
        End Property
        Public ReadOnly Property SectionSegments() As MyCollections.TCollection(Of PageSectionSegment)
            Get
                Return _sectionSegments
            End Get
        End Property
        Public Property CurrentSectionSegment() As PageSectionSegment
            Get
                Return _currentSectionSegment
            End Get
            Set(ByVal Value As PageSectionSegment)
                _currentSectionSegment = Value
            End Set
        End Property

        ''' <summary>
        ''' Width starts equal to paperWidth. HeaderHeight, FooterHeight, CurrentTop and
        ''' SpaceRemaining stay 0 until AddHeader, AddFooter and SetInitialVerticalPositioning run.
        ''' </summary>
        Public Sub New(ByVal insideWidth As Integer, ByVal insideHeight As Integer, ByVal insideLeft As Integer, ByVal insideTop As Integer, ByVal paperWidth As Integer, ByVal pageHeight As Integer, ByVal pageNumber As Integer)
            Me.PaperWidth = paperWidth
            Me.InsideWidth = insideWidth
            Me.InsideHeight = insideHeight
            Me.InsideLeft = insideLeft
            Me.InsideTop = insideTop
            Width = paperWidth
            Height = pageHeight
            Me.PageNumber = pageNumber
        End Sub

        ' not to be confused with drawing!
        Public Sub AddHeader(ByVal header As Header)
            ' Height is copied now, not read live, so the header must already be built; a later
            ' Build does not change HeaderHeight. Passing Nothing detaches the header and reserves
            ' no space.
            Me.Header = header
            If Me.Header Is Nothing Then
                HeaderHeight = 0
            Else
                HeaderHeight = Me.Header.Height
            End If
        End Sub

        ''' <summary>
        ''' As with AddHeader, the footer height is captured at this moment, and Nothing reserves no
        ''' space.
        ''' </summary>
        Public Sub AddFooter(ByVal footer As Footer)
            Me.Footer = footer
            If Me.Footer Is Nothing Then
                FooterHeight = 0
            Else
                FooterHeight = Me.Footer.Height
            End If
        End Sub

        ' Set before adding any elements
        Public Sub SetInitialVerticalPositioning()
            ' With InsideTop 50, HeaderHeight 32, InsideHeight 900 and FooterHeight 30, CurrentTop
            ' becomes 82 and SpaceRemaining 838. Calling this before AddHeader or AddFooter
            ' reserves no room for them.
            CurrentTop = InsideTop + HeaderHeight
            SpaceRemaining = InsideHeight - HeaderHeight - FooterHeight
        End Sub

        ''' <summary>
        ''' Moves the cursor down and shrinks the remaining space by the same amount, so CurrentTop
        ''' + SpaceRemaining stays constant: from 82 and 838, an increment of 100 gives 182 and 738.
        ''' </summary>
        Public Sub IncrementVerticalPositioning(ByVal increment As Integer)
            CurrentTop += increment
            SpaceRemaining -= increment
        End Sub

        ''' <summary>
        ''' Printer output uses the typographic format; screen output uses the default format with
        ''' antialiasing and a higher text contrast. Both turn off clipping and use the system
        ''' default text hint.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Decimal, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim sf As StringFormat
            If toPrinter Then
                sf = StringFormat.GenericTypographic
                sf.FormatFlags = StringFormatFlags.NoClip

                graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
                ' any other TextRenderingHint seems to blur the MathSpecialInGraphics!
            Else
                sf = StringFormat.GenericDefault
                sf.FormatFlags = StringFormatFlags.NoClip

                graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
                ' any other TextRenderingHint seems to blur the MathSpecialInGraphics!
                graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                graphics.TextContrast = 12
                ' default is 4
            End If

            Try
            If Header IsNot Nothing Then
                ' The page number is applied just before drawing, so a Header drawn for several
                ' pages shows each page's own number. Zoom is narrowed to Single for header and
                ' footer but passed as Decimal to the segments.
                Header.SetPageNumber(PageNumber)
                Header.Draw(graphics, offsetLeft, offsetTop, CSng(zoom), sf)
            End If

            If Footer IsNot Nothing Then
                Footer.ResetPageNumber(PageNumber)
                Footer.Draw(graphics, offsetLeft, offsetTop, CSng(zoom), sf)
            End If

            ' Segments paint after the header and footer, so where they overlap the segment ends
            ' up on top.
            For Each segment As PageSectionSegment In SectionSegments
                segment.Draw(graphics, offsetLeft, offsetTop, zoom, sf, drawKey, toPrinter)
            Next
            Finally
            sf.Dispose()
            End Try
        End Sub

    End Class

#End Region

#Region " PageCollection "

    ''' <summary>
    ''' Keeps each Page.Index equal to its list position: each add, insert or removal made through
    ''' these members renumbers the pages.
    ''' </summary>
    Public Class PageCollection
        Inherits ObjectModel.Collection(Of Page)

        ''' <summary>
        ''' Index is set after the base add, so Count - 1 is the new page's position; adding to a
        ''' three-page collection gives Index 2. The same page is not rejected if added twice.
        ''' </summary>
        Public Overloads Sub Add(ByVal item As Page)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            MyBase.Add(item)
            item.Index = Count - 1
        End Sub

        ''' <summary>
        ''' Removing at 1 from pages 0 to 3 shifts the old pages 2 and 3 down to indexes 1 and 2.
        ''' </summary>
        Public Sub RemoveItemAt(ByVal index As Integer)
            ' Can't overload protected RemoveItem
            MyBase.RemoveItem(index)
            ResetIndexing()
        End Sub

        Public Sub InsertBefore(ByVal index As Integer, ByVal item As Page)
            ' Can't overload protected InsertItem
            MyBase.InsertItem(index, item)
            ResetIndexing()
        End Sub

        ''' <summary>
        ''' Places item directly after index: InsertAfter(2, p) puts p at position 3 and pushes
        ''' later pages back by one.
        ''' </summary>
        Public Sub InsertAfter(ByVal index As Integer, ByVal item As Page)
            Insert(index + 1, item)
            ResetIndexing()
        End Sub

        ''' <summary>
        ''' Renumbers every page from 0, so each later page's Index moves with its new position.
        ''' </summary>
        Private Sub ResetIndexing()
            For currentIndex As Integer = 0 To Count - 1
                Items(currentIndex).Index = currentIndex
            Next
        End Sub

    End Class

#End Region

End Namespace
