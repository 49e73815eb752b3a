' Builds a money-counting worksheet in which each exercise is a randomly drawn group of money
' units whose total is the answer. Denomination images for the chosen currency are loaded from jpg
' files under the application folder. When none load, built-in generic images are used instead.
' The Active flag on each image decides which denominations the generator may draw. Generation
' runs GenerateNewData, SetOptions, SetSolutions, AddMoneyImagesToMoneyUnits, CreateExercises and
' CreateStructure in that order, keeping ValueSets and Items aligned by index. Settings,
' denomination choices and value sets round-trip through XML, and SetupAfterOpen rebuilds
' exercises from restored value sets instead of drawing new ones.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace Money

    ''' <summary>
    ''' Extends ExerciseSet with a currency, a set of usable denominations and one value set per
    ''' exercise. The overrides below feed these into the base generate, update, refresh, save and
    ''' load cycle.
    ''' </summary>
    Public Class CountingMoney
        Inherits ExerciseSet

#Region " Public Fields "

        ''' <summary>
        ''' Holds one value set per exercise. CreateExercises builds Items from it in the same
        ''' order, so position n here and position n in Items describe the same exercise, and
        ''' Shuffle permutes both with one permutation.
        ''' </summary>
        Private _valueSets As New TCollection(Of CountingMoneyValueSet)
        ''' <summary>
        ''' Backing text for the "Money Units" grid row.
        ''' </summary>
        Private _selectMoneyImages As String = String.Empty
        ''' <summary>
        ''' Denominations for the current currency. Each entry carries a value, front and back
        ''' images and an Active flag. Only active entries are drawn by GenerateNewData, but every
        ''' entry is written out when saving.
        ''' </summary>
        Private _moneyImages As New TCollection(Of MoneyImage)
        ''' <summary>
        ''' Pipe-separated text that GenerateNewData hands to the random array helper. The helper's
        ''' result is read once per exercise, by exercise position.
        ''' </summary>
        Private _numberOfUnits As String = "3|4|5"
        ''' <summary>
        ''' Picks the image subfolder in LoadMoneyImages and is copied into every value set by
        ''' SetSolutions.
        ''' </summary>
        Private _currency As CountingMoneyCurrencyEnumeration = CountingMoneyCurrencyEnumeration.UnitedStates
        ''' <summary>
        ''' Copied into every value set by SetSolutions just before each solution is calculated.
        ''' </summary>
        Private _answerCents As Boolean
        ''' <summary>
        ''' Random keeps units in draw order. Ascending and Descending sort each value set by unit
        ''' value while it is drawn.
        ''' </summary>
        Private _unitOrder As CountingMoneyUnitOrderEnumeration = CountingMoneyUnitOrderEnumeration.Random
        ''' <summary>
        ''' Mapped onto each MoneyUnit by SetOptions. Mixed gives every unit its own random side.
        ''' </summary>
        Private _unitSide As CountingMoneyUnitSideEnumeration = CountingMoneyUnitSideEnumeration.Obverse
        ''' <summary>
        ''' Percent of actual size, held between 50 and 125 by the validator on MoneySize.
        ''' RefreshStructure passes it to each exercise.
        ''' </summary>
        Private _moneySize As Integer = 100
        ''' <summary>
        ''' Passed both to RefreshStructureFormat and to SetUnitLineVisibility during
        ''' RefreshStructure.
        ''' </summary>
        Private _unitLines As Boolean

#End Region

