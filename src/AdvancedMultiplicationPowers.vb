' Builds and persists multiplication exercises in which a whole-number multiplicand, scaled to a
' number of decimal places, is multiplied by a power of ten (1000 down to 0.001), optionally times
' a factor from 1 to 9. The settings come from Multipliers, IncludeMultiples, Currency and the
' Multiplicand properties, which GetProperties exposes in a property grid. GenerateNewData fills
' NumberSet with two-number groups. CreateExercises turns each group into an exercise whose index
' ties it to the answer bank. The Write and Read methods save and restore both the settings and
' the generated groups, so a loaded set can be rebuilt without generating it again.
Imports System.Xml.XPath
Public Class AdvancedMultiplicationPowers : Inherits AdvancedOperations

    ''' <summary>
    ''' Bit flags that can be combined; a new instance starts with only Ten selected.
    ''' </summary>
    Private _multipliers As MultiplierEnumerations = MultiplierEnumerations.Ten
    Private _includeMultiples As Boolean = True
    Private _currency As Boolean
    Private _multiplicand As New MyMultiplicandProperties

    ''' <summary>
    ''' The six display strings give the checkbox labels for the flag values, shown as one checkbox
    ''' per multiplier.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute( _
    New String() {"1000", "100", "10", ".1", ".01", ".001"})> _
    Public Property Multipliers() As MultiplierEnumerations
        Get
            Return _multipliers
        End Get
        Set(ByVal value As MultiplierEnumerations)
            _multipliers = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute( _
    New String() {"", ""})> _
    Public Property IncludeMultiples() As Boolean
        Get
            Return _includeMultiples
        End Get
        Set(ByVal value As Boolean)
            _includeMultiples = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute( _
    New String() {"", ""})> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

    Public Property Multiplicand() As MyMultiplicandProperties
        Get
            Return _multiplicand
        End Get
        Set(ByVal value As MyMultiplicandProperties)
            _multiplicand = value
        End Set
    End Property

    ''' <summary>
    ''' Appends this activity's settings to the secondary section, then the multiplicand's own
    ''' settings, then the closing properties from GetFinalProperties, so the grid rows appear in
    ''' that order.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim psec As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim pitem As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        psec = GetSecondaryProperties(propGrid)

        pitem = propGrid.AppendProperty(psec, Enums.PropertyIdEnumeration.CheckBox, "Multipliers", Me, "Multipliers", "")
        pitem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pitem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' Makes the row tall enough to show one checkbox per displayed value, six rows for the six
        ' multipliers.
        pitem.Property.HeightMultiplier = pitem.Property.Value.GetDisplayedValues.Length
        pitem.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        pitem.Property.Comment = "Sets the multipliers for the exercise set. " & _
        "NOTE: If no multiplier is selected, the activity will use 10 as the multiplier."

        pitem = propGrid.AppendProperty(psec, Enums.PropertyIdEnumeration.CheckBox, "Include Multiples", Me, "IncludeMultiples", "")
        pitem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pitem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        pitem.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        pitem.Property.Comment = "Determines whether multiples of the selected multipliers are included."

        pitem = propGrid.AppendProperty(psec, Enums.PropertyIdEnumeration.CurrencyCheckBox, "Currency", Me, "Currency", "")
        pitem.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pitem.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' Tagged as an update rather than a generate, unlike the two settings above, since it
        ' changes formatting and the multiplicand's decimal places.
        pitem.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        pitem.Property.Comment = "Determines whether exercises are formatted as currency."

        ' The current Currency value is passed along so the multiplicand section is built to match
        ' it.
        Multiplicand.GetProperties(propGrid, psec, "Multiplicand", Currency)

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' ElementName becomes the XML element name that WriteElement writes.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "AdvancedMultiplicationPowers"
        Name = "Advanced Multiplication - Powers of Ten"
        Instructions.Text = My.Resources.InstructionsMultiplication
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' For each requested exercise, draws a multiplicand from the configured range and
    ''' distribution, scales it by its decimal places, picks a multiplier from the selected powers
    ''' of ten, and keeps the pair unless it repeats an earlier one.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim multiplierMultiplier As Decimal
        Dim multiplierPower As Decimal
        Dim groupCounter As Int32
        Dim groupsGenerated As Int32
        Dim decimals() As Int32
        Dim numberSetCollection As MyCollections.TCollection(Of Math.DigitRange)
        Dim lowRangeValue As Int64 = Multiplicand.RangeLow
        Dim highRangeValue As Int64 = Multiplicand.RangeHigh
        Dim distribution As Enums.DistributionEnumeration = Multiplicand.Distribution
        Dim currentGroup As Math.NumberGroup
        Dim currentNumber1 As Math.Number
        Dim currentNumber2 As Math.Number
        Dim randomNumber As Random
        Dim tryCounter As Int32
        Dim randomIndex As Int32

        DuplicateCount = 0

        'check to see if min value is not negative and less than or equal to max value
        lowRangeValue = Math.NumberSet.CheckMinValue(lowRangeValue, highRangeValue)

        'set records for minimum and maximum numbers of each digit length
        numberSetCollection = Math.Utilities.SetRanges(lowRangeValue, highRangeValue)

        'get selected multipliers
        Dim selectedMultipliers As ArrayList = GetSelectedMultipliers()

        If selectedMultipliers.Count = 0 Then Exit Sub

        randomNumber = New Random

        'if array contains values, continue with processing
        decimals = Math.Utilities.GetDecimalPlaces(Multiplicand.Decimals, 100)

        'clear number groups
        NumberSet.Groups.Clear()

        'reset duplicate count
        DuplicateCount = 0

        ' Exactly one group is added per exercise: the inner loop exits on the first unique pair,
        ' or on the 1001st try it adds a duplicate and ends because the counter passes 1000.
        For groupCounter = 0 To NumberOfExercises - 1

            'reset try counter
            tryCounter = 0

            Do

                'instantiate new number group for each exercise
                currentGroup = New Math.NumberGroup

                'instantiate multiplicand
                currentNumber1 = New Math.Number

                'add number to exercise Group
                currentGroup.Numbers.Add(currentNumber1)

                'instantiate multiplier
                currentNumber2 = New Math.Number

                'add number to exercise group
                currentGroup.Numbers.Add(currentNumber2)

                'get random number for multiplicand
                currentNumber1.GeneratedValue = Math.Utilities.GetRandomLong(lowRangeValue, highRangeValue, distribution, numberSetCollection)

                'set custom or random number of decimal places
                If Not Currency Then
                    ' With Currency on, every multiplicand gets exactly two decimal places, as for
                    ' cents.
                    currentNumber1.DecimalPlaces = decimals(Math.Utilities.GetDecimalCounter)
                Else : currentNumber1.DecimalPlaces = 2
                End If
                ' For example, GeneratedValue 345 with 2 decimal places gives a factor of 0.1^2 =
                ' 0.01, so ModifiedValue and DecimalValue both become 3.45.
                multiplierMultiplier = CDec(System.Math.Pow(0.1, currentNumber1.DecimalPlaces))
                currentNumber1.ModifiedValue = currentNumber1.GeneratedValue * multiplierMultiplier
                currentNumber1.DecimalValue = currentNumber1.GeneratedValue * multiplierMultiplier

                'get multiplier
                randomIndex = randomNumber.Next(0, selectedMultipliers.Count)
                ' ArrayList items are boxed Integer or Double values, so CDec is needed to get a
                ' Decimal; Next(0, Count) picks any selected multiplier with equal chance.
                multiplierPower = CDec(selectedMultipliers.Item(randomIndex))
                If IncludeMultiples Then
                    ' Next(1, 10) returns 1 through 9, so with 100 selected and a draw of 7 the
                    ' multiplier becomes 700.
                    multiplierPower = multiplierPower * randomNumber.Next(1, 10)
                End If
                currentNumber2.ModifiedValue = multiplierPower
                currentNumber2.DecimalValue = multiplierPower
                currentNumber2.DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(multiplierPower)

                'if number group isn't a duplicate, add it to NumberGroups
                If Not IsDuplicate(currentGroup) Then
                    NumberSet.Groups.Add(currentGroup)
                    Exit Do
                Else

                    'if try count equals 1000, add current number group anyways
                    If tryCounter = 1000 Then
                        ' After 1000 duplicate attempts the group is kept anyway and counted, so
                        ' the set still reaches NumberOfExercises and ShowDuplicates can flag it.
                        NumberSet.Groups.Add(currentGroup)
                        DuplicateCount += 1
                    End If

                End If

                'increment try counter
                tryCounter += 1

            Loop Until tryCounter > 1000

            groupsGenerated += 1

        Next

        'show duplicates in properties grid
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Scans every stored group and treats the candidate as a duplicate when both the
    ''' multiplicand's and the multiplier's DecimalValue match; the cost grows with the number of
    ''' groups already generated.
    ''' </summary>
    Private Function IsDuplicate(ByVal currentGroup As Math.NumberGroup) As Boolean

        Dim groupIndex As Int32


        For groupIndex = 0 To NumberSet.Groups.Count - 1
            If NumberSet.Groups(groupIndex).Numbers.Item(0).DecimalValue = currentGroup.Numbers.Item(0).DecimalValue _
            And NumberSet.Groups(groupIndex).Numbers.Item(1).DecimalValue = currentGroup.Numbers.Item(1).DecimalValue Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Tests each flag of Multipliers with a bitwise And and returns the matching values in order
    ''' from 1000 down to 0.001.
    ''' </summary>
    Private Function GetSelectedMultipliers() As ArrayList
        Dim multiplierList As New ArrayList

        If (Me.Multipliers And MultiplierEnumerations.OneThousand) = MultiplierEnumerations.OneThousand Then
            multiplierList.Add(1000)
        End If
        If (Me.Multipliers And MultiplierEnumerations.OneHundred) = MultiplierEnumerations.OneHundred Then
            multiplierList.Add(100)
        End If
        If (Me.Multipliers And MultiplierEnumerations.Ten) = MultiplierEnumerations.Ten Then
            multiplierList.Add(10)
        End If
        If (Me.Multipliers And MultiplierEnumerations.OneTenth) = MultiplierEnumerations.OneTenth Then
            multiplierList.Add(0.1)
        End If
        If (Me.Multipliers And MultiplierEnumerations.OneHundredth) = MultiplierEnumerations.OneHundredth Then
            multiplierList.Add(0.01)
        End If
        If (Me.Multipliers And MultiplierEnumerations.OneThousandth) = MultiplierEnumerations.OneThousandth Then
            multiplierList.Add(0.001)
        End If

        ' With no flag set, 10 is used, so the list is never empty.
        If multiplierList.Count = 0 Then multiplierList.Add(10)

        Return multiplierList

    End Function

    ''' <summary>
    ''' Rebuilds Items from scratch so exercise positions match group positions in NumberSet; each
    ''' solution is computed as the exercise is created.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim exerciseCounter As Int32
        Dim currentExercise As AdvancedMultiplicationPowersExercise
        Me.Items.Clear()
        For exerciseCounter = 0 To NumberSet.Groups.Count - 1
            currentExercise = New AdvancedMultiplicationPowersExercise(NumberSet.Groups(exerciseCounter))
            currentExercise.CalculateSolution()
            ' EditItem uses this index to find the exercise's entry in the answer bank.
            currentExercise.ExerciseIndex = exerciseCounter
            Me.Items.Add(currentExercise)
        Next
    End Sub

    Public Overrides Sub SetDecimalPlaces()
        'does nothing
    End Sub

    ''' <summary>
    ''' Touches only the multiplicand: ModifiedValue is set again from GeneratedValue, rounded when
    ''' Multiplicand.Round is set and copied unchanged otherwise, and the Rounded flag records
    ''' which.
    ''' </summary>
    Public Overrides Sub SetRounding()

        Dim currentGroup As Math.NumberGroup

        For Each currentGroup In NumberSet.Groups
            If Multiplicand.Round Then
                currentGroup.Numbers(0).ModifiedValue = Math.Utilities.RoundToHighestValue(currentGroup.Numbers(0).GeneratedValue)
                currentGroup.Numbers(0).Rounded = True
            Else
                currentGroup.Numbers(0).ModifiedValue = currentGroup.Numbers(0).GeneratedValue
                currentGroup.Numbers(0).Rounded = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' The multiplicand gets padded decimal formatting with the currency flag following Currency;
    ''' the multiplier is never shown as currency.
    ''' </summary>
    Public Overrides Sub SetFormatting()

        Dim currentGroup As Math.NumberGroup

        For Each currentGroup In NumberSet.Groups

            If Not Currency Then
                currentGroup.Numbers(0).DecimalPadding = True
                currentGroup.Numbers(0).Currency = False
                currentGroup.Numbers(0).SetDecimalFormatting()
            Else
                currentGroup.Numbers(0).DecimalPadding = True
                currentGroup.Numbers(0).Currency = True
                currentGroup.Numbers(0).SetDecimalFormatting()
            End If

            ' ReadElement restores only the multiplier's ModifiedValue, so DecimalValue is copied
            ' from it here before formatting.
            currentGroup.Numbers(1).DecimalValue = currentGroup.Numbers(1).ModifiedValue
            currentGroup.Numbers(1).DecimalPadding = True
            currentGroup.Numbers(1).Currency = False
            currentGroup.Numbers(1).SetFormatting()

        Next

    End Sub

    ''' <summary>
    ''' Writes the settings, the multiplicand settings and the base data, then one child per
    ''' exercise inside an Exercises element; ReadElement expects this same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        Dim currentExercise As AdvancedMultiplicationPowersExercise
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        Properties.XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")
        ' The base class writes its own data between the settings and the exercises.
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each currentExercise In Me.Items
            writer = currentExercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        Properties.XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Restores settings, then rebuilds one two-number group per exercise element from its first
    ''' two child elements; values are read by attribute position, so the attribute order written
    ''' for each exercise must not change.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        Dim currentNodes As XPathNodeIterator
        Dim nodes As XPathNodeIterator
        Dim currentNumber As Math.Number
        Dim currentGroup As Math.NumberGroup

        If Not (iterator Is Nothing) Then

            'restore setting values
            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand", "MultiplicandProperties")
            MyBase.ReadElement(iterator)

            'get exercises node
            nodes = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)

            ' Moves to the first Exercises element found; the exercise elements are its children.
            nodes.MoveNext()

            'get exercises
            nodes = nodes.Current.SelectChildren(XPathNodeType.Element)

            If nodes.Count > 0 Then
                Do While nodes.MoveNext

                    'instantiate new number group for each exercise
                    currentGroup = New Math.NumberGroup

                    'get exercise nodes
                    currentNodes = nodes.Current.SelectChildren(XPathNodeType.Element)

                    'move to first node which is multiplicand
                    currentNodes.MoveNext()

                    'instantiate multiplicand
                    currentNumber = New Math.Number

                    'restore generated value attributes
                    currentNodes.Current.MoveToFirstAttribute()
                    ' The multiplicand's first attribute holds the generated whole number and its
                    ' second the decimal places, both parsed with the invariant culture so saved
                    ' files read the same everywhere.
                    currentNumber.GeneratedValue = Int64.Parse(currentNodes.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    currentNodes.Current.MoveToNextAttribute()
                    currentNumber.DecimalPlaces = Integer.Parse(currentNodes.Current.Value, System.Globalization.CultureInfo.InvariantCulture)

                    'add number to group
                    currentGroup.Numbers.Add(currentNumber)

                    'move to parent
                    currentNodes.Current.MoveToParent()

                    'move to second node which is multiplier
                    currentNodes.MoveNext()

                    'instantiate multiplier
                    currentNumber = New Math.Number

                    'restore modified value attributes
                    currentNodes.Current.MoveToFirstAttribute()
                    ' The multiplier is restored from its modified value as a Decimal, because
                    ' powers such as 0.01 are not whole numbers.
                    currentNumber.ModifiedValue = Decimal.Parse(currentNodes.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    currentNodes.Current.MoveToNextAttribute()
                    currentNumber.DecimalPlaces = Integer.Parse(currentNodes.Current.Value, System.Globalization.CultureInfo.InvariantCulture)

                    'add second number to group
                    currentGroup.Numbers.Add(currentNumber)

                    'move to parent
                    currentNodes.Current.MoveToParent()

                    'add number group to number set
                    NumberSet.Groups.Add(currentGroup)
                Loop
            End If

        End If

    End Sub


    ''' <summary>
    ''' Restores only the settings and base options, without any exercises.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If Not (iterator Is Nothing) Then

            'restore setting values
            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand", "MultiplicandProperties")
            MyBase.ReadOptions(iterator)

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the item is an exercise and its Edit call succeeds; then the answer
    ''' bank entry at the exercise's index is replaced by the new formatted solution, and in every
    ''' other case the function returns False by default.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If Not item Is Nothing AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
            Dim currentExercise As AdvancedMultiplicationPowersExercise = CType(item, AdvancedMultiplicationPowersExercise)
            If currentExercise.Edit() Then
                AnswerBank.ChangeAnswerBank(currentExercise.ExerciseIndex, currentExercise.NumberGroup.Solution.FormattedValue)
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' MemberwiseClone shares reference fields, so NumberSet and Multiplicand are cloned separately
    ''' to keep the copy's groups and multiplicand settings apart from the original's.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim newObject As AdvancedMultiplicationPowers

        'create a memberwise copy of the exercise group
        newObject = CType(Me.MemberwiseClone(), AdvancedMultiplicationPowers)

        'clone base class
        newObject = CType(MyBase.Clone(newObject), AdvancedMultiplicationPowers)

        'clone current object
        newObject.NumberSet = CType(NumberSet.Clone(), Math.NumberSet)
        newObject.Multiplicand = CType(Multiplicand.Clone(), MyMultiplicandProperties)

        Return newObject

    End Function

End Class
