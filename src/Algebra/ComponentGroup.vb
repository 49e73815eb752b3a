' Lays out and draws one group of algebra display components, split into a plain run, a numerator
' run and a denominator run with a fraction line between them. Callers fill the three collections,
' then call Refresh so every component gets a font and measures itself. CalculateWidth and
' CalculateHeight then cache run widths and a row height, and SetLocationLeft and SetLocationTop
' read those caches to place the components and the line, so that order matters.
' AdjustLocationLeft and AdjustLocationTop shift a group that is already placed, and Draw paints
' it.
Option Strict On

Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Algebra

    Public Class ComponentGroup
        Implements ICloneable

#Region "Member Variables"

        ''' <summary>
        ''' Row height kept by CalculateHeight for SetLocationTop; it comes from the last non-empty
        ''' run checked, in the order plain, numerator, denominator.
        ''' </summary>
        Private _componentHeight As Integer
        ''' <summary>
        ''' Run widths cached by CalculateWidth, symbol and exponent padding included;
        ''' SetLocationLeft reads the numerator and denominator widths to centre those runs.
        ''' </summary>
        Private _nonFractionalWidth As Integer
        Private _numeratorWidth As Integer
        Private _denominatorWidth As Integer
        ''' <summary>
        ''' Fraction bar: SetLocationLeft sets its X ends, SetLocationTop sets its Y, and its Width
        ''' is added to the denominator's height and top as a gap below the bar.
        ''' </summary>
        Private _fractionLine As XLine

        ''' <summary>
        ''' The properties hand out these same instances, so callers add components to the runs
        ''' directly.
        ''' </summary>
        Private _nonFractionalComponents As TCollection(Of DisplayComponent)
        Private _numeratorComponents As TCollection(Of DisplayComponent)
        Private _denominatorComponents As TCollection(Of DisplayComponent)

        ''' <summary>
        ''' Group bounds: CalculateWidth and CalculateHeight write Width and Height, and the
        ''' SetLocation and AdjustLocation methods write Left and Top.
        ''' </summary>
        Private _left As Integer
        Private _width As Integer
        Private _height As Integer
        Private _top As Integer

#End Region

#Region "Constructors"

        Public Sub New()
            _fractionLine = New XLine
            _nonFractionalComponents = New TCollection(Of DisplayComponent)
            _numeratorComponents = New TCollection(Of DisplayComponent)
            _denominatorComponents = New TCollection(Of DisplayComponent)
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property NonFractionalComponents() As TCollection(Of DisplayComponent)
            Get
                Return _nonFractionalComponents
            End Get
        End Property

        Public ReadOnly Property NumeratorComponents() As TCollection(Of DisplayComponent)
            Get
                Return _numeratorComponents
            End Get
        End Property

        Public ReadOnly Property DenominatorComponents() As TCollection(Of DisplayComponent)
            Get
                Return _denominatorComponents
            End Get
        End Property

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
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

#End Region

