' Holds the instruction line shown above a block of exercises, together with its visibility, font,
' color and spacing. Its settings are saved and read as an "Instructions" property section through
' XmlUtilities. AddToDisplayRow lays the instructions out inside a DisplayRow. It places an
' optional numbering letter first, then adds the wrapped text as line items, advancing the row's
' CurrentTop and Height as it goes. Clone copies the object and gives the copy its own label.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports System.Xml.XPath
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Components
Imports System.Drawing

Namespace DocData
    Public Class SetInstructions
        Implements ICloneable

        Private _visible As Boolean = True
        Private _text As String = "Find the sum."

        ''' <summary>
        ''' No initial value here; the constructor assigns a size-10 sans-serif font through the
        ''' MyFont setter.
        ''' </summary>
        Private _myFont As Font
        Private _myColor As Color = Color.Black
        Private _spacing As Integer = 10
        Private _label As New XLabel
        Private _numberingLetter As String = String.Empty
        Private _elementIndex As Integer
        Private _height As Integer
        Private _pageStart As Integer


#Region " Defined Elements "
        <Browsable(True), _
         PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
        Public Property Visible() As Boolean
            Get
                Return Me._visible
            End Get
            Set(ByVal Value As Boolean)
                Me._visible = Value
            End Set
        End Property

        <Browsable(True)> _
        Public Property Text() As String
            Get
                Return Me._text
            End Get
            Set(ByVal Value As String)
                ' Nothing is ignored, so the previous text stays and Text is never Nothing. Longer
                ' text is cut to 2000 characters, so a 2500-character value keeps its first 2000.
                If Value IsNot Nothing Then
                    If Value.Length > 2000 Then
                        Me._text = Value.Substring(0, 2000)

                    Else
                        Me._text = Value
                    End If
                End If
            End Set
        End Property

        <Browsable(True), PropertyLook("Name", GetType(PropertyFontNameLook))> _
        Public Property MyFont() As Font
            Get
                Return Me._myFont
            End Get
            Set(ByVal Value As Font)
                ' Nothing, or a font of size 145 or larger, is dropped without error, and the
                ' current font stays.
                If Value IsNot Nothing Then
                    If Value.Size < 145 Then
                        Me._myFont = Value
                    End If
                End If
            End Set
        End Property

        <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()> _
        Public Property MyColor() As Color
            Get
                Return Me._myColor
            End Get
            Set(ByVal Value As Color)
                Me._myColor = Value
            End Set
        End Property

        ''' <summary>
        ''' The 0 to 100 limit is enforced only by the property grid validator; the setter accepts
        ''' any integer.
        ''' </summary>
        <Browsable(True), _
         PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {0, 100})> _
        Public Property Spacing() As Integer
            Get
                Return Me._spacing
            End Get
            Set(ByVal Value As Integer)
                Me._spacing = Value
            End Set
        End Property
#End Region

#Region " Methods "
        Public Function WriteProperties(ByVal writer As XmlTextWriter) _
         As XmlTextWriter
            If writer IsNot Nothing Then
                XmlUtilities.WriteProperties(writer, Me, "Instructions")
            End If
            Return writer
        End Function

        Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "Instructions", _
                 "InstructionsProperties")
            End If
        End Sub

#End Region

#Region " Added Properties "
        Public Property Label() As XLabel
            Get
                Return Me._label
            End Get
            Set(ByVal Value As XLabel)
                Me._label = Value
            End Set
        End Property

        Public Property NumberingLetter() As String
            Get
                Return Me._numberingLetter
            End Get
            Set(ByVal Value As String)
                Me._numberingLetter = Value
            End Set
        End Property

        Public Property ElementIndex() As Integer
            Get
                Return Me._elementIndex
            End Get
            Set(ByVal Value As Integer)
                Me._elementIndex = Value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return Me._height
            End Get
            Set(ByVal Value As Integer)
                Me._height = Value
            End Set
        End Property

        Public Property PageStart() As Integer
            Get
                Return Me._pageStart
            End Get
            Set(ByVal value As Integer)
                Me._pageStart = value
            End Set
        End Property
#End Region

#Region " Public Constructors "
        Public Sub New()
            MyFont = Utilities.GetFullStyleSansSerifFont(10)
        End Sub
#End Region

#Region " Public Methods "
        ' Description:
        '   Sizes and positions a label for the Instructions and adds
        '   the label to the current DisplayRow.
        Public Sub AddToDisplayRow(ByVal displayRow As DisplayRow, _
                                   ByVal elementIndex As Integer, _
                                   ByVal numberingFont As Font, _
                                   ByVal numberingColor As Color)
            Dim lines() As String = Nothing
            Dim i As Integer
            Dim offset As Integer
            Dim lineHeight As Integer
            Dim currentText As TextLineItem
            Dim numberLabel As TextItem

            ' A missing row or hidden instructions adds nothing and leaves the row's position and
            ' height unchanged.
            If displayRow Is Nothing Then Return
            If Me.Visible = False Then Return
            ' With a numbering letter, the text is shifted right by the letter's width plus a
            ' 5-pixel gap. The letter does not add to the row height.
            If Me.NumberingLetter <> String.Empty Then
                numberLabel = New TextItem(Me.NumberingLetter, numberingFont, numberingColor)
                numberLabel.ElementIndex = elementIndex
                numberLabel.SectionIndex = displayRow.SectionIndex
                numberLabel.SetLocationLeft(displayRow.CurrentLeft, 0)
                numberLabel.SetLocationTop(displayRow.CurrentTop)
                offset = numberLabel.Width + 5
                displayRow.MyItems.Add(numberLabel)
            End If
            lineHeight = Utilities.GetFontHeight(Me.MyFont)

            ' If the text is blank, set the text to the space string value.
            If Text.Trim = String.Empty Then
                Me.Text = My.Resources.LabelSpace
            End If
            ' Wraps to 94% of the width left after the offset. For example, a 500-wide row with
            ' offset 20 wraps at 451.2, and each line item is 451 wide.
            lines = Utilities.GetTextLines(Me.Text, CSng((displayRow.Width - offset) * 0.94), Me.MyFont)
            For i = 0 To lines.Length - 2
                currentText = New TextLineItem(lines(i), Me.MyFont, Me.MyColor, _
                 CInt((displayRow.Width - offset) * 0.94), _
                 AlignmentEnumeration.Left)
                currentText.ItemType = ItemTypeEnumeration.Instructions
                currentText.ElementIndex = elementIndex
                currentText.SectionIndex = displayRow.SectionIndex
                currentText.SetLocationLeft(displayRow.CurrentLeft + offset, 0)
                currentText.SetLocationTop(displayRow.CurrentTop)
                currentText.Height = lineHeight
                displayRow.MyItems.Add(currentText)
                ' Each added line moves the row down by one font height. Spacing is then added
                ' once after the last line.
                displayRow.CurrentTop += lineHeight
                displayRow.Height += lineHeight
            Next
            displayRow.CurrentTop += Me.Spacing
            displayRow.Height += Me.Spacing
        End Sub

#End Region

#Region " ICloneable Methods "

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim instr As SetInstructions

            ' MemberwiseClone shares the Font reference between the two copies, while the label is
            ' cloned separately so the copy owns its own.
            instr = CType(Me.MemberwiseClone(), SetInstructions)
            instr.Label = CType(Me.Label.Clone, XLabel)
            Return instr

        End Function

#End Region

    End Class
End Namespace
