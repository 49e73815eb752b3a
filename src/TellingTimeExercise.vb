' Renders one telling-time exercise as an analog clock stacked above a digital clock, both showing
' the hour and minutes held in a TellingTimeValueSet. CreateStructure builds the two clocks from
' the value set. RefreshStructureFormat then styles them and marks one of them Active according to
' the conversion. CalculateDimensions and the SetLocation methods lay them out with a 6-unit gap
' between them. Edit writes a new hour and minutes into the value set and pushes them to both
' clocks. The clocks must exist before any styling, layout, drawing or editing call reaches them.
Option Explicit On
Option Strict On

Imports System 
Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math

Public Class TellingTimeExercise
    Inherits Exercise

#Region " Properties "

    Private _analogClock As AnalogClock
    ''' <summary>The analog clock.</summary>
    Public Property AnalogClock() As AnalogClock
        Get
            Return _analogClock
        End Get
        Set(ByVal value As AnalogClock)
            _analogClock = value
        End Set
    End Property

    Private _digitalClock As DigitalClock
    ''' <summary>The digital clock.</summary>
    Public Property DigitalClock() As DigitalClock
        Get
            Return _digitalClock
        End Get
        Set(ByVal value As DigitalClock)
            _digitalClock = value
        End Set
    End Property

    ''' <summary>
    ''' Starts with a new value set so that a default-constructed exercise can still build its
    ''' clocks in CreateStructure.
    ''' </summary>
    Private _valueSet As New TellingTimeValueSet
    ''' <summary>The value set of the exercise.</summary>
    Friend Property ValueSet() As TellingTimeValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As TellingTimeValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>Creates an empty Telling Time exercise.</summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>Creates a Telling Time exercise with a given value set.</summary>
    ''' <param name="valueSet">The value set of the exercise.</param>
    Public Sub New(ByVal valueSet As TellingTimeValueSet)
        MyBase.New()
        ' Keeps a reference to the caller's value set, not a copy, so hour and minute changes made
        ' by Edit are seen by anything else holding that object.
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region "Public"

    ''' <summary>Initializes the structure.</summary>
    Public Overrides Sub CreateStructure()
        ' Replaces any earlier clocks; both constructors take minutes before the hour. The new
        ' clocks are styled only when RefreshStructureFormat runs after this call.
        AnalogClock = New AnalogClock(ValueSet.Minutes, ValueSet.Hour)
        DigitalClock = New DigitalClock(ValueSet.Minutes, ValueSet.Hour)
    End Sub

    ''' <summary>Refreshes the structure based on the given font.</summary>
    ''' <param name="font">The font to apply.</param>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' A missing font falls back to a 12-point sans-serif font, so both clocks always receive
        ' one.
        If font Is Nothing Then
            font = Utilities.GetFullStyleSansSerifFont(12)
        End If

        ' Exactly one clock ends up Active: the digital clock for DigitalToAnalog, and the analog
        ' clock for any other conversion value. Draw reads this flag to decide which clock may
        ' show its key.
        If ValueSet.Conversion = TellingTimeConversionEnumeration.DigitalToAnalog Then
            AnalogClock.Active = False
            DigitalClock.Active = True
        Else
            AnalogClock.Active = True
            DigitalClock.Active = False
        End If

        AnalogClock.Font = font
        AnalogClock.Color = color
        AnalogClock.KeyColor = keyColor
        ' The clock face applies only to the analog clock, and the 24-hour format only to the
        ' digital one; the clock type goes to both.
        AnalogClock.ClockType = ValueSet.ClockType
        AnalogClock.ClockFace = ValueSet.ClockFace
        AnalogClock.Refresh()

        DigitalClock.Font = font
        DigitalClock.Color = color
        DigitalClock.KeyColor = keyColor
        DigitalClock.ClockType = ValueSet.ClockType
        DigitalClock.Format24Hour = ValueSet.Format24Hour
        DigitalClock.Refresh()
    End Sub

    ''' <summary>Sets the width and height of the structure.</summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        ' Only the analog diameter counts toward the width. The outer width adds the numbering
        ' strip, so a diameter of 140 with a 30-wide strip gives 170.
        Dim width As Integer
        width += AnalogClock.Diameter

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        ' Stacks the analog clock, a 6-unit gap and the digital clock; for example, diameter 140
        ' and digital height 30 give 176. SetLocationTop uses the same gap.
        InnerHeight = AnalogClock.Diameter + 6 + DigitalClock.Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Both clocks share one left edge, shifted right past the exercise numbering area.
        AnalogClock.Left = left + ExerciseNumberingAreaWidth
        DigitalClock.Left = left + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        AnalogClock.Top = top
        ' Places the digital clock under the analog clock with the same 6-unit gap used in
        ' CalculateInnerHeight; with top 100 and diameter 140 it lands at 246.
        DigitalClock.Top = top + AnalogClock.Diameter + 6
    End Sub

