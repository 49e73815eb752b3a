' Defines the common state and the contract for a triangle figure in a Pythagorean exercise. This
' class holds the name, drawn size, outer size, position and colour; subclasses supply value
' setup, formatting, measuring, positioning, recolouring, drawing and copying. Callers must call
' SetValues before AcquireValueForMissingSide, and CalculateDimensions before the SetLocation
' methods, because both triangle subclasses read label sizes when placing the labels.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio.Components

Namespace Geometry.Pythagorean
    Public MustInherit Class Shape
        Implements ICloneable

#Region " Member Variables "

        ''' <summary>
        ''' Each subclass constructor sets this to identify its layout.
        ''' </summary>
        Private _name As String
        ''' <summary>
        ''' Filled by CalculateDimensions; in both triangle subclasses OuterWidth equals Width and
        ''' OuterHeight equals Height.
        ''' </summary>
        Private _outerWidth As Integer
        Private _outerHeight As Integer
        ''' <summary>
        ''' The drawn size, taken from the value set in SetValues; the lengths printed on the figure
        ''' are this size times the value set's adjustment.
        ''' </summary>
        Private _width As Integer
        Private _height As Integer
        ''' <summary>
        ''' Set by SetLocationLeft and SetLocationTop, and shifted by the Adjust methods.
        ''' </summary>
        Private _left As Integer
        Private _top As Integer
        ''' <summary>
        ''' Black until SetColor replaces it.
        ''' </summary>
        Private _color As Color = Color.Black

#End Region

#Region " Properties "

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property OuterWidth() As Integer
            Get
                Return _outerWidth
            End Get
            Set(ByVal value As Integer)
                _outerWidth = value
            End Set
        End Property

        Public Property OuterHeight() As Integer
            Get
                Return _outerHeight
            End Get
            Set(ByVal value As Integer)
                _outerHeight = value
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

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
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

        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

#End Region

#Region " Public Methods "
        ''' <summary>
        ''' Computes the side values and hides the missing one; both triangle subclasses throw
        ''' ArgumentNullException when passed Nothing.
        ''' </summary>
        Public MustOverride Sub SetValues(ByVal valueSet As PythagoreanTheoremValueSet)
        ''' <summary>
        ''' Returns a copy of the hidden side's value, which has meaning only after SetValues has
        ''' run.
        ''' </summary>
        Public MustOverride Function AcquireValueForMissingSide() As XFraction
        Public MustOverride Sub SetMeasurementUnit(ByVal measurementUnit As String)
        Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        Public MustOverride Sub CalculateDimensions()
        Public MustOverride Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ''' <summary>
        ''' Subclasses deep-copy their lines and labels after MemberwiseClone, so copies move and
        ''' recolour independently.
        ''' </summary>
        Public MustOverride Function Clone() As Object Implements ICloneable.Clone
        Public MustOverride Sub SetLocationLeft(ByVal left As Integer)
        Public MustOverride Sub SetLocationTop(ByVal top As Integer)
        Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Public MustOverride Sub SetColor(ByVal color As Color)
#End Region

    End Class
End Namespace