#Region " Properties "

        ''' <summary>
        ''' Has no setter. Callers change the contents, and only Clone replaces the collection
        ''' itself.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of CountingMoneyValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property SelectMoneyImages() As String
            Get
                Return _selectMoneyImages
            End Get
            Set(ByVal Value As String)
                Value = String.Empty
                _selectMoneyImages = Value
            End Set
        End Property

        ''' <summary>
        ''' Filled by LoadMoneyImages or LoadDefaultMoneyImages. ExerciseSetGenerate loads only when
        ''' this is empty. ExerciseSetUpdateSecondary, ReadElement and ReadOptions always replace
        ''' its contents, because both loaders clear it before adding.
        ''' </summary>
        Public ReadOnly Property MoneyImages() As TCollection(Of MoneyImage)
            Get
                Return _moneyImages
            End Get
        End Property

        ''' <summary>
        ''' Edited through the custom money-units editor and shown as plain text. GenerateNewData is
        ''' the only reader of this value.
        ''' </summary>
        <Browsable(True), _
        Editor(GetType(EditorMoneyUnits), GetType(System.Drawing.Design.UITypeEditor)), _
        TypeConverter(GetType(ConverterGeneric))> _
        Public Property NumberOfUnits() As String
            Get
                Return _numberOfUnits
            End Get
            Set(ByVal Value As String)
                _numberOfUnits = Value
            End Set
        End Property

        <PropertyValueDisplayedAs(New String() {"AUD", "CAD", "EUR", _
            "GBP", "NZD", "USD", "Generic", "Custom"})> _
        <Browsable(True)> _
        Public Property Currency() As CountingMoneyCurrencyEnumeration
            Get
                Return _currency
            End Get
            Set(ByVal Value As CountingMoneyCurrencyEnumeration)
                _currency = Value
            End Set
        End Property

        <PropertyValueDisplayedAs(New String() {"", ""})> _
        <Browsable(True)> _
        Public Property AnswerCents() As Boolean
            Get
                Return _answerCents
            End Get
            Set(ByVal Value As Boolean)
                _answerCents = Value
            End Set
        End Property

        <PropertyValueDisplayedAs(New String() {"Descending", _
            "Ascending", "Random"})> _
        <Browsable(True)> _
        Public Property UnitOrder() As CountingMoneyUnitOrderEnumeration
            Get
                Return _unitOrder
            End Get
            Set(ByVal Value As CountingMoneyUnitOrderEnumeration)
                _unitOrder = Value
            End Set
        End Property

        <PropertyValueDisplayedAs(New String() {"Obverse", "Reverse", "Mixed"})> _
        <Browsable(True)> _
        Public Property UnitSide() As CountingMoneyUnitSideEnumeration
            Get
                Return _unitSide
            End Get
            Set(ByVal Value As CountingMoneyUnitSideEnumeration)
                _unitSide = Value
            End Set
        End Property

        ''' <summary>
        ''' The min/max validator keeps the value between 50 and 125, the same range the grid
        ''' comment states.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 125)> _
        <Browsable(True)> _
        Public Property MoneySize() As Integer
            Get
                Return _moneySize
            End Get
            Set(ByVal Value As Integer)
                _moneySize = Value
            End Set
        End Property

        <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
        Public Property UnitLines() As Boolean
            Get
                Return _unitLines
            End Get
            Set(ByVal Value As Boolean)
                _unitLines = Value
            End Set
        End Property

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Creates and populates the property grid with ExerciseSet-level properties.
        ''' </summary>
        ''' <param name="propGrid">Reference to the property grid.</param>
        ''' <remarks></remarks>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            ' A null grid is rejected before anything is appended, so this method adds no rows in
            ' that case.
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim startProperty As PropertyEnumerator = Nothing
            Dim property1 As PropertyEnumerator = Nothing

            ' Every row below is appended under the node returned here. Rows therefore appear in
            ' the order this method adds them, ahead of whatever GetFinalProperties appends at the
            ' end.
            startProperty = GetInitialProperties(propGrid)

            'Answer Line
            property1 = propGrid.AppendProperty( _
                startProperty, _
                PropertyGrid.PropertyTypeEnumeration.MultipleValues, _
                "Answer Lines", _
                Me, _
                "AnswerLine", _
                "")
            ' This row is bound to the base AnswerLine property and is shown as a checkbox. Like
            ' MoneySize and UnitLines, it is tagged DocumentRefresh: it affects only what
            ' SetAnswerLines and RefreshStructure lay out, not the drawn values.
            property1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            property1.Property.Value.Look = New PropertyCheckboxLook
            property1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            property1.Property.Comment = "Determines whether an answer line is " & _
                "provided for each exercise."

            'Number of Units
            property1 = propGrid.AppendProperty( _
                startProperty, _
                PropertyGrid.PropertyTypeEnumeration.Text, _
                "Number of Units", _
                Me, _
                "NumberOfUnits", _
                "")
            ' NumberOfUnits is read only inside GenerateNewData, so a change needs the full
            ' generate path rather than an update.
            property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            property1.Property.Comment = "Sets the number of " & _
                    "money units in each exercise."

            'Currency
            property1 = propGrid.AppendProperty( _
                startProperty, _
                PropertyGrid.PropertyTypeEnumeration.Text, _
                "Currency", _
                Me, _
                "Currency", _
                "")
            ' The list feel shows the eight currency labels declared on the Currency property.
            ' This is the only row tagged ExerciseSetUpdateSecondary, and that override is the one
            ' that always reloads images for the newly chosen currency before drawing again.
            property1.Property.Feel = propGrid.GetRegisteredFeel("list")
            property1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdateSecondary
            property1.Property.Comment = "Sets the currency for the activity."

            'Select Money Images
            property1 = propGrid.AppendProperty( _
                startProperty, _
                PropertyGrid.PropertyTypeEnumeration.FileList, _
                "Money Units", _
                Me, _
                "SelectMoneyImages", _
                "")
            ' The edit-button feel makes this row open an editor instead of taking typed text. It
            ' is tagged for generation because the Active flags that decide the drawn
            ' denominations are consumed only by GenerateNewData.
            property1.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            property1.Property.Comment = "Selects the active money units."

            'Unit Order
            property1 = propGrid.AppendProperty( _
                startProperty, _
                PropertyGrid.PropertyTypeEnumeration.SingleValue, _
                "Unit Order", _
                Me, _
                "UnitOrder", _
                "")
            property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            property1.Property.Value.Look = New PropertyRadioButtonLook
            ' Row height is multiplied by the number of displayed values, so all three radio
            ' options for the order fit in the row.
            property1.Property.HeightMultiplier = _
                property1.Property.Value.GetDisplayedValues.Length
            property1.Property.Comment = "Determines the order the " & _
                    "money units are presented in."
            ' UnitOrder is applied only while value sets are drawn, which is why a change
            ' regenerates the set.
            property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Unit Side
            property1 = propGrid.AppendProperty( _
                startProperty, _
                PropertyGrid.PropertyTypeEnumeration.SingleValue, _
                "Unit Side", _
                Me, _
                "UnitSide", _
                "")
            property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            property1.Property.Value.Look = New PropertyRadioButtonLook
            ' Sized the same way as Unit Order: three displayed values (Obverse, Reverse, Mixed)
            ' give a row three times the normal height.
            property1.Property.HeightMultiplier = _
                property1.Property.Value.GetDisplayedValues.Length
            property1.Property.Comment = "Sets the facing side of the money."
            ' UnitSide feeds only SetOptions, which ExerciseSetUpdate reruns. The drawn values are
            ' kept and only their sides are reassigned.
            property1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            'Money Size
            property1 = propGrid.AppendProperty( _
                startProperty, _
                PropertyGrid.PropertyTypeEnumeration.Numeric, _
                "Money Size", _
                Me, _
                "MoneySize", _
                "")
            property1.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ' Size changes only the layout built in RefreshStructure, so no value sets are
            ' redrawn.
            property1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            property1.Property.Comment = "Sets the size of the money as a percent " & _
                "of actual size. Valid values: 50% - 125%."

            'Unit Lines
            property1 = propGrid.AppendProperty( _
                startProperty, _
                PropertyGrid.PropertyTypeEnumeration.MultipleValues, _
                "Unit Lines", _
                Me, _
                "UnitLines", _
                "")
            property1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            property1.Property.Value.Look = New PropertyCheckboxLook
            ' Unit line visibility is applied by SetUnitLines and RefreshStructureFormat, both of
            ' which are layout steps.
            property1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            property1.Property.Comment = "Determines whether a line is " & _
                  "provided under each money unit."

            'Answer as Cents
            property1 = propGrid.AppendProperty( _
                startProperty, _
                PropertyGrid.PropertyTypeEnumeration.MultipleValues, _
                "Answer as Cents", _
                Me, _
                "AnswerCents", _
                "")
            property1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            property1.Property.Value.Look = New PropertyCheckboxLook
            ' AnswerCents reaches the value sets only through SetSolutions, which
            ' ExerciseSetUpdate reruns without drawing new values.
            property1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            property1.Property.Comment = "Determines whether the answer " & _
                  "is in cents for currencies based on the dollar."

            ' Adds property grid items for base properties, effects, selected items, and exercise set options
            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Sets the XML element name that WriteElement uses and the default activity name and
        ''' instructions. It also switches on the answer bank that EditItem(item) later updates.
        ''' </summary>
        Public Sub New()

            'Set element name
            ElementName = "Money.CountingMoney"

            'Set activity name
            Name = "Counting Money"

            'Set generic activity instructions but coordinate name
            Instructions.Text = "Add the coins."

            'Turn on response capability
            HasAnswerBank = True

        End Sub

        ''' <summary>
        ''' Full regeneration. Images are loaded only when MoneyImages is empty, so Active choices
        ''' made in the selector survive repeated generation. Each step reads what the previous one
        ''' produced. SetOptions, SetSolutions and AddMoneyImagesToMoneyUnits walk the new
        ''' ValueSets, CreateExercises turns them into Items, and CreateStructure needs those Items,
        ''' so the order of calls must stay as written.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()

            'If no money images were previously loaded,
            'carry out the following
            If MoneyImages.Count = 0 Then
                'Attempt to load user money images from local folder
                If Not LoadMoneyImages() Then
                    'Reverts to default generic money images if user found no money images
                    LoadDefaultMoneyImages()
                End If
            End If

            'Generate necessary components for instantiation
            GenerateNewData()

            'Set properties of items that were added during instantiation
            SetOptions()

            'Calculate answers to items
            SetSolutions()

            'Add money images to each unit
            AddMoneyImagesToMoneyUnits()

            'Create items, which contain money images and solutions
            CreateExercises()

            'Set up structure for items
            CreateStructure()

            ' The base generate step runs last, after Items already holds the new exercises.
            MyBase.ExerciseSetGenerate()

        End Sub

        ''' <summary>
        ''' Rebuilds exercises from value sets restored by ReadElement. GenerateNewData and
        ''' SetOptions are skipped so the saved draws and their sides are kept. Solutions and
        ''' pictures are recomputed from those value sets and from the images loaded while reading.
        ''' Unlike ExerciseSetGenerate, this path also calls RefreshStructure so the layout is ready
        ''' before the base setup runs.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

            'Calculate answers to items
            SetSolutions()

            'Add money images to each unit
            AddMoneyImagesToMoneyUnits()

            'Set solutions and number of money units for each exercise
            CreateExercises()

            'Set up structure for items
            CreateStructure()

            ' Set the structure for exercise frames and borders
            RefreshStructure()

            MyBase.SetupAfterOpen(width)

        End Sub

        ''' <summary>
        ''' Keeps the drawn values but reapplies sides, answers and pictures. With UnitSide set to
        ''' Mixed, each call draws fresh random sides. Items are not rebuilt here.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()

            'Update non-structure components of items
            MyBase.ExerciseSetUpdate()

            'Set new property settings for items
            SetOptions()

            'Calculate answers to items
            SetSolutions()

            'Add money images to each unit
            AddMoneyImagesToMoneyUnits()

        End Sub

        ''' <summary>
        ''' Images are always reloaded, unlike in ExerciseSetGenerate, because values and pictures
        ''' differ per currency. The set is then drawn and built exactly as in ExerciseSetGenerate,
        ''' ending with the base generate step.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdateSecondary()

            'Attempt to load user money images from local folder
            If Not LoadMoneyImages() Then
                'Reverts to default generic money images if user found no money images
                LoadDefaultMoneyImages()
            End If

            'Generate necessary components for instantiation
            GenerateNewData()

            'Set properties of items that were added during instantiation
            SetOptions()

            'Calculate answers to items
            SetSolutions()

            'Add money images to each unit
            AddMoneyImagesToMoneyUnits()

            'Create items, which contain money images and solutions
            CreateExercises()

            'Set up structure for items
            CreateStructure()

            MyBase.ExerciseSetGenerate()

        End Sub

        ''' <summary>
        ''' Rebuilds the layout without touching value sets or images.
        ''' </summary>
        Public Overrides Sub Refresh()

            'Refresh basic components
            MyBase.Refresh()

            'Refresh frames and borders
            RefreshStructure()

        End Sub

        ''' <summary>
        ''' Builds MoneyImages from the jpg files in the current currency's folder. Files whose
        ''' names contain "obverse" become units, valued by the digits after the last underscore.
        ''' Files whose names contain "reverse" then supply back images, assigned by position. The
        ''' result is True only when at least one front image was added.
        ''' </summary>
        Private Function LoadMoneyImages() As Boolean

            'Obtain money images
            Dim moneyImageFiles() As System.IO.FileInfo
            Dim directory As System.IO.DirectoryInfo
            Dim imageDirectory As String = String.Empty
            ' Returns False when the folder listing fails or when no usable "obverse" files are
            ' loaded, so the defaults are loaded in either case.
            Select Case Currency
                'Select directory to load appropriate money images
                'according to selected currency
                Case CountingMoneyCurrencyEnumeration.UnitedStates
                    ' Each currency maps to its own subfolder of images\money under the startup
                    ' path. The subfolder is named by the currency code, or Generic or Custom.
                    imageDirectory = Application.StartupPath & _
                    "\images\money\USD\"

                Case CountingMoneyCurrencyEnumeration.Canadian
                    imageDirectory = Application.StartupPath & _
                    "\images\money\CAD\"

                Case CountingMoneyCurrencyEnumeration.Australian
                    imageDirectory = Application.StartupPath & _
                    "\images\money\AUD\"

                Case CountingMoneyCurrencyEnumeration.NewZealand
                    imageDirectory = Application.StartupPath & _
                    "\images\money\NZD\"

                Case CountingMoneyCurrencyEnumeration.European
                    imageDirectory = Application.StartupPath & _
                    "\images\money\EUR\"

                Case CountingMoneyCurrencyEnumeration.GreatBritain
                    imageDirectory = Application.StartupPath & _
                    "\images\money\GBP\"

                Case CountingMoneyCurrencyEnumeration.Generic
                    imageDirectory = Application.StartupPath & _
                                     "\images\money\Generic\"

                Case CountingMoneyCurrencyEnumeration.Custom
                    imageDirectory = Application.StartupPath & _
                                     "\images\money\Custom\"
            End Select

            'Load money images from the currency directory
            directory = New System.IO.DirectoryInfo(imageDirectory)

            ' Only these three exceptions are caught. Each one shows a warning and returns False,
            ' so the caller falls back to the built-in images.
            Try
                moneyImageFiles = directory.GetFiles("*.jpg")
            Catch ex As Security.SecurityException
                Utilities.ShowWarningMessage( _
                        "Money image could not be accessed. Details: " & _
                        ex.Message)
                Return False
            Catch ex As ArgumentNullException
                Utilities.ShowWarningMessage( _
                        "Money image could not be accessed. Details: " & _
                        ex.Message)
                Return False
            Catch ex As IO.DirectoryNotFoundException
                Utilities.ShowWarningMessage( _
                        "Money image could not be accessed. Details: " & _
                        ex.Message)
                Return False
            End Try

            'Add obverse sides of money to image base
            Dim moneyFile As System.IO.FileInfo
            Dim moneyValueString As String = String.Empty
            Dim moneyValue As Integer
            Dim counter As Integer
            Dim counter2 As Integer
            Dim reverseIndex As Integer

            Dim isExtension As Boolean
            Dim extensionCount As Integer

            Dim moneyUnit As MoneyImage = Nothing
            Dim moneySide As String = String.Empty
            Dim moneyRegex As Text.RegularExpressions.Regex
            ' The match is case-insensitive and may occur anywhere in the name, so this first pass
            ' takes only front-side files.
            moneyRegex = New Text.RegularExpressions.Regex("obverse", _
                                                           Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Cleared only after the listing succeeded, so an early return above leaves the
            ' previous contents untouched.
            MoneyImages.Clear()

            For counter = 0 To moneyImageFiles.Length - 1
                moneyFile = moneyImageFiles(counter)

                'Further check to ensure only the money files are selected.
                If moneyRegex.IsMatch(moneyFile.Name) Then
                    'The cost of the money is drawn from the file name.
                    'The file name should be in the format obverse_xxx,
                    'where xxx is 001, 002, 005, 010, 020, 025, 050, 100, or 200. (300 and 500 unsupported)
                    'The obverse side of the generic money image set has been renamed for convenience.
                    moneyUnit = New MoneyImage
                    ' Index is the file's position in the full jpg listing, not its position in
                    ' MoneyImages. Indices can therefore skip numbers when other files sit between
                    ' front-side files. GenerateNewData copies this Index into
                    ' MoneyUnit.ImageIndex.
                    moneyUnit.Index = counter
                    ' A file that cannot be decoded or is no longer found is skipped with a
                    ' warning, and the remaining files still load.
                    Try
                        moneyUnit.ObverseImage = Image.FromFile(moneyFile.FullName)
                    Catch ex As OutOfMemoryException
                        Utilities.ShowWarningMessage( _
                                "Money image could not be accessed. Details: " & _
                                ex.Message)
                        Continue For
                    Catch ex As IO.FileNotFoundException
                        Utilities.ShowWarningMessage( _
                                "Money image could not be accessed. Details: " & _
                                ex.Message)
                        Continue For
                    End Try
                    ' Loaded images start active, so every denomination on disk can be drawn until
                    ' the selector or saved options turn some off.
                    moneyUnit.Active = True

                    ' Both must be reset for each file because the backward scan below accumulates
                    ' them.
                    extensionCount = 0
                    isExtension = False

                    'Extract file name
                    For counter2 = moneyFile.Name.Length - 1 To 0 Step -1
                        If moneyFile.Name.Substring( _
                                        counter2, 1) = "." Then
                            isExtension = True
                        End If

                        If moneyFile.Name.Substring( _
                                counter2, 1) = "_" Then
                            moneySide = moneyFile.Name.Substring( _
                                counter2 + 1, extensionCount - 1)
                            Exit For
                        End If

                        If isExtension Then
                            extensionCount = extensionCount + 1
                        End If
                    Next counter2

                    'Retrieve cost of money
                    If Integer.TryParse(moneySide, moneyValue) Then
                        ' The digits are cents. 025 parses to 25, and 25 * 0.01 becomes 0.25
                        ' through CDec. A name that does not parse is reported in a warning and is
                        ' not added.
                        moneyUnit.Value = CDec(moneyValue * 0.01)
                        MoneyImages.Add(moneyUnit)
                    Else
                        Utilities.ShowWarningMessage( _
                            "Money value in file name is in the wrong format.")
                        Continue For
                    End If

                End If
            Next counter

            'Add reverse sides of money to image base
            moneyRegex = New Text.RegularExpressions.Regex("reverse", _
                                                           Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' In the second pass, the n-th file containing "reverse" is given to the n-th entry of
            ' MoneyImages. Front and back files must therefore come out of the listing in the same
            ' value order for the pictures to pair up.
            For Each moneyFile In moneyImageFiles
                'Further check to ensure only the money files are selected.
                If moneyRegex.IsMatch(moneyFile.Name) Then

                    If reverseIndex < MoneyImages.Count Then
                        moneyUnit = MoneyImages(reverseIndex)
                    End If
                    reverseIndex = reverseIndex + 1

                    ' A back image that fails to load is ignored without a warning, and that unit
                    ' keeps no reverse picture from this pass.
                    Try
                        moneyUnit.ReverseImage = Image.FromFile(moneyFile.FullName)
                    Catch ex As OutOfMemoryException
                    Catch ex As IO.FileNotFoundException
                    Catch ex As NullReferenceException
                    End Try

                End If
            Next moneyFile

            Return MoneyImages.Count > 0

        End Function

        ''' <summary>
        ''' Fallback set of nine generic denominations, from 0.01 to 2, taken from embedded
        ''' resources with both sides each. Indices 0 to 8 follow value order, and 0.02, 0.20 and 2
        ''' start inactive. It always shows a warning first and always returns True.
        ''' </summary>
        Private Function LoadDefaultMoneyImages() As Boolean
            Utilities.ShowWarningMessage( _
                "Money image files could not be accessed. Default " & _
                "generic images will be loaded instead.")

            'Adds default images to the money image array
            'if the attempt to load from the file location fails
            MoneyImages.Clear()

            Dim defaultMoneyImage As MoneyImage

            defaultMoneyImage = New MoneyImage
            defaultMoneyImage.Index = 0
            defaultMoneyImage.ObverseImage = My.Resources.GEN_obverse_01
            defaultMoneyImage.ReverseImage = My.Resources.GEN_reverse_01
            defaultMoneyImage.Value = 0.01D
            defaultMoneyImage.Active = True
            MoneyImages.Add(defaultMoneyImage)

            defaultMoneyImage = New MoneyImage
            defaultMoneyImage.Index = 1
            defaultMoneyImage.ObverseImage = My.Resources.GEN_obverse_02
            defaultMoneyImage.ReverseImage = My.Resources.GEN_reverse_02
            defaultMoneyImage.Value = 0.02D
            defaultMoneyImage.Active = False
            MoneyImages.Add(defaultMoneyImage)

            defaultMoneyImage = New MoneyImage
            defaultMoneyImage.Index = 2
            defaultMoneyImage.ObverseImage = My.Resources.GEN_obverse_05
            defaultMoneyImage.ReverseImage = My.Resources.GEN_reverse_05
            defaultMoneyImage.Value = 0.05D
            defaultMoneyImage.Active = True
            MoneyImages.Add(defaultMoneyImage)

            defaultMoneyImage = New MoneyImage
            defaultMoneyImage.Index = 3
            defaultMoneyImage.ObverseImage = My.Resources.GEN_obverse_10
            defaultMoneyImage.ReverseImage = My.Resources.GEN_reverse_10
            defaultMoneyImage.Value = 0.1D
            defaultMoneyImage.Active = True
            MoneyImages.Add(defaultMoneyImage)

            defaultMoneyImage = New MoneyImage
            defaultMoneyImage.Index = 4
            defaultMoneyImage.ObverseImage = My.Resources.GEN_obverse_20
            defaultMoneyImage.ReverseImage = My.Resources.GEN_reverse_20
            defaultMoneyImage.Value = 0.2D
            defaultMoneyImage.Active = False
            MoneyImages.Add(defaultMoneyImage)

            defaultMoneyImage = New MoneyImage
            defaultMoneyImage.Index = 5
            defaultMoneyImage.ObverseImage = My.Resources.GEN_obverse_25
            defaultMoneyImage.ReverseImage = My.Resources.GEN_reverse_25
            defaultMoneyImage.Value = 0.25D
            defaultMoneyImage.Active = True
            MoneyImages.Add(defaultMoneyImage)

            defaultMoneyImage = New MoneyImage
            defaultMoneyImage.Index = 6
            defaultMoneyImage.ObverseImage = My.Resources.GEN_obverse_50
            defaultMoneyImage.ReverseImage = My.Resources.GEN_reverse_50
            defaultMoneyImage.Value = 0.5D
            defaultMoneyImage.Active = True
            MoneyImages.Add(defaultMoneyImage)

            defaultMoneyImage = New MoneyImage
            defaultMoneyImage.Index = 7
            defaultMoneyImage.ObverseImage = My.Resources.GEN_obverse_100
            defaultMoneyImage.ReverseImage = My.Resources.GEN_reverse_100
            defaultMoneyImage.Value = 1
            defaultMoneyImage.Active = True
            MoneyImages.Add(defaultMoneyImage)

            defaultMoneyImage = New MoneyImage
            defaultMoneyImage.Index = 8
            defaultMoneyImage.ObverseImage = My.Resources.GEN_obverse_200
            defaultMoneyImage.ReverseImage = My.Resources.GEN_reverse_200
            defaultMoneyImage.Value = 2
            defaultMoneyImage.Active = False
            MoneyImages.Add(defaultMoneyImage)

            Return True

        End Function

        ''' <summary>
        ''' Generates money values.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim numberOfCoins As Integer
            ' The array is indexed by exercise position below, so it must hold at least
            ' NumberOfExercises entries.
            Dim numberOfUnitsForExercises() As Integer = Math.Utilities. _
                GetRandomIntegerArray(NumberOfUnits, 100)

            Dim activeMoneyImages As New TCollection(Of MoneyImage)
            Dim moneyUnit As MoneyUnit
            Dim moneyImage As MoneyImage
            Dim imageSelector As Random
            Dim imageIndex As Integer
            Dim counter As Integer
            Dim counter2 As Integer
            Dim counter3 As Integer
            Dim valueSet As CountingMoneyValueSet

            'Finds active money
            For Each moneyImage In MoneyImages
                If moneyImage.Active Then
                    activeMoneyImages.Add(DirectCast(moneyImage.Clone, MoneyImage))
                End If
            Next moneyImage

            ' With no active denomination nothing is drawn. ValueSets keeps its previous contents
            ' because it is cleared only after this check.
            If activeMoneyImages.Count = 0 Then
                Exit Sub
            End If

            ValueSets.Clear()
            DuplicateCount = 0
            ' A single Random object serves every draw in this run.
            imageSelector = New Random
            For counter = 0 To NumberOfExercises - 1

                'Reset attempt counter because this can only be reset
                'once a unique exercise has been generated
                counter2 = 0

                ' Each exercise gets up to 1001 attempts, with counter2 running from 0 to 1000. A
                ' unique draw is added at once. If attempt 1000 is still a duplicate, it is added
                ' anyway, DuplicateCount rises, counter2 becomes 1001 and the loop ends. Every
                ' exercise therefore receives exactly one value set.
                Do
                    numberOfCoins = numberOfUnitsForExercises(counter)
                    valueSet = New CountingMoneyValueSet

                    'Create exercise components
                    For counter3 = 0 To numberOfCoins - 1

                        'Randomly select money image and create unit
                        imageIndex = imageSelector.Next(0, activeMoneyImages.Count)
                        ' Next(0, Count) excludes its upper bound, so the pick is always a valid
                        ' position. The unit stores the chosen image's own Index and value, not
                        ' that position.
                        moneyUnit = New MoneyUnit
                        moneyUnit.ImageIndex = activeMoneyImages(imageIndex).Index
                        moneyUnit.Value = activeMoneyImages(imageIndex).Value
                        valueSet.MoneyUnits.Add(moneyUnit)

                        ' Sorting runs after every added unit. CompareByValue(True) is used for
                        ' Ascending and False for Descending, and only the order left after the
                        ' last unit matters.
                        Select Case UnitOrder
                            Case CountingMoneyUnitOrderEnumeration.Random
                                'Doesn't have to sort the collection in this case

                            Case CountingMoneyUnitOrderEnumeration.Ascending
                                valueSet.MoneyUnits.Sort( _
                                    New CompareByValue(True))

                            Case CountingMoneyUnitOrderEnumeration.Descending
                                valueSet.MoneyUnits.Sort( _
                                    New CompareByValue(False))
                        End Select

                    Next counter3

                    'Attempt to find a unique exercise. This avoids infinite
                    'loops when try to find a unique exercise after
                    'attempting 1000 times. This is arbitrarily chosen
                    'so a true unique exercise will most likely be generated
                    'within 1000 attempts for any reasonably sized problem set
                    If Not IsDuplicate(valueSet) Then
                        ValueSets.Add(valueSet)
                        Exit Do
                    Else
                        If counter2 = 1000 Then
                            ValueSets.Add(valueSet)
                            DuplicateCount = DuplicateCount + 1
                        End If
                    End If

                    counter2 = counter2 + 1
                Loop Until counter2 > 1000

            Next counter

            ' ShowDuplicates is only switched on here, never off, so an earlier True is kept.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If

        End Sub

        ''' <summary>
        ''' Linear scan with IsEqual over the sets accepted so far, so each check costs one
        ''' comparison per earlier exercise.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As CountingMoneyValueSet) _
            As Boolean

            Dim counter As Integer

            For counter = 0 To ValueSets.Count - 1
                If ValueSets(counter).IsEqual(valueSet) Then
                    Return True
                End If
            Next counter

            Return False

        End Function

        ''' <summary>
        ''' Sets the facing side of each money unit
        ''' </summary>
        Private Sub SetOptions()

            ' In Mixed mode, Next(2) returns 0 or 1 and is cast straight to
            ' CoinImageSideEnumeration for each unit. Obverse and Reverse modes overwrite every
            ' unit with a single side.
            Dim unitSelector As New Random
            Dim valueSet As CountingMoneyValueSet
            Dim moneyUnit As MoneyUnit
            Select Case UnitSide
                Case CountingMoneyUnitSideEnumeration.Obverse
                    For Each valueSet In ValueSets
                        For Each moneyUnit In valueSet.MoneyUnits
                            moneyUnit.UnitSide = CoinImageSideEnumeration.Obverse
                        Next moneyUnit
                    Next valueSet

                Case CountingMoneyUnitSideEnumeration.Reverse
                    For Each valueSet In ValueSets
                        For Each moneyUnit In valueSet.MoneyUnits
                            moneyUnit.UnitSide = CoinImageSideEnumeration.Reverse
                        Next moneyUnit
                    Next valueSet

                Case CountingMoneyUnitSideEnumeration.Mixed
                    For Each valueSet In ValueSets
                        For Each moneyUnit In valueSet.MoneyUnits
                            moneyUnit.UnitSide = _
                                CType(unitSelector.Next(2), _
                                CoinImageSideEnumeration)
                        Next moneyUnit
                    Next valueSet

            End Select

        End Sub

        ''' <summary>
        ''' Pictures are matched by value rather than by ImageIndex. Every image whose value equals
        ''' the unit's value is copied in, so when two images share a value the later one wins. A
        ''' unit whose value has no image keeps the pictures it already had.
        ''' </summary>
        Private Sub AddMoneyImagesToMoneyUnits()

            Dim valueSet As CountingMoneyValueSet
            Dim moneyUnit As MoneyUnit
            Dim moneyImage As MoneyImage

            For Each valueSet In ValueSets
                For Each moneyUnit In valueSet.MoneyUnits
                    For Each moneyImage In MoneyImages
                        If moneyImage.Value = moneyUnit.Value Then
                            moneyUnit.ObverseImage = moneyImage.ObverseImage
                            moneyUnit.ReverseImage = moneyImage.ReverseImage
                        End If
                    Next moneyImage
                Next moneyUnit
            Next valueSet

        End Sub

        ''' <summary>
        ''' Currency and AnswerCents are copied into each value set before CalculateSolution. A
        ''' change to either reaches the answers only after this runs again.
        ''' </summary>
        Private Sub SetSolutions()

            Dim valueSet As CountingMoneyValueSet

            For Each valueSet In ValueSets

                'Set answer properties
                valueSet.AnswerCents = AnswerCents
                valueSet.Currency = Currency
                valueSet.CalculateSolution()

            Next valueSet

        End Sub

        ''' <summary>
        ''' Items is rebuilt from scratch. ExerciseIndex is the exercise's position, which
        ''' EditItem(item) passes to the answer bank.
        ''' </summary>
        Public Sub CreateExercises()

            Dim exercise As CountingMoneyExercise
            Dim counter As Integer

            Items.Clear()

            For counter = 0 To ValueSets.Count - 1

                exercise = New CountingMoneyExercise(ValueSets(counter))

                exercise.ExerciseIndex = counter
                Me.Items.Add(exercise)

            Next counter

        End Sub

        ''' <summary>
        ''' Run after CreateExercises, since it walks Items.
        ''' </summary>
        Public Sub CreateStructure()

            Dim exercise As Exercise

            For Each exercise In Items
                exercise.CreateStructure()
            Next exercise

        End Sub

        ''' <summary>
        ''' Fonts, colours, money size and unit lines are applied before CalculateDimensions so the
        ''' computed sizes reflect them. Answer and unit line visibility are set afterwards. The For
        ''' Each casts every item to CountingMoneyExercise, so Items must hold only that type.
        ''' </summary>
        Public Sub RefreshStructure()

            Dim exercise As CountingMoneyExercise

            For Each exercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, _
                                                Appearance.MyKeyColor, MoneySize, UnitLines)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                exercise.CalculateDimensions()
            Next exercise

            SetAnswerLines()
            SetUnitLines()

        End Sub

        ''' <summary>
        ''' Applies the base AnswerLine setting to every exercise.
        ''' </summary>
        Public Sub SetAnswerLines()

            Dim exercise As Exercise

            'Turns answer line visibility on or off
            For Each exercise In Items
                exercise.SetAnswerLineVisibility(AnswerLine)
            Next exercise

        End Sub

        ''' <summary>
        ''' Applies UnitLines to every exercise, again casting each item to CountingMoneyExercise.
        ''' </summary>
        Public Sub SetUnitLines()

            Dim exercise As CountingMoneyExercise

            For Each exercise In Items
                exercise.SetUnitLineVisibility(UnitLines)
            Next exercise

        End Sub

        Public Overrides Sub Shuffle()

            'Note the items and answers will be shuffled, but they
            'will not be regenerated. This is so an instructor
            'can have a pre-test with the exact same answers as 
            'the test.

            'However, Item then needs to be regenerated
            'to retain consistent Item/ Answer Bank indices


            'Shuffle count according to order list
            Dim shuffledValueSets As New TCollection(Of CountingMoneyValueSet)
            Dim shuffledExercises As New ItemCollection
            Dim shuffledIntegers As TCollection(Of Integer)

            Dim counter As Integer
            Dim valueSet As CountingMoneyValueSet
            Dim exercise As Exercise

            ' One permutation indexes both collections, so value set n and item n still describe
            ' the same exercise afterwards. For three sets and the permutation 2, 0, 1, new
            ' position 0 takes old set 2 and old item 2.
            shuffledIntegers = Math.Utilities.GetScrambledIntegers(ValueSets.Count)

            For counter = 0 To ValueSets.Count - 1
                shuffledValueSets.Add( _
                    DirectCast(ValueSets(shuffledIntegers(counter)).Clone, _
                        CountingMoneyValueSet))

                shuffledExercises.Add( _
                    DirectCast(Items(shuffledIntegers(counter)).Clone, _
                        Exercise))
            Next counter

            ' Both collections are cleared only after clones were taken from them, and those
            ' clones are cloned again when added back.
            ValueSets.Clear()
            Items.Clear()

            For Each valueSet In shuffledValueSets
                ValueSets.Add(DirectCast(valueSet.Clone, CountingMoneyValueSet))
            Next valueSet

            For Each exercise In shuffledExercises
                Items.Add(DirectCast(exercise.Clone, Exercise))
            Next exercise

        End Sub

        ''' <summary>
        ''' Saves counting money option into memory.
        ''' </summary>
        ''' <param name="writer">Stores information into memory.</param>
        ''' <returns>Updated xml text writer.</returns>
        ''' <remarks></remarks>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' Writes, in this order, the General properties, the base set data, every MoneyImage
            ' under MoneyUnits and every value set under ValueSets. ReadElement finds the two
            ' groups by element name.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'Write basic properties
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

            'Write exercise set properties
            writer = MyBase.WriteElement(writer)

            'Write money unit properties
            writer.WriteStartElement("MoneyUnits", "http://www.zallalor.com")

            Dim moneyUnit As MoneyImage
            Dim valueSet As CountingMoneyValueSet

            ' Inactive denominations are written too, so their Active flag is restored on reload.
            For Each moneyUnit In MoneyImages
                writer = moneyUnit.WriteXml(writer)
            Next moneyUnit

            writer.WriteEndElement()

            'Write value sets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each valueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next valueSet

            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes counting money properties into memory.
        ''' </summary>
        ''' <param name="writer">Stores information into memory.</param>
        ''' <returns>Updated xml text writer.</returns>
        ''' <remarks></remarks>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' Same layout as WriteElement without ValueSets, wrapped in Options, so only settings
            ' and denomination choices are stored.
            writer.WriteStartElement("Options", "http://www.zallalor.com")

            ' Write basic properties
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

            ' Write exercise set properties
            writer = MyBase.WriteOptions(writer)

            ' Write money unit properties

            writer.WriteStartElement("MoneyUnits", "http://www.zallalor.com")

            Dim moneyUnit As MoneyImage

            For Each moneyUnit In MoneyImages
                writer = moneyUnit.WriteXml(writer)
            Next moneyUnit

            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Loads saved counting money properties.
        ''' </summary>
        ''' <param name="iterator">Iterator for counting money properties.</param>
        ''' <remarks>
        ''' Counting money properties are stored as integers organized by 
        ''' greatest, least, and increment.
        ''' </remarks>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            ' A null iterator leaves the set unchanged.
            If Not iterator Is Nothing Then

                Dim xmlIterator As XPathNodeIterator
                Dim xmlIterator2 As XPathNodeIterator
                Dim xmlIterator3 As XPathNodeIterator
                Dim xmlIterator4 As XPathNodeIterator

                ' Read basic properties
                Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

                ' Read exercise set properties
                MyBase.ReadElement(iterator)

                ' If image files not loaded, load default images here
                If Not LoadMoneyImages() Then
                    ' Reached when no image loaded from the saved currency's folder. Currency is
                    ' read with the General properties first so that the load above uses the saved
                    ' currency.
                    Me.LoadDefaultMoneyImages()
                End If

                ' Read money unit properties
                Dim moneyUnits As New ArrayList

                ' Iterate to money unit position
                xmlIterator = iterator.Current.SelectDescendants("MoneyUnits", "http://www.zallalor.com", True)

                ' Read each item's question properties
                If xmlIterator.Count > 0 Then
                    ' Only the first MoneyUnits element found is read.
                    xmlIterator.MoveNext()

                    xmlIterator2 = xmlIterator.Current.SelectChildren(XPathNodeType.Element)

                    If xmlIterator2.Count > 0 Then

                        ' Read individual answer
                        While xmlIterator2.MoveNext()

                            Dim moneyUnit As New SelectedMoneyImage

                            ' Attributes are read by position: the first holds the value, the
                            ' second is skipped and the third holds Active. This depends on the
                            ' attribute order that MoneyImage.WriteXml produces.
                            xmlIterator2.Current.MoveToFirstAttribute()
                            moneyUnit.Value = Math.Utilities.DecimalStringToInvariantDecimal(xmlIterator2.Current.Value)
                            xmlIterator2.Current.MoveToNextAttribute()
                            xmlIterator2.Current.MoveToNextAttribute()
                            moneyUnit.Active = CBool(xmlIterator2.Current.Value)
                            ' Returning to the element lets the next MoveNext advance to the
                            ' sibling entry.
                            xmlIterator2.Current.MoveToParent()

                            moneyUnits.Add(moneyUnit)

                        End While

                    End If
                End If

                Dim counter As Integer
                Dim moneyImage As MoneyImage
                Dim selectedMoneyImage As SelectedMoneyImage

                ' Saved flags are applied by value to the freshly loaded images. Saved values with
                ' no matching image are ignored, and images absent from the file keep the Active
                ' state they were loaded with.
                For counter = 0 To moneyUnits.Count - 1
                    selectedMoneyImage = DirectCast(moneyUnits(counter), SelectedMoneyImage)
                    For Each moneyImage In MoneyImages
                        If moneyImage.Value = selectedMoneyImage.Value Then
                            If selectedMoneyImage.Active Then
                                moneyImage.Active = True
                            Else
                                moneyImage.Active = False
                            End If
                        End If
                    Next moneyImage

                Next counter

                ' Read valueSet properties

                ' Iterate to valueSets position
                xmlIterator3 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                xmlIterator3.MoveNext()
                xmlIterator3 = xmlIterator3.Current.SelectChildren(XPathNodeType.Element)

                ' Read each valueSet's name and value/exercise
                If xmlIterator3.Count > 0 Then

                    ' Each child element becomes a new value set appended to ValueSets. The
                    ' collection is not cleared first, so reading into a new instance yields
                    ' exactly the saved sets.
                    While xmlIterator3.MoveNext()

                        Dim valueSet As New CountingMoneyValueSet
                        xmlIterator4 = xmlIterator3.Current.SelectChildren(XPathNodeType.Element)

                        valueSet.ReadXml(xmlIterator4)

                        ValueSets.Add(valueSet)

                    End While

                End If

            End If
        End Sub

        ''' <summary>
        ''' Reads xml path to select counting money properties.
        ''' </summary>
        ''' <param name="iterator">Iterator for counting money properties.</param>
        ''' <remarks>
        ''' Counting money properties are stored as integers organized by 
        ''' greatest, least, and increment.
        ''' </remarks>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

            ' Mirrors ReadElement for settings and denomination flags but leaves ValueSets
            ' untouched.
            If Not iterator Is Nothing Then

                Dim xmlIterator As XPathNodeIterator
                Dim xmlIterator2 As XPathNodeIterator

                ' Read basic properties
                Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

                ' Read exercise set properties
                MyBase.ReadOptions(iterator)

                ' If image files not loaded, load default images here
                If Not LoadMoneyImages() Then
                    Me.LoadDefaultMoneyImages()
                End If


                ' Read money unit properties
                Dim moneyUnits As New ArrayList

                ' Iterate to money unit position
                xmlIterator = iterator.Current.SelectDescendants("MoneyUnits", "http://www.zallalor.com", True)

                ' Read each item's question properties
                If xmlIterator.Count > 0 Then
                    xmlIterator.MoveNext()

                    xmlIterator2 = xmlIterator.Current.SelectChildren(XPathNodeType.Element)

                    If xmlIterator2.Count > 0 Then

                        ' Read individual answer
                        While xmlIterator2.MoveNext()

                            Dim moneyUnit As New SelectedMoneyImage

                            ' Uses the same positional attribute read as ReadElement: value first,
                            ' second attribute skipped, Active third.
                            xmlIterator2.Current.MoveToFirstAttribute()
                            moneyUnit.Value = Math.Utilities. _
                                DecimalStringToInvariantDecimal( _
                                xmlIterator2.Current.Value)
                            xmlIterator2.Current.MoveToNextAttribute()
                            xmlIterator2.Current.MoveToNextAttribute()
                            moneyUnit.Active = CBool(xmlIterator2.Current.Value)
                            xmlIterator2.Current.MoveToParent()

                            moneyUnits.Add(moneyUnit)

                        End While

                    End If
                End If

                Dim counter As Integer
                Dim moneyImage As MoneyImage
                Dim selectedMoneyImage As SelectedMoneyImage

                ' As in ReadElement, flags are matched to loaded images by value, and unmatched
                ' entries change nothing.
                For counter = 0 To moneyUnits.Count - 1
                    selectedMoneyImage = DirectCast(moneyUnits(counter), SelectedMoneyImage)
                    For Each moneyImage In MoneyImages
                        If moneyImage.Value = selectedMoneyImage.Value Then
                            If selectedMoneyImage.Active Then
                                moneyImage.Active = True
                            Else
                                moneyImage.Active = False
                            End If
                        End If
                    Next moneyImage

                Next counter

            End If

        End Sub

        ''' <summary>
        ''' Allows activity to shows properties relevant to currently selected exercise.
        ''' </summary>
        ''' <param name="item">Selected exercise.</param>
        ''' <returns>Whether selected exercise has been edited.</returns>
        ''' <remarks></remarks>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            ' Only exercises are edited. When the exercise reports a change, its formatted
            ' solution replaces the answer bank entry at its ExerciseIndex and True is returned.
            ' Every other path reaches End Function and returns False, the Boolean default.
            If Not item Is Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim exercise As CountingMoneyExercise = DirectCast(item, CountingMoneyExercise)
                    If exercise.Edit Then
                        Dim exerciseAnswer As String = exercise.AcquireFormattedSolution

                        ' modify answer bank
                        AnswerBank.ChangeAnswerBank( _
                            exercise.ExerciseIndex, _
                            exerciseAnswer)
                        Return True
                    End If
                End If
            End If
        End Function

        Public Overloads Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean

            ' Shows the selector over MoneyImages. On OK, each list entry's check state is copied
            ' to the image whose value, formatted as currency in the current culture, equals the
            ' entry's text; for example 0.25 becomes $0.25 under an en-US culture. Indeterminate
            ' entries change nothing, and any result other than OK returns False.
            Dim moneySelector As New MoneySelector(MoneyImages)
            Dim selectorResult As DialogResult = moneySelector.ShowDialog()
            Dim counter As Integer
            Dim moneyImage As MoneyImage

            Select Case selectorResult
                Case DialogResult.OK
                    For counter = 0 To moneySelector.CheckListValues.Items.Count - 1
                        For Each moneyImage In MoneyImages
                            If moneySelector.CheckListValues.Items(counter).ToString = _
                                moneyImage.Value.ToString("C", Globalization.CultureInfo.CurrentCulture) Then
                                Select Case moneySelector.CheckListValues.GetItemCheckState(counter)
                                    Case CheckState.Checked
                                        moneyImage.Active = True
                                    Case CheckState.Unchecked
                                        moneyImage.Active = False
                                    Case Else
                                End Select
                                Exit For
                            End If
                        Next moneyImage
                    Next counter
                    ' Regenerates with the new Active flags. Images are not reloaded here because
                    ' MoneyImages is already filled.
                    Me.ExerciseSetGenerate()
                    Return True

                Case Else
            End Select

        End Function


        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references. _valueSets and _moneyImages are replaced here,
            ' so the copy does not share them with this instance.
            Dim exerciseSet As CountingMoney = DirectCast(Me.MemberwiseClone, CountingMoney)

            ' Clone reference type fields
            exerciseSet._valueSets = DirectCast(ValueSets.Clone, TCollection(Of CountingMoneyValueSet))
            exerciseSet._moneyImages = DirectCast(MoneyImages.Clone, TCollection(Of MoneyImage))

            ' Clone base class reference fields
            exerciseSet = DirectCast(Me.Clone(exerciseSet), CountingMoney)

            ' Return cloned object
            Return exerciseSet
        End Function

#End Region

    End Class

End Namespace
