Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties.Common

Namespace DocData
    ''' <summary>
    ''' Base for every exercise set. A subclass builds its data and Items, then calls the steps
    ''' here last; this class keeps the instructions, numbering, appearance and answer bank of the
    ''' set, lays the set out on the page and saves the set-level objects.
    ''' </summary>
    Public MustInherit Class ExerciseSet
        Inherits Element

#Region " Constants "
        ''' <summary>
        ''' Gap between the exercise number and the exercise, as the instructions leave beside
        ''' their set letter.
        ''' </summary>
        Private Const NumberingSpacing As Integer = 5

        ''' <summary>
        ''' Gap between two exercises of a row, left empty at the end of each cell; "Auto" counts
        ''' it when it decides how many fit.
        ''' </summary>
        Private Const ColumnSpacing As Integer = 20

        ''' <summary>
        ''' "Auto" places no more exercises in a row than the highest fixed choice.
        ''' </summary>
        Private Const MaximumExercisesPerRow As Integer = 10

        Private Const XmlNamespace As String = "http://www.zallalor.com"
#End Region

#Region " Member Variables "
        Private _instructions As New SetInstructions
        Private _numbering As New NumberingProperties
        Private _appearance As New AppearanceProperties
        Private _answerBank As New AnswerBank
        Private _referenceList As ReferenceList
        Private _numberOfExercises As Integer = 20
        Private _exercisesPerRow As String = "Auto"
        Private _myExercisesPerRow As Integer = 1
        Private _answerLine As Boolean = True
        Private _orientation As OrientationEnumeration = OrientationEnumeration.Vertical
        Private _duplicateCount As Integer
        Private _showDuplicates As Boolean
        Private _showDuplicateWarning As Boolean = True
        Private _hasAnswerBank As Boolean
        Private _hasReferenceList As Boolean
        ''' <summary>
        ''' The widest exercise number the document will show for this set. It is kept so that
        ''' exercises created after SetMaxExerciseNumber get the same numbering width.
        ''' </summary>
        Private _maxExerciseNumber As String = String.Empty
        Private _editInstructions As String = String.Empty
        Private _editNumbering As String = String.Empty
        Private _editAppearance As String = String.Empty
        Private _editAnswerBank As String = String.Empty
#End Region

#Region " Constructor "
        Protected Sub New()
            MyBase.New()
            ' Document tells exercise sets from design elements by this value.
            Me.ElementType = ElementTypeEnumeration.ExerciseSet
        End Sub
#End Region

