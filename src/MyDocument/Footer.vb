' Lays out and draws a page footer made of three bottom-aligned text labels (left, centre and
' right) and a horizontal rule above them. Build must run first. It copies the field templates and
' sets up the labels, substitutes dates, and works out Height and the rule's position from the
' bottom coordinate it is given. ResetPageNumber then rewrites the labels for each page from the
' stored templates. Draw renders the labels and rule only if Build marked the footer visible.
Option Strict On
Option Explicit On

Imports System.Text.RegularExpressions

Imports ZallaLor.MathResourceStudio.Components

Namespace MyDocument
Public Class Footer

    ''' <summary>
    ''' After Build this holds three labels in left, centre, right order, and Build and
    ''' ResetPageNumber both map them to Field1 to Field3 by that position.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _myLine As New XLine
    Private _top As Int32
    Private _visible As Boolean

    ''' <summary>
    ''' Covers the label height, the rule width and 10 units of padding above the rule.
    ''' </summary>
    Private _height As Int32
    Public Property Height() As Int32
        Get
            Return _height
        End Get
        Set(ByVal value As Int32)
            _height = value
        End Set
    End Property

    Private _startPage As Int32
    Public Property StartPage() As Int32
        Get
            Return _startPage
        End Get
        Set(ByVal value As Int32)
            _startPage = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the untouched template, including any page marker, so ResetPageNumber can rebuild the
    ''' label text for each page.
    ''' </summary>
    Private _field1 As String = String.Empty
    Public Property Field1() As String
        Get
            Return _field1
        End Get
        Set(ByVal value As String)
            _field1 = value
        End Set
    End Property

    Private _field2 As String = String.Empty
    Public Property Field2() As String
        Get
            Return _field2
        End Get
        Set(ByVal value As String)
            _field2 = value
        End Set
    End Property

    Private _field3 As String = String.Empty
    Public Property Field3() As String
        Get
            Return _field3
        End Get
        Set(ByVal value As String)
            _field3 = value
        End Set
    End Property

    Public Sub Build(ByVal left As Int32, _
                     ByVal bottom As Int32, _
                     ByVal width As Int32, _
                     ByVal myProperties As MyFooterProperties)

        If myProperties Is Nothing Then
            Throw New ArgumentNullException("myProperties")
        End If

        _top = bottom
        StartPage = myProperties.StartPage

        Field1 = myProperties.Fields.Field1
        Field2 = myProperties.Fields.Field2
        Field3 = myProperties.Fields.Field3

        ' The labels are recreated on every call, so repeated builds never pile up, and they exist
        ' even when the footer is hidden.
        _labels.Clear()
        For i As Int32 = 0 To 2
            Dim label1 As New XLabel
            ' Far line alignment places the text at the bottom of each label box.
            label1.LineAlignment = StringAlignment.Far
            Select Case i
                Case 0 : label1.Alignment = StringAlignment.Near
                Case 1 : label1.Alignment = StringAlignment.Center
                Case 2 : label1.Alignment = StringAlignment.Far
            End Select
            _labels.Add(label1)
        Next

        If Not myProperties.Visible Then
            _visible = False
            _top = bottom
            Return
        End If

        _visible = True
        Dim index As Int32 = 0
        For Each label As XLabel In _labels
            label.Font = myProperties.Fields.MyFont
            label.Color = myProperties.Fields.MyColor
            Select Case index
                Case 0 : label.Text = myProperties.Fields.Field1
                Case 1 : label.Text = myProperties.Fields.Field2
                Case 2 : label.Text = myProperties.Fields.Field3
            End Select
            index += 1
        Next

        For Each captionLabel As XLabel In _labels
            ' Dates are substituted here, but the page marker stays in the text until
            ' ResetPageNumber replaces it.
            captionLabel.Text = ReplaceDates(captionLabel.Text)
        Next

        ' If all three texts are blank after trimming, the label height is 0, and the footer takes
        ' up only the rule width plus padding.
        Dim hasText As Boolean
        For Each captionLabel As XLabel In _labels
            If captionLabel.Text.Trim <> String.Empty Then
                hasText = True
            End If
        Next
        Dim labelHeight As Int32
        If hasText Then
            Dim label As XLabel = _labels.Item(0)
            ' The height is measured with the first label's font, and all three labels were given
            ' that same font above.
            labelHeight = Utilities.GetSingleLineStringHeight(My.Resources.TextToEstablishStringHeight, label.Font)
        Else
            labelHeight = 0
        End If

        For Each captionLabel As XLabel In _labels
            captionLabel.Left = left
            captionLabel.Width = width
            captionLabel.Height = labelHeight
            ' Each label is placed so its bottom edge sits on the bottom coordinate.
            captionLabel.Top = bottom - captionLabel.Height
        Next

        _myLine.Visible = myProperties.Line.Visible
        _myLine.Width = CInt(myProperties.Line.LineWidth)
        _myLine.Color = myProperties.Line.MyColor

        ' For example, a label height of 14 and a rule width of 1 give Height 15, so the rule sits
        ' at bottom − 15. Height then grows to 25, while _top stays where it is.
        Height = labelHeight + _myLine.Width
        _top = bottom - Height
        _myLine.X1 = left
        _myLine.X2 = left + width
        _myLine.Y1 = _top
        _myLine.Y2 = _top
        Height += 10

    End Sub

    ''' <summary>
    ''' Page numbers are filled in from the field text with its dates. Fields without "&lt;p&gt;" keep the text
    ''' set by Build. StartPage is not added here.
    ''' </summary>
    Public Sub ResetPageNumber(ByVal pageNumber As Int32)
        Dim index As Int32
        Dim expression As String = "<p>"
        Dim replacement As String = CStr(pageNumber)
        For Each captionLabel As XLabel In _labels
            Select Case index
                ' The check for the marker is case-sensitive, so only templates with a lowercase
                ' marker are rewritten. The replacement ignores case, and the dates are taken
                ' again from the current time. For example, "Page <p>" on page 3 becomes "Page 3".
                Case 0 : If Field1.Contains(expression) Then captionLabel.Text = Regex.Replace(ReplaceDates(Field1), expression, replacement, RegexOptions.IgnoreCase)
                Case 1 : If Field2.Contains(expression) Then captionLabel.Text = Regex.Replace(ReplaceDates(Field2), expression, replacement, RegexOptions.IgnoreCase)
                Case 2 : If Field3.Contains(expression) Then captionLabel.Text = Regex.Replace(ReplaceDates(Field3), expression, replacement, RegexOptions.IgnoreCase)
            End Select
            index += 1
        Next
    End Sub

    Private Shared Function ReplaceDates(ByVal text As String) As String
        ' The long-date marker is replaced before the short-date one, and both use the current
        ' culture.
        text = Regex.Replace(text, "<D>", Now.Date.ToString("D", Globalization.CultureInfo.CurrentCulture))
        Return Regex.Replace(text, "<d>", Now.Date.ToString("d", Globalization.CultureInfo.CurrentCulture))
    End Function

    Public Sub Draw(ByVal graphics As Drawing.Graphics, _
                    ByVal offsetLeft As Int32, _
                    ByVal offsetTop As Int32, _
                    ByVal zoom As Single, _
                    ByVal stringFormat As StringFormat)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' Nothing is drawn when the footer was hidden or Build never ran, since _visible starts as
        ' False.
        If _visible Then
            For Each label As XLabel In _labels
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Next
            ' The rule is drawn after the labels, so it paints over them where they overlap.
            If _myLine.Visible Then _myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If

    End Sub

End Class
End Namespace