#Region "Public Subroutines"

        ''' <summary>
        ''' Gives each component in all three runs the font and colour and lets it remeasure itself.
        ''' Components typed as exponents get a font at 0.6 of the size, so 20 pt becomes 12 pt.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color)

            Dim component As DisplayComponent
            Dim exponentFontSize As Single
            Dim exponentFont As Font

            exponentFontSize = CType(font.Size * 0.6, Single)
            exponentFont = Utilities.GetFontWithSafeStyle(font.Name, exponentFontSize, font.Style)

            For Each component In Me.NonFractionalComponents
                If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    component.Refresh(exponentFont, color)
                Else
                    component.Refresh(font, color)
                End If
            Next

            For Each component In Me.NumeratorComponents
                If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    component.Refresh(exponentFont, color)
                Else
                    component.Refresh(font, color)
                End If
            Next

            For Each component In Me.DenominatorComponents
                If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    component.Refresh(exponentFont, color)
                Else
                    component.Refresh(font, color)
                End If
            Next

            exponentFont.Dispose()

        End Sub

        ''' <summary>
        ''' Returns the widest of the three runs, not their sum, because the runs share one
        ''' horizontal span; plain 0, numerator 40 and denominator 25 give 40. The three widths are
        ''' cached for SetLocationLeft, so call this after Refresh and before placing.
        ''' </summary>
        Public Function CalculateWidth() As Integer

            _nonFractionalWidth = AcquireWidth(Me.NonFractionalComponents)
            _numeratorWidth = AcquireWidth(Me.NumeratorComponents)
            _denominatorWidth = AcquireWidth(Me.DenominatorComponents)

            Dim groupWidth As Integer = _denominatorWidth
            If _numeratorWidth > groupWidth Then
                groupWidth = _numeratorWidth
            End If
            If _nonFractionalWidth > groupWidth Then
                groupWidth = _nonFractionalWidth
            End If

            Me.Width = groupWidth
            Return groupWidth

        End Function

        ''' <summary>
        ''' Sums component widths with the same padding SetComponentsLocationLeft uses: 8 extra for
        ''' a symbol, 2 for an exponent. Widths 10 plain, 6 symbol and 5 exponent give 10 + 14 + 7 =
        ''' 31; an empty run gives 0.
        ''' </summary>
        Private Shared Function AcquireWidth(ByVal components As TCollection(Of DisplayComponent)) As Integer
            Dim component As DisplayComponent
            Dim width As Integer
            For Each component In components
                If component.Symbol Then
                    width += component.Width + 8
                ElseIf component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    width += component.Width + 2
                Else
                    width += component.Width
                End If
            Next
            Return width
        End Function

        ''' <summary>
        ''' Only the first component of each run is measured, so every component in a run is taken
        ''' to share its height, and an empty run counts as 0. The result is the larger of numerator
        ''' plus denominator and the plain run: numerator 20 and denominator 20 with a bar width of
        ''' 2 give 20 + 22 = 42.
        ''' </summary>
        Public Function CalculateHeight() As Integer

            'calculate nonfractional height
            'calculate numerator height
            'calculate denominator height
            'return max fraction height

            Dim denominatorHeight, numeratorHeight, nonFractionalHeight, height As Integer

            If Me.NonFractionalComponents.Count > 0 Then
                nonFractionalHeight = Me.NonFractionalComponents(0).Height
                _componentHeight = nonFractionalHeight
            End If

            If Me.NumeratorComponents.Count > 0 Then
                numeratorHeight = Me.NumeratorComponents(0).Height
                _componentHeight = numeratorHeight
            End If

            If Me.DenominatorComponents.Count > 0 Then
                ' The bar width is added so the denominator's height covers the gap under the bar.
                denominatorHeight = Me.DenominatorComponents(0).Height + _fractionLine.Width
                _componentHeight = denominatorHeight
            End If

            If numeratorHeight + denominatorHeight > nonFractionalHeight Then
                height = numeratorHeight + denominatorHeight
            Else
                height = nonFractionalHeight
            End If

            Me.Height = height
            Return height

        End Function

        ''' <summary>
        ''' Sets the plain run from left and centres numerator and denominator within the cached
        ''' Width, using integer division. With left 100, Width 40, numerator 40 and denominator 25,
        ''' the numerator starts at 100 and the denominator at 100 + 20 - 12 = 108. CalculateWidth
        ''' must run first.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)

            Me.Left = left

            SetComponentsLocationLeft(left, Me.NonFractionalComponents)

            Dim numeratorLeft, denomonatorLeft As Integer
            numeratorLeft = left + Me.Width \ 2 - _numeratorWidth \ 2
            denomonatorLeft = left + Me.Width \ 2 - _denominatorWidth \ 2

            SetComponentsLocationLeft(numeratorLeft, Me.NumeratorComponents)
            SetComponentsLocationLeft(denomonatorLeft, Me.DenominatorComponents)

            _fractionLine.X1 = left
            ' The bar runs 3 past the group's right edge, so left 100 with Width 40 gives 100 to
            ' 143.
            _fractionLine.X2 = left + Me.Width + 3

        End Sub

        ''' <summary>
        ''' Places components left to right from left: a symbol gets 4 on each side, and an exponent
        ''' starts 2 right of the cursor. Starting at 100, widths 10 plain, 6 symbol and 5 exponent
        ''' land at 100, 114 and 126 and end at 131, which matches AcquireWidth's 31.
        ''' </summary>
        Private Shared Sub SetComponentsLocationLeft(ByVal left As Integer, ByVal components As TCollection(Of DisplayComponent))
            Dim component As DisplayComponent
            Dim currentLeft As Integer = left
            For Each component In components
                If component.Symbol Then
                    currentLeft += 4
                    component.Left = currentLeft
                    currentLeft += 4
                Else
                    If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                        currentLeft += 2
                        component.Left = currentLeft
                    Else
                        component.Left = currentLeft
                    End If
                End If
                currentLeft += component.Width
            Next
        End Sub

        ''' <summary>
        ''' Puts plain components at top and centres the fraction on it, reading _componentHeight,
        ''' so CalculateHeight must run first. With top 50 and row height 22, numerators start at 50
        ''' + 11 - 22 = 39 and the bar sits at 61. Integer division means an odd height such as 21
        ''' puts numerators 11 above top.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)

            Me.Top = top

            Dim numeratorTop, denominatorTop As Integer

            numeratorTop = top + _componentHeight \ 2 - _componentHeight
            denominatorTop = top + _componentHeight \ 2

            For Each component As DisplayComponent In Me.NonFractionalComponents
                component.Top = top
            Next
            For Each numerator As DisplayComponent In Me.NumeratorComponents
                numerator.Top = numeratorTop
            Next
            For Each denominator As DisplayComponent In Me.DenominatorComponents
                ' Denominators sit below the bar by its width, matching the height CalculateHeight
                ' added for it.
                denominator.Top = denominatorTop + _fractionLine.Width
            Next

            _fractionLine.Y1 = denominatorTop
            _fractionLine.Y2 = denominatorTop

        End Sub

        ''' <summary>
        ''' Shifts the group, every component and the bar by the same amount without remeasuring, so
        ''' their relative layout is kept.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

            Me.Left += leftAdjustment

            For Each numerator As DisplayComponent In Me.NumeratorComponents
                numerator.Left += leftAdjustment
            Next
            For Each denominator As DisplayComponent In Me.DenominatorComponents
                denominator.Left += leftAdjustment
            Next
            For Each component As DisplayComponent In Me.NonFractionalComponents
                component.Left += leftAdjustment
            Next

            _fractionLine.X1 += leftAdjustment
            _fractionLine.X2 += leftAdjustment

        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft; the bar's Y ends move with the components.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

            Me.Top += topAdjustment

            For Each numerator As DisplayComponent In Me.NumeratorComponents
                numerator.Top += topAdjustment
            Next
            For Each denominator As DisplayComponent In Me.DenominatorComponents
                denominator.Top += topAdjustment
            Next
            For Each component As DisplayComponent In Me.NonFractionalComponents
                component.Top += topAdjustment
            Next
            _fractionLine.Y1 += topAdjustment
            _fractionLine.Y2 += topAdjustment

        End Sub

        ''' <summary>
        ''' Recolours without remeasuring, since colour does not change sizes; the bar follows the
        ''' text colour.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each numerator As DisplayComponent In Me.NumeratorComponents
                numerator.Color = color
            Next
            For Each denominator As DisplayComponent In Me.DenominatorComponents
                denominator.Color = color
            Next
            For Each component As DisplayComponent In Me.NonFractionalComponents
                component.Color = color
            Next
            _fractionLine.Color = color
        End Sub

        ''' <summary>
        ''' Draws numerators, then denominators, then the plain run, passing offsets, zoom and
        ''' format through unchanged. Throws ArgumentNullException for a null graphics.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat)

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            For Each numerator As DisplayComponent In Me.NumeratorComponents
                numerator.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Next
            For Each denominator As DisplayComponent In Me.DenominatorComponents
                denominator.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Next
            For Each component As DisplayComponent In Me.NonFractionalComponents
                component.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Next

            ' The bar is drawn only when a denominator exists, though SetLocation and
            ' AdjustLocation give it coordinates for every group.
            If Me.DenominatorComponents.Count > 0 Then
                _fractionLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If

        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the bounds and cached widths. The three collection fields and the
        ''' bar are then replaced with their own clones, so the copy does not share those objects
        ''' with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            'Get copy of the group
            Dim cGroup As ComponentGroup = CType(Me.MemberwiseClone(), ComponentGroup)

            'Now Add the Components
            cGroup._nonFractionalComponents = DirectCast(Me.NonFractionalComponents.Clone, TCollection(Of DisplayComponent))
            cGroup._numeratorComponents = DirectCast(Me.NumeratorComponents.Clone, TCollection(Of DisplayComponent))
            cGroup._denominatorComponents = DirectCast(Me.DenominatorComponents.Clone, TCollection(Of DisplayComponent))
            cGroup._fractionLine = DirectCast(Me._fractionLine.Clone, XLine)

            Return cGroup

        End Function

#End Region


    End Class

End Namespace