#End Region

#Region "Overrides"

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        AnalogClock.KeyColor = keyColor
        DigitalClock.KeyColor = keyColor
    End Sub

    ''' <summary>
    ''' Shows the editor prefilled with the current hour and minutes. Only when the dialog returns
    ''' OK and the hour box is non-empty are both boxes parsed with CInt, stored in the value set
    ''' and pushed to both clocks, returning True. Otherwise the function falls through and returns
    ''' False, the Boolean default, and Using disposes the form on every path.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using form As New TellingTimeEditor()
        form.GroupBox1.Text = ExerciseNumber.Text
        form.TextBox1.Text = CStr(ValueSet.Hour)
        form.TextBox2.Text = CStr(ValueSet.Minutes)

        Dim dr As DialogResult = form.ShowDialog()
        If dr = DialogResult.OK Then
            If Not form.TextBox1.Text = String.Empty Then
                ValueSet.Hour = CInt(form.TextBox1.Text)
                ValueSet.Minutes = CInt(form.TextBox2.Text)

                AnalogClock.Update(ValueSet.Minutes, ValueSet.Hour)
                DigitalClock.Update(ValueSet.Minutes, ValueSet.Hour)

                Return True
            End If
        End If
        End Using
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        AnalogClock.Color = newColor
        DigitalClock.Color = newColor
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Moves the clocks by the same amount as the base position so that they stay aligned with
        ' the numbering.
        AnalogClock.Left += leftAdjustment
        DigitalClock.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        AnalogClock.Top += topAdjustment
        DigitalClock.Top += topAdjustment
    End Sub

    ''' <summary>Creates a copy of this instance of the Telling Time 
    ''' Exercise object.</summary>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves the copy sharing the original's value set, clocks and number
        ' label, so each of these is replaced by its own clone; without this, editing the copy
        ' would change the original.
        Dim clonedExercise As TellingTimeExercise = CType(MyBase.MemberwiseClone(), TellingTimeExercise)

        clonedExercise.ValueSet = CType(ValueSet.Clone(), TellingTimeValueSet)
        clonedExercise.AnalogClock = CType(AnalogClock.Clone(), AnalogClock)
        clonedExercise.DigitalClock = CType(DigitalClock.Clone(), DigitalClock)
        clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

        Return clonedExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        ' The Active clock never draws its key; the other clock draws it only when drawKey is
        ' True. Both clocks get the same zoom and offsets.
        If AnalogClock.Active Then
            AnalogClock.Draw(graphics, zoom, offsetLeft, offsetTop, stringFormat, False)
        Else
            AnalogClock.Draw(graphics, zoom, offsetLeft, offsetTop, stringFormat, drawKey)
        End If
        If DigitalClock.Active Then
            DigitalClock.Draw(graphics, zoom, offsetLeft, offsetTop, stringFormat, False)
        Else
            DigitalClock.Draw(graphics, zoom, offsetLeft, offsetTop, stringFormat, drawKey)
        End If
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

#Region " Dispose "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The Disposed flag stops a second dispose from repeating the work, and the base
            ' Dispose runs in Finally even if disposing the clock throws.
            If Not Disposed Then
                If disposing Then
                    AnalogClock.Dispose()
                End If
            End If

            Disposed = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