#Region " Set-level Objects "
        Public Property Instructions() As SetInstructions
            Get
                Return _instructions
            End Get
            Set(ByVal value As SetInstructions)
                _instructions = value
            End Set
        End Property

        Public Property Numbering() As NumberingProperties
            Get
                Return _numbering
            End Get
            Set(ByVal value As NumberingProperties)
                _numbering = value
            End Set
        End Property

        ''' <summary>
        ''' Font and colours of the exercises, and the row spacing, padding, border and background
        ''' of the whole set.
        ''' </summary>
        Public Property Appearance() As AppearanceProperties
            Get
                Return _appearance
            End Get
            Set(ByVal value As AppearanceProperties)
                _appearance = value
            End Set
        End Property

        ''' <summary>
        ''' Used only when HasAnswerBank is True.
        ''' </summary>
        Public Property AnswerBank() As AnswerBank
            Get
                Return _answerBank
            End Get
            Set(ByVal value As AnswerBank)
                _answerBank = value
            End Set
        End Property

        ''' <summary>
        ''' Shown between the instructions and the exercises when HasReferenceList is True. The
        ''' subclass builds and sizes it.
        ''' </summary>
        Public Property ReferenceList() As ReferenceList
            Get
                Return _referenceList
            End Get
            Set(ByVal value As ReferenceList)
                _referenceList = value
            End Set
        End Property

        Public Property HasAnswerBank() As Boolean
            Get
                Return _hasAnswerBank
            End Get
            Set(ByVal value As Boolean)
                _hasAnswerBank = value
            End Set
        End Property

        Public Property HasReferenceList() As Boolean
            Get
                Return _hasReferenceList
            End Get
            Set(ByVal value As Boolean)
                _hasReferenceList = value
            End Set
        End Property
#End Region

#Region " Saved Settings "
        ''' <summary>
        ''' The 1 to 100 range is applied only by the property grid validator.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)> _
        Public Property NumberOfExercises() As Integer
            Get
                Return _numberOfExercises
            End Get
            Set(ByVal value As Integer)
                _numberOfExercises = value
            End Set
        End Property

        ''' <summary>
        ''' "Auto" or a count from "1" to "10"; edited in the appearance dialog.
        ''' </summary>
        <Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterQuestionsPerRow))> _
        Public Property ExercisesPerRow() As String
            Get
                Return _exercisesPerRow
            End Get
            Set(ByVal value As String)
                _exercisesPerRow = value
            End Set
        End Property

        ''' <summary>
        ''' The number of exercises per row used by the last layout, needed to number by column.
        ''' </summary>
        Public ReadOnly Property MyExercisesPerRow() As Integer
            Get
                Return _myExercisesPerRow
            End Get
        End Property

        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property AnswerLine() As Boolean
            Get
                Return _answerLine
            End Get
            Set(ByVal value As Boolean)
                _answerLine = value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs("Vertical", "Horizontal")> _
        Public Property Orientation() As OrientationEnumeration
            Get
                Return _orientation
            End Get
            Set(ByVal value As OrientationEnumeration)
                _orientation = value
            End Set
        End Property

        ''' <summary>
        ''' Lets the user switch off the warning about duplicate exercises.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property ShowDuplicateWarning() As Boolean
            Get
                Return _showDuplicateWarning
            End Get
            Set(ByVal value As Boolean)
                _showDuplicateWarning = value
            End Set
        End Property
#End Region

#Region " Duplicates "
        ''' <summary>
        ''' The number of exercises of the last generation that could not be made unique.
        ''' </summary>
        Public Property DuplicateCount() As Integer
            Get
                Return _duplicateCount
            End Get
            Set(ByVal value As Integer)
                _duplicateCount = value
            End Set
        End Property

        ''' <summary>
        ''' Set by a generation that found duplicates; Document clears it once it has warned.
        ''' </summary>
        Public Property ShowDuplicates() As Boolean
            Get
                Return _showDuplicates
            End Get
            Set(ByVal value As Boolean)
                _showDuplicates = value
            End Set
        End Property
#End Region

#Region " Edit Button Rows "
        ' The grid binds each edit button row to a property. The value stays empty; the click is
        ' handled by Document through the row's id.

        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property EditInstructions() As String
            Get
                Return _editInstructions
            End Get
            Set(ByVal value As String)
                _editInstructions = value
            End Set
        End Property

        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property EditNumbering() As String
            Get
                Return _editNumbering
            End Get
            Set(ByVal value As String)
                _editNumbering = value
            End Set
        End Property

        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property EditAppearance() As String
            Get
                Return _editAppearance
            End Get
            Set(ByVal value As String)
                _editAppearance = value
            End Set
        End Property

        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property EditAnswerBank() As String
            Get
                Return _editAnswerBank
            End Get
            Set(ByVal value As String)
                _editAnswerBank = value
            End Set
        End Property
#End Region

#Region " Generate, Update, Open and Refresh "
        ''' <summary>
        ''' Fills the set's data with new random values. Called by the subclass's
        ''' ExerciseSetGenerate.
        ''' </summary>
        Public MustOverride Sub GenerateNewData()

        ''' <summary>
        ''' Runs after the subclass has built new Items: the answer bank gets one entry per
        ''' exercise, in random order.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            If HasAnswerBank Then
                ' A display row renumbers the items it takes, and the bank pairs its entries with
                ' the exercises by Index, so Index is reset to the place in Items first.
                For position As Integer = 0 To Items.Count - 1
                    Items(position).Index = position
                Next
                AnswerBank.Create(Items)
            End If
        End Sub

        ''' <summary>
        ''' Runs after the subclass has recalculated its exercises: the answer bank keeps its
        ''' order and takes the new answers.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            If HasAnswerBank Then
                AnswerBank.UpdateValues(Items)
            End If
        End Sub

        ''' <summary>
        ''' For the grid rows tagged ExerciseSetUpdateSecondary; a set with such rows overrides it.
        ''' </summary>
        Public Overridable Sub ExerciseSetUpdateSecondary()
            ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Runs after a load, once the subclass has rebuilt Items from the file: the answer bank
        ''' entries, read as indices only, get their answers back.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ApplyNumberingWidths()
            If HasAnswerBank Then
                AnswerBank.Open(Items)
            End If
        End Sub

        ''' <summary>
        ''' Subclasses call this first and then size their exercises, which read the numbering
        ''' width set here.
        ''' </summary>
        Public Overrides Sub Refresh()
            ApplyNumberingWidths()
            If HasAnswerBank Then
                AnswerBank.RefreshFormat()
            End If
        End Sub

        ''' <summary>
        ''' Puts the exercises in a new random order. Sets that keep data parallel to Items
        ''' override this to reorder that data too.
        ''' </summary>
        Public Overridable Sub Shuffle()
            Dim order As TCollection(Of Integer) = Math.Utilities.GetScrambledIntegers(Items.Count)
            Dim shuffled As New List(Of Item)
            For Each position As Integer In order
                shuffled.Add(Items(position))
            Next
            Items.Clear()
            For Each shuffledItem As Item In shuffled
                Items.Add(shuffledItem)
            Next
        End Sub
#End Region

#Region " Numbering and Answer Lines "
        ''' <summary>
        ''' Receives the widest number text the document will show for this set, e.g. "10.", and
        ''' reserves room for it beside every exercise.
        ''' </summary>
        Public Sub SetMaxExerciseNumber(ByVal maxExerciseNumber As String)
            _maxExerciseNumber = maxExerciseNumber
            ApplyNumberingWidths()
        End Sub

        ''' <summary>
        ''' The number is right-aligned in ExerciseNumberingWidth, and the exercise starts after
        ''' ExerciseNumberingAreaWidth.
        ''' </summary>
        Private Sub ApplyNumberingWidths()
            Dim numberWidth As Integer
            Dim areaWidth As Integer
            If Not String.IsNullOrEmpty(_maxExerciseNumber) Then
                numberWidth = Utilities.GetStringWidth(_maxExerciseNumber, Numbering.MyFont)
                areaWidth = numberWidth + NumberingSpacing
            End If
            For Each exercise As Exercise In Items
                exercise.ExerciseNumberingWidth = numberWidth
                exercise.ExerciseNumberingAreaWidth = areaWidth
            Next
        End Sub

        ''' <summary>
        ''' RefreshExerciseNumber measures the number label with the text of the previous build
        ''' (none for a new set), and Document writes this build's text only after the layout. So
        ''' the label is given the width and line height of the widest number, right-aligned, and
        ''' SetLocationLeft puts it at the start of the numbering area. In the circle style (the
        ''' widest number then ends in the three spaces Document adds for the circle) the circle
        ''' is as wide as the area and the number stays centred in it.
        ''' </summary>
        Private Sub SizeExerciseNumber(ByVal exercise As Exercise)
            Dim number As Components.XLabel = exercise.ExerciseNumber
            number.Width = exercise.ExerciseNumberingWidth
            number.Height = Utilities.GetSingleLineStringHeight(_maxExerciseNumber, Numbering.MyFont)
            If Not _maxExerciseNumber.EndsWith("   ", StringComparison.Ordinal) Then
                number.Alignment = StringAlignment.Far
            End If
        End Sub

        ''' <summary>
        ''' Shows or hides the answer lines of the existing exercises; no refresh follows.
        ''' </summary>
        Public Sub ApplySetAnswerLines(ByVal visible As Boolean)
            AnswerLine = visible
            For Each exercise As Exercise In Items
                exercise.SetAnswerLineVisibility(visible)
            Next
        End Sub

        ''' <summary>
        ''' In stacked currency exercises only the first number carries the symbol. When the
        ''' culture writes the symbol after the amount, the other numbers are moved left by its
        ''' width so that the digits line up. Returns 0 otherwise.
        ''' </summary>
        Public Function AcquireCurrencyAlignmentFactor() As Integer
            Dim format As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
            Dim trailingSymbol As String
            Select Case format.CurrencyPositivePattern
                Case 1
                    trailingSymbol = format.CurrencySymbol
                Case 3
                    trailingSymbol = " " & format.CurrencySymbol
                Case Else
                    Return 0
            End Select
            ' Only a set shown as currency has the symbol in its answers.
            For Each exercise As Exercise In Items
                If exercise.AcquireFormattedSolution().Contains(format.CurrencySymbol) Then
                    Return Utilities.GetStringWidthNoBuffer(trailingSymbol, Appearance.MyFont)
                End If
            Next
            Return 0
        End Function
#End Region

#Region " Layout "
        ''' <summary>
        ''' Lays out the instructions, the reference list, the exercises row by row and the answer
        ''' bank inside the set's padding and border. Item positions are relative to their row.
        ''' </summary>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            If column Is Nothing Then Throw New ArgumentNullException("column")

            Dim padding As PaddingProperties = Appearance.Padding
            Dim border As BorderProperties = Appearance.Border
            Dim rowLeft As Integer = padding.Left + border.LineWidth
            Dim rowWidth As Integer = column.Width - padding.Left - padding.Right - border.LineWidth * 2
            Dim row As DisplayRow

            Dim ele As New DisplayElement
            ele.DataElementIndex = Index
            ele.DataSectionIndex = column.SectionIndex
            ele.Width = column.Width
            ele.BackgroundColor = Appearance.MyBackgroundColor
            ele.Padding = padding
            ele.Border = border
            ele.OkToPrintForEvaluation = OkToPrintForEvaluation

            ' The instructions and the reference list open the first row, and the first exercises
            ' go below them in the same row: SetInstructions moves the row's CurrentTop down for
            ' that, and the page layout checks only that an element's first row fits, so the
            ' heading is never left alone at the foot of a page.
            row = New DisplayRow(rowWidth, rowLeft)
            row.SectionIndex = column.SectionIndex
            Instructions.AddToDisplayRow(row, Index, Numbering.MyFont, Numbering.MyColor)

            If HasReferenceList AndAlso ReferenceList IsNot Nothing Then
                ReferenceList.ElementIndex = Index
                ReferenceList.SectionIndex = column.SectionIndex
                ReferenceList.Width = rowWidth
                ReferenceList.SetLocationLeft(row.CurrentLeft, rowWidth)
                ReferenceList.SetLocationTop(row.CurrentTop)
                row.MyItems.Add(ReferenceList)
                row.CurrentTop += ReferenceList.Height + Appearance.RowSpacing
                row.Height += ReferenceList.Height + Appearance.RowSpacing
            End If

            ' Exercises, row by row, each in a cell of equal width. Exercises stretch their answer
            ' lines to the column width they are given, so the end of each cell stays empty as the
            ' gap before the next exercise's number.
            _myExercisesPerRow = AcquireExercisesPerRow(rowWidth)
            Dim cellWidth As Integer = rowWidth \ _myExercisesPerRow
            Dim exerciseWidth As Integer = cellWidth - ColumnSpacing
            Dim position As Integer
            While position < Items.Count
                If row Is Nothing Then
                    row = New DisplayRow(rowWidth, rowLeft)
                    row.SectionIndex = column.SectionIndex
                End If
                Dim tallest As Integer = 0
                For cell As Integer = 1 To _myExercisesPerRow
                    If position >= Items.Count Then Exit For
                    Dim exercise As Exercise = CType(Items(position), Exercise)
                    exercise.ElementIndex = Index
                    exercise.SectionIndex = column.SectionIndex
                    exercise.Width = exerciseWidth
                    exercise.Height = exercise.InnerHeight
                    SizeExerciseNumber(exercise)
                    exercise.SetLocationLeft(row.CurrentLeft, exerciseWidth)
                    exercise.SetLocationTop(row.CurrentTop)
                    row.CurrentLeft += cellWidth
                    row.MyItems.Add(exercise)
                    If exercise.Height > tallest Then tallest = exercise.Height
                    position += 1
                Next
                row.Height += tallest + Appearance.RowSpacing
                ele.Height += row.Height
                ele.Rows.Add(row)
                row = Nothing
            End While
            ' A set without exercises keeps its instructions.
            If row IsNot Nothing AndAlso row.MyItems.Count > 0 Then
                ele.Height += row.Height
                ele.Rows.Add(row)
            End If

            ' Answer bank; it adds nothing while it is hidden.
            If HasAnswerBank Then
                AnswerBank.AddToDisplayElement(ele)
            End If

            ele.Height += padding.Top + padding.Bottom + border.LineWidth * 2
            column.Height += ele.Height
            column.Elements.Add(ele)
        End Sub

        ''' <summary>
        ''' "Auto" fits as many of the widest exercise as the row width allows, from 1 to 10. Any
        ''' other value is the count itself, at least 1.
        ''' </summary>
        Private Function AcquireExercisesPerRow(ByVal rowWidth As Integer) As Integer
            Dim perRow As Integer
            If Integer.TryParse(ExercisesPerRow, perRow) Then
                Return System.Math.Max(perRow, 1)
            End If
            Dim widest As Integer
            For Each exercise As Exercise In Items
                If exercise.OuterWidth > widest Then widest = exercise.OuterWidth
            Next
            perRow = rowWidth \ (widest + ColumnSpacing)
            Return System.Math.Min(System.Math.Max(perRow, 1), MaximumExercisesPerRow)
        End Function
#End Region

#Region " Fonts and Colours "
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As Font)
            ' Only the fonts are set; Document refreshes every element afterwards.
            If newFont Is Nothing Then Return
            If applyChangeTo.Exercises Then Appearance.MyFont = newFont
            If applyChangeTo.Numbering Then Numbering.MyFont = newFont
            If applyChangeTo.Instructions Then Instructions.MyFont = newFont
            If applyChangeTo.AnswerBanks Then AnswerBank.MyFont = newFont
        End Sub

        ''' <summary>
        ''' No element refresh follows a colour change, so the colour is also given to the
        ''' existing exercises, numbers and answer bank entries.
        ''' </summary>
        Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As Color)
            If newColor = Nothing Then Return
            If applyChangeTo.Exercises Then
                Appearance.MyColor = newColor
                For Each exercise As Exercise In Items
                    exercise.ApplyFontColorChange(newColor)
                Next
                If ReferenceList IsNot Nothing Then ReferenceList.ApplyFontColorChange(newColor)
            End If
            If applyChangeTo.Numbering Then
                Numbering.MyColor = newColor
                For Each exercise As Exercise In Items
                    exercise.ExerciseNumber.Color = newColor
                Next
            End If
            If applyChangeTo.Instructions Then
                ' The instruction lines are rebuilt from this colour on the next layout.
                Instructions.MyColor = newColor
            End If
            If applyChangeTo.AnswerBanks Then
                AnswerBank.MyColor = newColor
                AnswerBank.ApplyFontColorChange(newColor)
            End If
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal newColor As Color)
            Appearance.MyKeyColor = newColor
            For Each exercise As Exercise In Items
                exercise.ApplyKeyColorChange(newColor)
            Next
        End Sub
#End Region

#Region " Editing "
        ''' <summary>
        ''' Document opens the instructions, numbering, appearance and answer bank dialogs itself,
        ''' so a set without its own editors has nothing to edit here.
        ''' </summary>
        Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
            Return False
        End Function
#End Region

#Region " Property Grid "
        ''' <summary>
        ''' Starts the grid with the General category and the rows every set shares. The subclass
        ''' appends its own rows under the category returned.
        ''' </summary>
        Public Function GetInitialProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim category As PropertyEnumerator = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "General")
            category.Property.Tag = PropertyTagEnumeration.Category

            Dim propEnum As PropertyEnumerator
            propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.UpDownButton1, "Number of Exercises", Me, "NumberOfExercises", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Sets the number of exercises in the set. Valid values: 1 to 100"

            Return category
        End Function

        ''' <summary>
        ''' Ends the grid with the Format category: the buttons that open the instructions,
        ''' numbering, appearance and answer bank dialogs, and the duplicate warning switch.
        ''' </summary>
        Public Sub GetFinalProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim category As PropertyEnumerator = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "Format")
            category.Property.Tag = PropertyTagEnumeration.Category

            Dim propEnum As PropertyEnumerator
            propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.ButtonEditInstructions, "Edit Instructions", Me, "EditInstructions", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Sets the instruction text, its font, color and spacing."

            propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.ButtonEditNumbering, "Edit Numbering", Me, "EditNumbering", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Sets the font, color and direction of the exercise numbers."

            propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.ButtonEditAppearance, "Edit Appearance", Me, "EditAppearance", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Sets the exercise font and colors, the exercises per row, the row spacing, padding, border and background."

            If HasAnswerBank Then
                propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.ButtonEditAnswerBank, "Edit Answer Bank", Me, "EditAnswerBank", "")
                propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
                propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
                propEnum.Property.Comment = "Shows or hides the answer bank and sets its format."
            End If

            propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.CheckBox, "Duplicate Warning", Me, "ShowDuplicateWarning", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Determines whether a warning is shown when the set could not avoid duplicate exercises."
        End Sub
#End Region

#Region " XML "
        ''' <summary>
        ''' Writes the instructions, numbering, appearance (with its border and padding) and the
        ''' answer bank. The subclass writes its own General first and closes the element. The
        ''' readers take the first element of each name, so the appearance's Border and Padding
        ''' must come before the answer bank's.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = WriteSetObjects(writer)
            Return MyBase.WriteElement(writer)
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            ReadSetObjects(iterator)
            MyBase.ReadElement(iterator)
        End Sub

        ''' <summary>
        ''' The same objects as WriteElement. ReadOptions keeps the answer bank settings only.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = WriteSetObjects(writer)
            Return MyBase.WriteOptions(writer)
        End Function

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            ReadSetObjects(iterator)
            ' Saved defaults carry no exercises, so the saved answer bank entries are dropped.
            AnswerBank.Items.Clear()
            MyBase.ReadOptions(iterator)
        End Sub

        Private Function WriteSetObjects(ByVal writer As XmlTextWriter) As XmlTextWriter
            writer = Instructions.WriteProperties(writer)
            writer = Numbering.WriteProperties(writer)
            writer = Appearance.WriteProperties(writer)
            If HasAnswerBank Then
                writer = AnswerBank.WriteObject(writer)
            End If
            Return writer
        End Function

        Private Sub ReadSetObjects(ByVal iterator As XPathNodeIterator)
            Instructions.ReadProperties(iterator)
            Numbering.ReadProperties(iterator)
            Appearance.ReadProperties(iterator)
            ' AnswerBank.ReadObject needs the element to be there.
            If iterator.Current.SelectDescendants("AnswerBank", XmlNamespace, False).Count > 0 Then
                AnswerBank.ReadObject(iterator)
            End If
        End Sub
#End Region

#Region " Clone "
        ''' <summary>
        ''' Gives the copy its own set-level objects, then lets Element copy the Items. The
        ''' subclass passes in its MemberwiseClone.
        ''' </summary>
        Public Overloads Function Clone(ByVal clonedExerciseSet As ExerciseSet) As ExerciseSet
            If clonedExerciseSet Is Nothing Then Throw New ArgumentNullException("clonedExerciseSet")

            clonedExerciseSet._instructions = CType(Instructions.Clone(), SetInstructions)
            clonedExerciseSet._numbering = CType(Numbering.Clone(), NumberingProperties)

            ' AppearanceProperties and AnswerBank clones share Padding and Border with the
            ' original, so those are copied as well.
            Dim appearanceCopy As AppearanceProperties = CType(Appearance.Clone(), AppearanceProperties)
            appearanceCopy.Padding = CType(Appearance.Padding.Clone(), PaddingProperties)
            appearanceCopy.Border = CType(Appearance.Border.Clone(), BorderProperties)
            clonedExerciseSet._appearance = appearanceCopy

            Dim answerBankCopy As AnswerBank = CType(AnswerBank.Clone(), AnswerBank)
            answerBankCopy.Padding = CType(AnswerBank.Padding.Clone(), PaddingProperties)
            answerBankCopy.Border = CType(AnswerBank.Border.Clone(), BorderProperties)
            clonedExerciseSet._answerBank = answerBankCopy

            If ReferenceList IsNot Nothing Then
                clonedExerciseSet._referenceList = CType(ReferenceList.Clone(), ReferenceList)
            End If

            Return DirectCast(MyBase.Clone(clonedExerciseSet), ExerciseSet)
        End Function
#End Region

    End Class
End Namespace
