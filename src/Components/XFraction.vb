' Lays out and draws a mixed number from four XLabel parts and one XLine owned by each fraction: a
' whole number, a numerator over a denominator with a divider line, and an optional unit. A part
' whose text is "#" is treated as absent, so Numerator "#" means no fraction and WholeNumber "#"
' means no whole number. The calls run in order: SetValues fills the texts and Update sets fonts
' and colours. CalculateDimensions then measures, SetHorizontalLeft or SetVerticalLeft plus
' SetLocationTop place every part, and Draw renders. The Adjust methods shift a fraction that is
' already placed, and all coordinates are unzoomed, as in XLabel.
Imports System
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D

Namespace Components

Public Class XFraction
    Implements ICloneable

#Region " Field Declarations "

    ''' <summary>
    ''' The parts are created with the fraction, so they start non-null; Clone replaces them with
    ''' copies, so two fractions never share a part.
    ''' </summary>
    Private _numerator As New XLabel
    Private _denominator As New XLabel
    Private _wholeNumber As New XLabel
    Private _unit As New XLabel
    Private _dividerLine As New XLine
    ''' <summary>
    ''' Overall size, filled in by CalculateDimensions from the parts.
    ''' </summary>
    Private _width As Integer
    Private _height As Integer
    Private _top As Integer
    Private _left As Integer
    ''' <summary>
    ''' Hidden parts are skipped by Draw unless drawKey is set, in which case they appear in
    ''' KeyColor.
    ''' </summary>
    Private _hideNumerator As Boolean
    Private _hideDenominator As Boolean
    Private _color As Color
    Private _keyColor As Color
    Private _visible As Boolean = True

#End Region

#Region " Property Declarations "

    Public Property Numerator() As XLabel
        Get
            Return _numerator
        End Get
        Set(ByVal value As XLabel)
            _numerator = value
        End Set
    End Property

    Public Property Denominator() As XLabel
        Get
            Return _denominator
        End Get
        Set(ByVal value As XLabel)
            _denominator = value
        End Set
    End Property

    Public Property WholeNumber() As XLabel
        Get
            Return _wholeNumber
        End Get
        Set(ByVal value As XLabel)
            _wholeNumber = value
        End Set
    End Property

    Public Property Unit() As XLabel
        Get
            Return _unit
        End Get
        Set(ByVal value As XLabel)
            _unit = value
        End Set
    End Property

    Public Property DividerLine() As XLine
        Get
            Return _dividerLine
        End Get
        Set(ByVal value As XLine)
            _dividerLine = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Public Property HideNumerator() As Boolean
        Get
            Return _hideNumerator
        End Get
        Set(ByVal value As Boolean)
            _hideNumerator = value
        End Set
    End Property

    Public Property HideDenominator() As Boolean
        Get
            Return _hideDenominator
        End Get
        Set(ByVal value As Boolean)
            _hideDenominator = value
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Public Property KeyColor() As Color
        Get
            Return _keyColor
        End Get
        Set(ByVal value As Color)
            _keyColor = value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    ''' <summary>
    ''' A zero argument marks that part as unknown, and the numerator and denominator then get
    ''' My.Resources.SymbolNumber. The numerator and denominator are converted to text implicitly,
    ''' while the whole number goes through NumberToCurrentCultureFormat.
    ''' </summary>
    Public Sub SetValues(ByVal numerator As Decimal, ByVal denominator As Decimal, ByVal wholeNumber As Decimal)
        If numerator <> 0 Then
            Me.Numerator.Text = numerator
        Else
            Me.Numerator.Text = My.Resources.SymbolNumber
        End If

        If denominator <> 0 Then
            Me.Denominator.Text = denominator
        Else
            Me.Denominator.Text = My.Resources.SymbolNumber
        End If

        If wholeNumber <> 0 Then
            Me.WholeNumber.Text = Math.Utilities.NumberToCurrentCultureFormat(wholeNumber)
        Else
            ' With no whole number, a numerator below 1 (including zero) shows "0"; otherwise the
            ' whole number gets SymbolNumber. So numerator 0 gives whole "0", and numerator 3
            ' gives the symbol.
            If numerator < 1 Then
                Me.WholeNumber.Text = 0
            Else
                Me.WholeNumber.Text = My.Resources.SymbolNumber
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets fonts, colours and alignments only, without remeasuring widths, so CalculateDimensions
    ''' should follow. The numerator and denominator take reducedFont; the whole number and unit
    ''' take font.
    ''' </summary>
    Public Sub Update(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

        Me.Color = color
        Me.KeyColor = keyColor
        Me.Numerator.Font = reducedFont
        Me.Numerator.Color = color
        Me.Numerator.Alignment = StringAlignment.Center
        Me.Denominator.Font = reducedFont
        Me.Denominator.Color = color
        Me.Denominator.Alignment = StringAlignment.Center
        Me.WholeNumber.Font = font
        Me.WholeNumber.Color = color

        ' Reads the texts, so it must run after SetValues: with no fraction the whole number is
        ' centred, otherwise it is right-aligned toward the fraction.
        If Me.Numerator.Text = "#" Then
            Me.WholeNumber.Alignment = StringAlignment.Center
        Else
            Me.WholeNumber.Alignment = StringAlignment.Far
        End If

        Me.Unit.Font = font
        Me.Unit.Color = color
        Me.Unit.Alignment = StringAlignment.Center
        Me.DividerLine.Color = color

    End Sub

    ''' <summary>
    ''' The parts are measured first, because CalculateWidth and CalculateHeight read their Width
    ''' and Height.
    ''' </summary>
    Public Sub CalculateDimensions()

        Me.Numerator.CalculateDimensions()
        Me.Denominator.CalculateDimensions()
        Me.WholeNumber.CalculateDimensions()
        Me.Unit.CalculateDimensions()
        CalculateWidth()
        CalculateHeight()

    End Sub

    ''' <summary>
    ''' Whole width 20, numerator 12, denominator 18 and unit 15 give 20 + 18 + 15 = 53. Without a
    ''' whole number, 2 is added instead. A whole number without a fraction loses 2, and
    ''' MaxFractionWidth adds 0.
    ''' </summary>
    Private Sub CalculateWidth()

        Dim fractionWidth As Integer

        If Me.WholeNumber.Text <> "#" Then
            fractionWidth += Me.WholeNumber.Width
            If Me.Numerator.Text = "#" Then fractionWidth -= 2
        Else
            fractionWidth += 2
        End If

        fractionWidth += Me.MaxFractionWidth

        If Me.Unit.Text <> String.Empty Then fractionWidth += Me.Unit.Width

        Me.Width = fractionWidth

    End Sub

    ''' <summary>
    ''' Sums the numerator height, divider thickness and denominator height whether or not a
    ''' fraction is present; the whole number and unit do not count.
    ''' </summary>
    Private Sub CalculateHeight()

        Dim fractionHeight As Integer

        fractionHeight += Me.Numerator.Height
        fractionHeight += Me.DividerLine.Width
        fractionHeight += Me.Denominator.Height

        Me.Height = fractionHeight

    End Sub

    ''' <summary>
    ''' Aligns to shared columns for stacked fractions: the whole number's right edge sits at
    ''' wholeNumberRightAlign, and the fraction parts centre on fractionCenterAlign. The unit is not
    ''' moved here.
    ''' </summary>
    Public Sub SetVerticalLeft(ByVal wholeNumberRightAlign As Integer, ByVal fractionCenterAlign As Integer)

        Me.Left = Me.Left
        Me.WholeNumber.Left = wholeNumberRightAlign - Me.WholeNumber.Width

        If Me.Numerator.Text <> "#" Then

            'Set center starting point for numerator
            Me.Numerator.Left = fractionCenterAlign - (Me.Numerator.Width \ 2)
            Me.Denominator.Left = fractionCenterAlign - (Me.Denominator.Width \ 2)

            Dim maxWidth As Integer = Me.MaxFractionWidth
            ' The divider spans the wider fraction part less 2 at each end, so centre 100 and
            ' width 18 give 93 to 107. Integer division drops an odd unit.
            Me.DividerLine.X1 = fractionCenterAlign - (maxWidth \ 2) + 2
            Me.DividerLine.X2 = fractionCenterAlign + (maxWidth \ 2) - 2

        End If

    End Sub

    ''' <summary>
    ''' Places the parts left to right from left. With left 10 and whole width 20, currentLeft
    ''' becomes 30. With max width 18 and numerator width 12, the numerator sits at 30 + 9 − 6 = 33,
    ''' the divider runs from 32 to 46 and the unit starts at 48.
    ''' </summary>
    Public Sub SetHorizontalLeft(ByVal left As Integer)

        Me.Left = left

        Dim currentLeft As Integer = left

        If Me.WholeNumber.Text <> "#" Then
            Me.WholeNumber.Left = currentLeft
            currentLeft += Me.WholeNumber.Width
        Else
            ' Without a whole number, the fraction starts one unit in.
            currentLeft += 1
        End If

        Dim fractionWidth As Integer = Me.MaxFractionWidth

        If Me.Numerator.Text <> "#" Then

            'Set center starting point for numerator
            Me.Numerator.Left = currentLeft + (fractionWidth \ 2) - (Me.Numerator.Width \ 2)
            Me.Denominator.Left = currentLeft + (fractionWidth \ 2) - (Me.Denominator.Width \ 2)

            Dim maxWidth As Integer = Me.MaxFractionWidth
            Me.DividerLine.X1 = currentLeft + 2
            Me.DividerLine.X2 = currentLeft + maxWidth - 2

        End If

        'Left Align Unit( if there is a numerator )
        If Me.Unit.Text <> String.Empty Then
            If Me.Numerator.Text <> "#" Then
                'Set left starting point for unit
                Me.Unit.Left = Me.DividerLine.X2 + 2
            Else
                'Set center starting point for unit
                Me.Unit.Left = currentLeft
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stacks top-down: the numerator at top, the divider at its bottom, and the denominator below
    ''' the divider's thickness; the whole number and unit are centred on the divider. Top 0,
    ''' numerator height 14 and thickness 1 give a divider at 14 and a denominator at 15. A whole
    ''' number 20 high then sits at 4.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)

        Me.Top = top
        Me.Numerator.Top = top
        Me.DividerLine.Y1 = Me.Numerator.Top + Me.Numerator.Height
        Me.DividerLine.Y2 = Me.Numerator.Top + Me.Numerator.Height
        Me.Denominator.Top = Me.DividerLine.Y1 + Me.DividerLine.Width

        'Center wholeNumber on Divider Line
        Me.WholeNumber.Top = Me.DividerLine.Y1 - (Me.WholeNumber.Height \ 2)

        If Me.Unit.Text <> String.Empty Then
            Me.Unit.Top = Me.DividerLine.Y1 - (Me.Unit.Height \ 2)
        End If

    End Sub

    ''' <summary>
    ''' Returns zero when there is no fraction; on equal widths it returns the denominator's width,
    ''' which is the same value.
    ''' </summary>
    Public Function MaxFractionWidth() As Integer

        If Me.Numerator.Text <> "#" Then
            If Me.Numerator.Width > Me.Denominator.Width Then
                Return Me.Numerator.Width
            Else
                Return Me.Denominator.Width
            End If
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Moves the fraction and every part by the same amount, absent parts included.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        Me.Left += leftAdjustment
        Me.WholeNumber.Left += leftAdjustment
        Me.Numerator.Left += leftAdjustment
        Me.Denominator.Left += leftAdjustment
        Me.DividerLine.X1 += leftAdjustment
        Me.DividerLine.X2 += leftAdjustment
        Me.Unit.Left += leftAdjustment

    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Me.Top += topAdjustment
        Me.WholeNumber.Top += topAdjustment
        Me.Numerator.Top += topAdjustment
        Me.Denominator.Top += topAdjustment
        Me.DividerLine.Y1 += topAdjustment
        Me.DividerLine.Y2 += topAdjustment
        Me.Unit.Top += topAdjustment

    End Sub

    ''' <summary>
    ''' Unlike Update, this changes only the colours, not KeyColor or the fonts.
    ''' </summary>
    Public Sub SetColor(ByVal newColor As Color)

        Me.Color = newColor
        Me.WholeNumber.Color = newColor
        Me.Numerator.Color = newColor
        Me.Denominator.Color = newColor
        Me.DividerLine.Color = newColor
        Me.DividerLine.Color = newColor
        Me.Unit.Color = newColor

    End Sub

    ''' <summary>
    ''' Each call resets the drawn parts' colours, visible parts to Color and hidden ones to
    ''' KeyColor, and those colours stay on the labels. The divider is drawn whenever a fraction
    ''' exists, even with both parts hidden. Each label's own Visible flag is still honoured inside
    ''' XLabel.Draw.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

        If Visible Then

            If Me.Numerator.Text <> "#" Then

                If Me.HideNumerator = False Then
                    Me.Numerator.Color = Me.Color
                    Me.Numerator.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                Else
                    If drawKey Then
                        Me.Numerator.Color = Me.KeyColor
                        Me.Numerator.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                    End If
                End If

                If Me.HideDenominator = False Then
                    Me.Denominator.Color = Me.Color
                    Me.Denominator.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                Else
                    If drawKey Then
                        Me.Denominator.Color = Me.KeyColor
                        Me.Denominator.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                    End If
                End If

                Me.DividerLine.Draw(graphics, offsetLeft, offsetTop, zoom)

            End If

            If Me.WholeNumber.Text <> "#" Then Me.WholeNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

            If Me.Unit.Text <> String.Empty Then Me.Unit.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        End If

    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the sizes, flags and colours. Each part is then replaced by its own
    ''' clone, so moving the copy leaves the original's parts in place; fonts stay shared through
    ''' XLabel.Clone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newObject As XFraction = DirectCast(Me.MemberwiseClone, XFraction)

        newObject.WholeNumber = Me.WholeNumber.Clone
        newObject.Numerator = Me.Numerator.Clone
        newObject.Denominator = Me.Denominator.Clone
        newObject.DividerLine = Me.DividerLine.Clone
        newObject.Unit = Me.Unit.Clone

        Return newObject

    End Function

    ''' <summary>
    ''' Builds text from the parts as stored: whole 2, numerator 3, denominator 4 and unit cm give
    ''' "2 3/4 cm". A denominator of "#" or "1" keeps only the whole number, and a missing whole
    ''' number gives "3/4".
    ''' </summary>
    Public Overrides Function ToString() As String

        Try
            Dim value As String = String.Empty
            If Me.Numerator.Text = "#" Then
                value = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}", Me.WholeNumber.Text)
            Else
                If Me.Denominator.Text = "#" Or Me.Denominator.Text = CStr(1) Then
                    value = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}", Me.WholeNumber.Text)
                Else
                    If Me.WholeNumber.Text = "#" Then
                        value = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}/{1}", Me.Numerator.Text, Me.Denominator.Text)
                    Else
                        value = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0} {1}/{2}", Me.WholeNumber.Text, Me.Numerator.Text, Me.Denominator.Text)
                    End If
                End If
            End If

            If Me.Unit.Text <> String.Empty Then
                value = value & " " & Me.Unit.Text
            End If

            Return value

        Catch ex As ArgumentNullException
            ' Errors are passed to Exceptions.Handle, and an empty string is returned instead of
            ' throwing.
            Exceptions.Handle(ex)
            Return String.Empty

        Catch ex As FormatException
            Exceptions.Handle(ex)
            Return String.Empty

        End Try
    End Function

#End Region

End Class

End Namespace
