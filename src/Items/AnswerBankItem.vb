' Shows one exercise's formatted solution as a single text label, prefixed by a number or a letter
' according to the Numbering setting. The constructor or Open pulls the solution text from an
' Exercise and adds the label. RefreshFormat or ChangeAnswer then rebuild the displayed text
' through SetDisplayValue. Formatting and the positioning overrides act only on the first label,
' while Draw paints every label in the collection. Each method that touches Labels(0) first checks
' that a label exists.
Imports System.Drawing.Printing

Namespace Items
    Public Class AnswerBankItem
        Inherits Item

#Region " State "

        Private _labels As New Components.XLabelCollection
        Private _formattedValue As String = String.Empty
        Private _displayValue As String = String.Empty
        ''' <summary>
        ''' Must equal one of the four strings tested in SetDisplayValue; any other value, "None"
        ''' included, gives no prefix.
        ''' </summary>
        Private _numbering As String = "Uppercase Alphabetic"
        Private _itemNumber As Integer
        Private _exerciseIndex As Integer

#End Region 'State

#Region " Public Properties "

        Public ReadOnly Property Labels() As Components.XLabelCollection
            Get
                Return _labels
            End Get
        End Property

        Public Property FormattedValue() As String
            Get
                Return _formattedValue
            End Get
            Set(ByVal value As String)
                _formattedValue = value
            End Set
        End Property

        Public Property DisplayValue() As String
            Get
                Return _displayValue
            End Get
            Set(ByVal value As String)
                _displayValue = value
            End Set
        End Property

        Public Property Numbering() As String
            Get
                Return _numbering
            End Get
            Set(ByVal value As String)
                _numbering = value
            End Set
        End Property

        Public Property ItemNumber() As Integer
            Get
                Return _itemNumber
            End Get
            Set(ByVal value As Integer)
                _itemNumber = value
            End Set
        End Property

        Public Property ExerciseIndex() As Integer
            Get
                Return _exerciseIndex
            End Get
            Set(ByVal value As Integer)
                _exerciseIndex = value
            End Set
        End Property

#End Region 'Public Properties

#Region " New "

        Public Sub New()
            ItemType = Enums.ItemTypeEnumeration.AnswerBank
        End Sub

        ''' <summary>
        ''' Requires a non-null exercise. It captures the solution text and adds the single label
        ''' that the other methods address as Labels(0). That label has no text until
        ''' SetDisplayValue runs through RefreshFormat or ChangeAnswer.
        ''' </summary>
        Public Sub New(ByVal exercise As Exercise, ByVal itemNumber As Integer)
            If exercise Is Nothing Then Throw New ArgumentNullException("exercise")

            ItemType = Enums.ItemTypeEnumeration.AnswerBank
            ExerciseIndex = exercise.Index
            Me.ItemNumber = itemNumber

            FormattedValue = exercise.AcquireFormattedSolution()

            Dim answerLabel As New Components.XLabel
            Labels.Add(answerLabel)
        End Sub

#End Region

#Region " Open "

        ''' <summary>
        ''' Refreshes the number and the solution text from the exercise and adds a label to the
        ''' collection; unlike the constructor, it leaves ExerciseIndex and ItemType as they were.
        ''' </summary>
        Public Sub Open(ByVal exercise As Exercise, ByVal itemNumber As Integer)
            If exercise Is Nothing Then Throw New ArgumentNullException("exercise")

            Me.ItemNumber = itemNumber
            FormattedValue = exercise.AcquireFormattedSolution()
            Dim answerLabel As New Components.XLabel
            Labels.Add(answerLabel)

        End Sub

#End Region 'Open

#Region " Private Methods "

        ''' <summary>
        ''' Builds DisplayValue as prefix plus FormattedValue and copies it into the first label.
        ''' Example: ItemNumber 3, Numbering "Numeric" and FormattedValue "12" give "3.  12"; with
        ''' "None" or an unrecognised value the result is just "12". The alphabetic cases take the
        ''' letter from Math.Utilities.GetLetterForNumber and change only its case, then add a
        ''' period and two spaces.
        ''' </summary>
        Private Sub SetDisplayValue()

            Dim alphaNumeric As String = String.Empty

            Select Case Numbering
                Case "None"
                    alphaNumeric = String.Empty
                Case "Numeric"
                    alphaNumeric = ItemNumber & ".  "
                Case "Uppercase Alphabetic"
                    alphaNumeric = Math.Utilities.GetLetterForNumber(Me.ItemNumber).ToUpper(Globalization.CultureInfo.CurrentCulture) & ".  "
                Case "Lowercase Alphabetic"
                    alphaNumeric = Math.Utilities.GetLetterForNumber(Me.ItemNumber).ToLower(Globalization.CultureInfo.CurrentCulture) & ".  "
            End Select

            DisplayValue = alphaNumeric & FormattedValue

            If Labels.Count > 0 Then
                Labels(0).Text = DisplayValue
            End If

        End Sub

        ''' <summary>
        ''' The text is rebuilt before the label's RefreshFormat and CalculateDimensions run, so
        ''' those calls see the current text and numbering rather than the previous ones.
        ''' </summary>
        Public Sub RefreshFormat(ByVal font As Font, ByVal color As Color, ByVal numbering As String)
            Me.Numbering = numbering
            SetDisplayValue()
            If Labels.Count > 0 Then Labels(0).RefreshFormat(font, color)
            If Labels.Count > 0 Then Labels(0).CalculateDimensions()
        End Sub

        ''' <summary>
        ''' Recolours only the first label; text and size are left unchanged.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal newColor As Color)

            If Labels.Count > 0 Then Labels(0).Color = newColor

        End Sub

        ''' <summary>
        ''' With no labels the function falls through and returns 0, the default Integer value.
        ''' </summary>
        Public Overrides Function CalculateHeight() As Integer
            If Labels.Count > 0 Then
                Return Labels(0).CalculateHeight
            End If
        End Function

#End Region 'Private Methods

#Region " Public Methods "

        ''' <summary>
        ''' Replaces the solution text and rebuilds the label text; label dimensions are
        ''' recalculated only by RefreshFormat.
        ''' </summary>
        Public Sub ChangeAnswer(ByVal newFormattedValue As String)

            FormattedValue = newFormattedValue
            SetDisplayValue()

        End Sub

#End Region 'Public Methods

#Region " Overridden Methods "

        ''' <summary>
        ''' Draws every label, not only the first; offsets, zoom and format are passed straight
        ''' through, and drawKey is not read.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
            For Each label As Components.XLabel In Labels
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Next
        End Sub

        ''' <summary>
        ''' Returns False without opening any editor.
        ''' </summary>
        Public Overrides Function Edit() As Boolean

            Return False

        End Function

        ''' <summary>
        ''' columnWidth is not used; the first label is placed at the same left as the item.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
            If Labels.Count > 0 Then Labels(0).Left = left
        End Sub

        ''' <summary>
        ''' The item and its first label move by the same amount, so they stay aligned; the two top
        ''' overrides below do the same vertically.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left = Me.Left + leftAdjustment
            If Labels.Count > 0 Then Labels(0).Left += leftAdjustment
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            If Labels.Count > 0 Then Labels(0).Top = top
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment
            If Labels.Count > 0 Then Labels(0).Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Writes nothing and returns the writer as given.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            Return writer
        End Function

        ''' <summary>
        ''' MemberwiseClone copies field references, so the copy is given the result of Labels.Clone
        ''' in place of the original collection.
        ''' </summary>
        Public Overrides Function Clone() As Object

            Dim copy As AnswerBankItem = MemberwiseClone()
            copy._labels = Labels.Clone()
            Return copy

        End Function

#End Region 'Overridden Methods

    End Class
End Namespace
