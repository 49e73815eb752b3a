Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace Money

	Public Class ShoppingProblems
		Inherits DocData.ExerciseSet

#Region "Fields and properties"

		Private _valueSets As New TCollection(Of ShoppingProblemsValueSet)
		Public ReadOnly Property ValueSets() As TCollection(Of ShoppingProblemsValueSet)
			Get
				Return _valueSets
			End Get
		End Property

		Private _problems As New TCollection(Of ShoppingProblem)
		Public ReadOnly Property Problems() As TCollection(Of ShoppingProblem)
			Get
				Return _problems
			End Get
		End Property

		Private _activeProblems As New TCollection(Of ShoppingProblem)
		Public ReadOnly Property ActiveProblems() As TCollection(Of ShoppingProblem)
			Get
				Return _activeProblems
			End Get
		End Property

		Private _shoppingItems As New TCollection(Of ShoppingItem)
		Public ReadOnly Property ShoppingItems As TCollection(Of ShoppingItem)
			Get
				Return _shoppingItems
			End Get
		End Property

		Private _activeShoppingItems As New TCollection(Of ShoppingItem)
		Public ReadOnly Property ActiveShoppingItems() As TCollection(Of ShoppingItem)
			Get
				Return _activeShoppingItems
			End Get
		End Property

		Private _editShoppingItems As String = String.Empty
		<TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
		Public Property EditShoppingItems() As String
			Get
				Return _editShoppingItems
			End Get
			Set(ByVal value As String)
				' The setter always stores an empty string, so any assigned value is dropped. This
				' row in the grid only opens the shopping items editor.
				value = String.Empty
				_editShoppingItems = value
			End Set
		End Property

		Private _numberOfShoppingItemsHigh As Integer = 3
		<Browsable(True)>
		<PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {1, 5})>
		Public Property NumberOfShoppingItemsHigh As Integer
			Get
				Return _numberOfShoppingItemsHigh
			End Get
			Set(ByVal value As Integer)
				_numberOfShoppingItemsHigh = value
			End Set
		End Property

		Private _numberOfShoppingItemsLow As Integer = 1
		<Browsable(True)>
		<PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {1, 5})>
		Public Property NumberOfShoppingItemsLow As Integer
			Get
				Return _numberOfShoppingItemsLow
			End Get
			Set(ByVal value As Integer)
				_numberOfShoppingItemsLow = value
			End Set
		End Property

		Private _itemQuantityHigh As Integer = 1
		<Browsable(True)>
		<PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {1, 6})>
		Public Property ItemQuantityHigh As Integer
			Get
				Return _itemQuantityHigh
			End Get
			Set(ByVal value As Integer)
				_itemQuantityHigh = value
			End Set
		End Property

		Private _itemQuantityLow As Integer = 1
		<Browsable(True)>
		<PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {1, 6})>
		Public Property ItemQuantityLow As Integer
			Get
				Return _itemQuantityLow
			End Get
			Set(ByVal value As Integer)
				_itemQuantityLow = value
			End Set
		End Property

		Private _shoppers As New TCollection(Of Shopper)
		Public ReadOnly Property Shoppers() As TCollection(Of Shopper)
			Get
				Return _shoppers
			End Get
		End Property

		Private _activeShoppers As New TCollection(Of Shopper)
		Public ReadOnly Property ActiveShoppers As TCollection(Of Shopper)
			Get
				Return _activeShoppers
			End Get
		End Property

		Private _editShoppers As String = String.Empty
		<TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
		Public Property EditShoppers() As String
			Get
				Return _editShoppers
			End Get
			Set(ByVal value As String)
				' Any assigned value is discarded here too. The row only opens the shoppers editor
				' through EditItem.
				value = String.Empty
				_editShoppers = value
			End Set
		End Property

		Private _roundPrices As String = "0.10"
		<Browsable(True)>
		<PropertyValueDisplayedAsAttribute(New String() {"0.01", "0.05", "0.10", "0.25", "0.50", "1.00"})>
		Public Property RoundPrices() As String
			Get
				Return _roundPrices
			End Get
			Set(ByVal value As String)
				_roundPrices = value
			End Set
		End Property

		Private _salesTaxRate As Decimal = 5D
		<Browsable(True)>
		Public Property SalesTaxRate As Decimal
			Get
				Return _salesTaxRate
			End Get
			Set(ByVal value As Decimal)
				_salesTaxRate = value
			End Set
		End Property

		Private _discount As Decimal = 10D
		<Browsable(True)>
		Public Property Discount As Decimal
			Get
				Return _discount
			End Get
			Set(ByVal value As Decimal)
				_discount = value
			End Set
		End Property

		Private _selectProblems As String = String.Empty
		<TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
		Public Property SelectProblems() As String
			Get
				Return _selectProblems
			End Get
			Set(ByVal value As String)
				' Any assigned value is discarded. The row only opens the problem selector through
				' EditItem.
				value = String.Empty
				_selectProblems = value
			End Set
		End Property

		Private _expandedWidth As Integer = 500
		<Browsable(True)>
		<PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {200, 1400})>
		Public Property ExpandedWidth As Integer
			Get
				Return _expandedWidth
			End Get
			Set(ByVal value As Integer)
				_expandedWidth = value
			End Set
		End Property
#End Region

#Region "Methods"

		Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
			If propGrid Is Nothing Then
				Throw New ArgumentNullException("propGrid")
			End If

			'get the properties common to all exercise sets
			Dim base As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
			Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
			base = GetInitialProperties(propGrid)

			'*** add properties specific to money exercise sets below ***
			prop = propGrid.AppendProperty(base, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
			prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
			prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

			prop = propGrid.AppendProperty(base, PropertyIdEnumeration.ButtonEditElement, "Select Problems", Me, "SelectProblems", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
			prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
			prop.Property.Comment = "Opens the problems selector."

			Dim child As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
			prop = propGrid.AppendSubCategory(base, PropertyIdEnumeration.General, "Number of Items")
			child = propGrid.AppendProperty(prop, PropertyIdEnumeration.General, "High", Me, "NumberOfShoppingItemsHigh", "")
			child.Property.Comment = "Sets the upper range of the number of items in each problem. Valid values: 1 to 5"
			child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			child = propGrid.AppendProperty(prop, PropertyIdEnumeration.General, "Low", Me, "NumberOfShoppingItemsLow", "")
			child.Property.Comment = "Sets the low range of the number of items in each problem. Valid values: 1 to 5"
			child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendSubCategory(base, PropertyIdEnumeration.General, "Item Quantity")
			child = propGrid.AppendProperty(prop, PropertyIdEnumeration.General, "High", Me, "ItemQuantityHigh", "")
			child.Property.Comment = "Sets the upper range of the quantity of each item. Valid values: 1 to 6"
			child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			child = propGrid.AppendProperty(prop, PropertyIdEnumeration.General, "Low", Me, "ItemQuantityLow", "")
			child.Property.Comment = "Sets the lower range of the quantity of each item. Valid values: 1 to 6"
			child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(base, PropertyIdEnumeration.General, "Round Prices to", Me, "RoundPrices", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("list")
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			prop.Property.Comment = "Rounds prices to the nearest selected value."


			'sets the valid range for tax and discount using the current culture
			Dim validRange As String = 1.0R.ToString("N1", CultureInfo.CurrentCulture) & " to " & 99.0R.ToString("N1", CultureInfo.CurrentCulture)

			prop = propGrid.AppendProperty(base, PropertyIdEnumeration.General, "Sales Tax", Me, "SalesTaxRate", "")
			' The grid limits both rates to 1 to 99 percent.
			prop.Property.Value.Validator = New VisualHint.SmartPropertyGrid.PropertyValidatorMinMax(1D, 99D)
			prop.Property.Comment = "Sets the sales tax rate as a percent. Valid values: " & validRange
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(base, PropertyIdEnumeration.General, "Discount", Me, "Discount", "")
			prop.Property.Value.Validator = New VisualHint.SmartPropertyGrid.PropertyValidatorMinMax(1D, 99D)
			prop.Property.Comment = "Sets the discount as a percent. Valid values: " & validRange
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(base, PropertyIdEnumeration.TextWrapping, "Text Wrapping", Me, "ExpandedWidth", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
			prop.Property.Comment = "Controls the wrapping of the text in the column. If using two-column sections, set at a number lower than 500. For a one column section, with the page set to Landscape, use a setting higher than 500. Valid range is 200 to 1400."

			prop = propGrid.AppendProperty(base, PropertyIdEnumeration.ButtonEditElementExtra1, "Edit Shopping Items", Me, "EditShoppingItems", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
			prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
			prop.Property.Comment = "Opens the shopping items editor to add or edit shopping items."

			prop = propGrid.AppendProperty(base, PropertyIdEnumeration.ButtonEditElementExtra2, "Edit Shoppers", Me, "EditShoppers", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
			prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
			prop.Property.Comment = "Opens the shoppers editor to add or edit shoppers."

			GetFinalProperties(propGrid)
		End Sub

#End Region

#Region "Exercise set methods"

		Public Sub New()
			'sets the unique element name
			ElementName = "Money.ShoppingProblems"

			'sets the default values of inherited properties
			Name = "Shopping Problems"
			Instructions.Text = "Solve."
			HasAnswerBank = True
			HasReferenceList = True

			LoadShoppingProblems()
			LoadShoppingItems()
			LoadShoppers()
		End Sub

		''' <summary>
		''' Fills Problems with fourteen default problems, six of them active.
		''' </summary>
		Private Sub LoadShoppingProblems()

			'default problem index
			Dim index As Integer = 1000
			Dim problem As ShoppingProblem

			'add the shopping problems
			For i As Integer = 0 To 13
				problem = New ShoppingProblem
				problem.Index = index
				' The problem text is looked up from the index, not stored. ReadElement and
				' ReadOptions repeat this lookup after reading.
				problem.Value = GetProblemValue(index)
				' Problem indexes run 1000 to 1013. Only the first six (1000 to 1005) start
				' active.
				If i < 6 Then
					problem.Active = True
				End If
				Problems.Add(problem)
				index += 1
			Next

		End Sub

		''' <summary>
		''' Falls back to the default items when the path is empty, the document cannot be loaded,
		''' the file type does not match, or no items are read.
		''' </summary>
		Private Sub LoadShoppingItems()

			'verify the shopping items file path exists
			Dim itemsFilePath As String = VerifyFilePath(ApplicationSettings.ShoppingItemsFilePath)

			'if the items file path is empty, load the default items and exit
			If itemsFilePath = String.Empty Then
				_shoppingItems = GetDefaultShoppingItems()
				Exit Sub
			End If

			'create new xml document objects
			Dim iterator As XPathNodeIterator
			Dim nav As XPathNavigator
			Dim itemDoc As New XmlDocument
			itemDoc = GetXmlDocument(itemsFilePath)

			'if the items xml doc is empty, load the default items and exit
			If itemDoc Is Nothing Then
				_shoppingItems = GetDefaultShoppingItems()
				Exit Sub
			End If

			'create new xpath navigator and verify file type
			nav = itemDoc.CreateNavigator
			If FileIsMatch(nav, "ShoppingItemCollection") = False Then
				_shoppingItems = GetDefaultShoppingItems()
				Exit Sub
			End If

			'select the shopping items collection node
			iterator = nav.SelectDescendants("ShoppingItems", "http://www.zallalor.com", True)

			'read the shopping items from the xml document
			iterator.MoveNext()
			iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
			If iterator.Count > 0 Then
				Dim item As ShoppingItem
				While iterator.MoveNext
					'create a new shopping item
					item = New ShoppingItem
					'read the child elements and complete the property set of the item
					item.ReadXml(iterator)
					ShoppingItems.Add(item)
					iterator.Current.MoveToParent()
				End While
			End If

			'if the number of shopping items is zero, use the default items
			If ShoppingItems.Count = 0 Then
				_shoppingItems = GetDefaultShoppingItems()
			End If

		End Sub

		''' <summary>
		''' Falls back to the default shoppers when the path is empty, the document cannot be
		''' loaded, or the file type does not match.
		''' </summary>
		Private Sub LoadShoppers()

			'verify the shoppers file path exists
			Dim shoppersFilePath As String = VerifyFilePath(ApplicationSettings.ShoppersFilePath)

			'if the shoppers file path is empty, load the default shoppers and exit
			If shoppersFilePath = String.Empty Then
				_shoppers = GetDefaultShoppers()
				Exit Sub
			End If

			'create new xml document objects
			Dim iterator As XPathNodeIterator
			Dim nav As XPathNavigator
			Dim shopperDoc As New XmlDocument
			shopperDoc = GetXmlDocument(shoppersFilePath)

			'if the shopper xml doc is empty, load the default shoppers and exit
			If shopperDoc Is Nothing Then
				_shoppers = GetDefaultShoppers()
				Exit Sub
			End If

			'clear the current shoppers collection
			Shoppers.Clear()

			'create new xpath navigator and verify file type
			nav = shopperDoc.CreateNavigator
			If FileIsMatch(nav, "ShoppersCollection") = False Then
				_shoppers = GetDefaultShoppers()
				Exit Sub
			End If

			'select the shoppers collection node
			iterator = nav.SelectDescendants("Shoppers", "http://www.zallalor.com", True)

			'read the shoppers in the shoppers doc from the xml file
			iterator.MoveNext()
			iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
			' Unlike shopping items, an empty shoppers file leaves the collection empty.
			' GenerateNewData then adds a default shopper.
			If iterator.Count > 0 Then
				Dim currentShopper As Shopper
				While iterator.MoveNext
					'create a new shopper
					currentShopper = New Shopper
					'read the child elements and complete the property set of the shopper
					currentShopper.ReadXml(iterator)
					Shoppers.Add(currentShopper)
					iterator.Current.MoveToParent()
				End While
			End If

		End Sub

		''' <summary>
		''' The order matters. Active elements feed the data, the price list uses
		''' ActiveShoppingItems, exercises are built from ValueSets, and structure is built from the
		''' exercises.
		''' </summary>
		Public Overrides Sub ExerciseSetGenerate()
			'call the shared procedures to generate exercises
			GetActiveElements()
			GenerateNewData()
			CreateReferenceList()
			CreateExercises()
			CreateStructure()
			MyBase.ExerciseSetGenerate()
		End Sub

		''' <summary>
		''' No new data is generated after opening. The value sets and items come from the file, and
		''' only problems and shoppers are re-filtered.
		''' </summary>
		Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
			GetActiveElementsAfterOpen()
			CreateReferenceList()
			CreateExercises()
			CreateStructure()
			RefreshStructure()
			MyBase.SetupAfterOpen(width)
		End Sub

		Public Overrides Sub Refresh()
			MyBase.Refresh()
			RefreshStructure()
		End Sub

		Public Overrides Sub ExerciseSetUpdate()
			MyBase.ExerciseSetUpdate()
		End Sub

		''' <summary>
		''' Active problems and shoppers are clones, so changes to the active copies do not reach
		''' Problems or Shoppers.
		''' </summary>
		Private Sub GetActiveElements()

			're-populate the active collections with items selected in the property grid
			ActiveProblems.Clear()
			Dim item As ShoppingProblem
			For Each item In Problems
				If item.Active = True Then
					ActiveProblems.Add(CType(item.Clone, ShoppingProblem))
				End If
			Next
			ActiveShoppingItems.Clear()
			Dim currentItem As ShoppingItem
			For Each currentItem In ShoppingItems
				If currentItem.Active = True Then
					' The rounding is applied to the item in ShoppingItems before cloning, so the
					' rounded price stays on the master list as well as on the active copy.
					currentItem.SetUnitPrice(RoundPrices)
					ActiveShoppingItems.Add(CType(currentItem.Clone, ShoppingItem))
				End If
			Next
			ActiveShoppers.Clear()
			Dim currentShopper As Shopper
			For Each currentShopper In Shoppers
				If currentShopper.Active = True Then
					' Pronouns are set on the master shopper before cloning, so the clone carries
					' them.
					currentShopper.SetPronouns()
					ActiveShoppers.Add(CType(currentShopper.Clone, Shopper))
				End If
			Next

		End Sub

		''' <summary>
		''' ActiveShoppingItems is not rebuilt here. After opening, it holds the items read from the
		''' file by ReadElement, with the prices they were saved with.
		''' </summary>
		Private Sub GetActiveElementsAfterOpen()

			Dim item As ShoppingProblem
			Dim currentShopper As Shopper
			ActiveProblems.Clear()
			For Each item In Problems
				If item.Active = True Then
					ActiveProblems.Add(CType(item.Clone, ShoppingProblem))
				End If
			Next
			ActiveShoppers.Clear()
			For Each currentShopper In Shoppers
				If currentShopper.Active = True Then
					currentShopper.SetPronouns()
					ActiveShoppers.Add(CType(currentShopper.Clone, Shopper))
				End If
			Next

		End Sub

		''' <summary>
		''' Produces NumberOfExercises value sets. ShowDuplicates is set when any of them had to be
		''' kept as a duplicate.
		''' </summary>
		Public Overrides Sub GenerateNewData()

			'create a new valueset
			Dim valueSet As ShoppingProblemsValueSet = Nothing
			Dim problemIndex As Integer
			Dim shopperIndex As Integer

			'initialize numeric property values
			Dim lowItems As Integer = NumberOfShoppingItemsLow
			Dim highItems As Integer = NumberOfShoppingItemsHigh
			Dim lowQuantity As Integer = ItemQuantityLow
			Dim highQuantity As Integer = ItemQuantityHigh
			Dim tax As Decimal = SalesTaxRate
			' A zero rate read from a file becomes 1, the lowest value the grid validator accepts.
			If tax = 0D Then tax = 1D
			Dim discountRate As Decimal = Me.Discount
			If discountRate = 0D Then discountRate = 1D

			'verify the minimum values are within range of the maximum value
			lowItems = Utilities.CheckMinValue(lowItems, highItems)
			lowQuantity = Utilities.CheckMinValue(lowQuantity, highQuantity)

			'if there are no active problems, add the first problem as a default
			If ActiveProblems.Count = 0 Then
				' Problems must hold at least one entry here, or this index fails.
				ActiveProblems.Add(CType(Problems(0).Clone, ShoppingProblem))
			End If

			'if there are no active shoppers, add a default shopper
			If ActiveShoppers.Count = 0 Then
				' SetPronouns is not called for this shopper, so all three pronouns are set by
				' hand.
				Dim defaultShopper As New Shopper
				defaultShopper.Name = "Default Shopper"
				defaultShopper.Gender = "male"
				defaultShopper.Active = True
				defaultShopper.ObjectivePronoun = "him"
				defaultShopper.SubjectivePronoun = "he"
				defaultShopper.PossessivePronoun = "his"
				ActiveShoppers.Add(defaultShopper)
			End If

			ValueSets.Clear()
			DuplicateCount = 0
			Dim itemCollection As TCollection(Of ShoppingItem) = Nothing

			'generate the values for the exercise
			For count As Integer = 0 To NumberOfExercises - 1

				'do a loop for duplicate data < 1000 times
				For x As Integer = 0 To 1000

					'create a new valueset 
					valueSet = New ShoppingProblemsValueSet

					'set the initial valueset values from property values
					problemIndex = Utilities.GetRandomInteger(0, ActiveProblems.Count)
					valueSet.ProblemIndex = ActiveProblems(problemIndex).Index
					shopperIndex = Utilities.GetRandomInteger(0, ActiveShoppers.Count)
					' This guards against an out-of-range index. If it fails, the value set keeps
					' no shopper.
					If shopperIndex < ActiveShoppers.Count Then
						valueSet.Shopper = CType(ActiveShoppers(shopperIndex).Clone, Shopper)
					End If
					valueSet.SalesTaxRate = tax
					valueSet.DiscountRate = discountRate

					'create a shopping item collection
					itemCollection = GetShoppingItems(lowItems, highItems, lowQuantity, highQuantity)

					'if the shopping item collection is not nothing or empty, add it to the value set
					If Not itemCollection Is Nothing AndAlso itemCollection.Count <> 0 Then
						valueSet.AddItems(GetShoppingItems(lowItems, highItems, lowQuantity, highQuantity))
					End If

					'calculate the solution
					valueSet.CalculateSolution()

					'exit the loop if the valueset is not a duplicate or increment the duplicate count
					If IsDuplicate(valueSet) = False Then
						ValueSets.Add(valueSet)
						Exit For
					ElseIf x = 1000 Then
						ValueSets.Add(valueSet)
						DuplicateCount += 1
					End If

				Next

			Next

			'set the show duplicates flag to true
			If DuplicateCount > 0 Then
				ShowDuplicates = True
			End If

		End Sub

		Private Function GetShoppingItems(ByVal lowItems As Integer, ByVal highItems As Integer, ByVal lowQuantity As Integer, ByVal highQuantity As Integer) As TCollection(Of ShoppingItem)

			' The upper bound is exclusive, so high is passed as high + 1. For example, low 1 and
			' high 3 gives 1, 2 or 3 items.
			Dim shoppingItemCount As Integer = Utilities.GetRandomInteger(lowItems, highItems + 1)
			Dim itemList As New TCollection(Of ShoppingItem)
			Dim newShoppingItem As ShoppingItem
			Dim listIndex As Integer
			Dim quantity As Integer
			' A scrambled permutation of the active item indexes means no item appears twice in
			' one problem.
			Dim shoppingListIndex As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ActiveShoppingItems.Count)

			'if shoppingItemCount > than activeShoppingItem.Count
			'set shoppingItemCount to default length
			If shoppingItemCount > ActiveShoppingItems.Count Then
				shoppingItemCount = ActiveShoppingItems.Count
			End If

			'add a random number of shopping items to the shopping items collection
			For index As Integer = 0 To shoppingItemCount - 1
				newShoppingItem = New ShoppingItem
				listIndex = shoppingListIndex(index)
				newShoppingItem = CType(ActiveShoppingItems(listIndex).Clone, ShoppingItem)
				' As with the item count, +1 makes the high quantity reachable. Low 1 and high 6
				' gives 1 to 6.
				quantity = Utilities.GetRandomInteger(lowQuantity, highQuantity + 1)
				newShoppingItem.SetQuantity(quantity)
				itemList.Add(newShoppingItem)
			Next

			'return the shopping items
			Return itemList

		End Function

		Private Overloads Function IsDuplicate(ByVal valueSet As ShoppingProblemsValueSet) As Boolean

			'check for a duplicate value set
			For x As Integer = 0 To ValueSets.Count - 1
				' A value set is a duplicate when both the problem and the solution match.
				' Shopper, items and rates are not compared.
				If ValueSets(x).ProblemIndex = valueSet.ProblemIndex And _
				 ValueSets(x).ProblemSolution = valueSet.ProblemSolution Then
					Return True
				End If
			Next
			Return False

		End Function

		Public Sub CreateReferenceList()

			'create a list of all the possible shopping items
			Dim referenceList As New ShoppingPricelist(ActiveShoppingItems)
			referenceList.CreateStructure()
			Me.ReferenceList = referenceList

		End Sub

		Public Sub CreateExercises()

			'*** create Exercises ***
			'add a exercise to the exercises collection for each exercise in the exercise set
			Me.Items.Clear()
			For index As Integer = 0 To ValueSets.Count - 1
				Dim exercise As New ShoppingProblemsExercise(ValueSets(index))
				exercise.ExerciseIndex = index
				Me.Items.Add(exercise)
			Next

		End Sub

		Public Sub CreateStructure()

			'*** create structure ***
			'call the structure method for each exercise
			For Each exercise As ShoppingProblemsExercise In Me.Items
				exercise.CreateStructure()
			Next

		End Sub

		Public Sub RefreshStructure()

			' CreateReferenceList must have run first, so that ReferenceList holds a
			' ShoppingPricelist.
			Dim referenceList As ShoppingPricelist = CType(Me.ReferenceList, ShoppingPricelist)

			'refresh the format of all objects in the exercise
			referenceList.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor)
			referenceList.CalculateDimensions()

			'refresh the structure and format of each exercise based on changes since last refresh
			For Each exercise As ShoppingProblemsExercise In Me.Items
				exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
				exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
			Next

			'set the answer lines
			SetAnswerLines()

			'refresh the dimension again with the width of the answer line
			For Each exercise As ShoppingProblemsExercise In Me.Items
				exercise.CalculateDimensions(ExpandedWidth)
			Next

		End Sub

		Public Sub SetAnswerLines()

			Dim width As Integer
			Dim maxWidth As Integer

			'find the max width
			For Each exercise As ShoppingProblemsExercise In Me.Items
				width = exercise.AcquireAnswerLabelWidth()
				' Every answer line gets the widest label width so the lines align. With no
				' exercises, maxWidth stays 0.
				If width > maxWidth Then
					maxWidth = width
				End If
			Next

			'add the max width
			For Each exercise As ShoppingProblemsExercise In Me.Items
				exercise.AnswerLineWidth = maxWidth
				exercise.SetAnswerLineVisibility(AnswerLine)
			Next

		End Sub

		Public Overrides Sub Shuffle()

			'set textstyles for new random order
			Dim shuffleList As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
			Dim newValueSets As New TCollection(Of ShoppingProblemsValueSet)
			Dim newItemCollection As New ItemCollection
			For index As Integer = 0 To ValueSets.Count - 1
				newValueSets.Add(CType(ValueSets(shuffleList(index)).Clone, ShoppingProblemsValueSet))
				newItemCollection.Add(CType(Items(shuffleList(index)).Clone, Exercise))
			Next

			'empty excercises and re-add in new order
			ValueSets.Clear()
			Items.Clear()
			For Each valueSet As ShoppingProblemsValueSet In newValueSets
				ValueSets.Add(CType(valueSet.Clone, ShoppingProblemsValueSet))
			Next
			For Each shuffledExercise As Exercise In newItemCollection
				Items.Add(CType(shuffledExercise.Clone, Exercise))
			Next

		End Sub

		Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

			If writer Is Nothing Then
				Throw New ArgumentNullException("writer")
			End If

			'write the root element for this exercise type
			writer.WriteStartElement(ElementName, "http://www.zallalor.com")

			'write the properties in the general category of the property grid
			'this include the document element properties
			writer = XmlUtilities.WriteProperties(writer, Me, "General")

			'call the base class implementation of write element
			'this writes the values of the common exercise set properties
			writer = MyBase.WriteElement(writer)

			writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
			'write the value sets to the xml document
			Dim valueSet As ShoppingProblemsValueSet
			For Each valueSet In ValueSets
				writer = valueSet.WriteXml(writer)
			Next
			writer.WriteEndElement()

			writer.WriteStartElement("Problems", "http://www.zallalor.com")
			Dim problem As ShoppingProblem
			For Each problem In Problems
				writer = problem.WriteXml(writer)
			Next
			writer.WriteEndElement()

			writer.WriteStartElement("ShoppingItems", "http://www.zallalor.com")
			Dim currentItem As ShoppingItem
			' Only the active items are written, with their rounded prices, but all shoppers are
			' written. ReadElement reads these items back into ActiveShoppingItems.
			For Each currentItem In ActiveShoppingItems
				writer = currentItem.WriteXml(writer)
			Next
			writer.WriteEndElement()

			writer.WriteStartElement("Shoppers", "http://www.zallalor.com")
			Dim currentShopper As Shopper
			For Each currentShopper In Shoppers
				writer = currentShopper.WriteXml(writer)
			Next
			writer.WriteEndElement()

			writer.WriteEndElement()
			Return writer

		End Function

		Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

			If writer Is Nothing Then
				Throw New ArgumentNullException("writer")
			End If

			'write the root element for the exercise set options
			writer.WriteStartElement("Options", "http://www.zallalor.com")

			'write the properties in the general category of the property grid
			'this include the document element properties
			writer = XmlUtilities.WriteProperties(writer, Me, "General")

			'call the base class implementation of write options
			'this writes the values of the common exercise set properties
			writer = MyBase.WriteOptions(writer)

			writer.WriteStartElement("Problems", "http://www.zallalor.com")
			Dim problem As ShoppingProblem
			For Each problem In Problems
				writer = problem.WriteXml(writer)
			Next
			writer.WriteEndElement()

			'end the options element
			writer.WriteEndElement()

			Return writer

		End Function

		Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

			'exit if the iterator is nothing
			If iterator Is Nothing Then
				Exit Sub
			End If

			'read the common properties
			XmlUtilities.ReadProperties(iterator, Me, "General")

			'call the base class implementation of read element
			MyBase.ReadElement(iterator)

			' Value sets read here are added to the collection without clearing it first.
			Dim valueSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

			'read the ValueSets node and add all child element nodes to a new TCollection object
			If valueSetIterator.Count > 0 Then
				valueSetIterator.MoveNext()
				valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)

				If valueSetIterator.Count > 0 Then
					Dim valueSet As ShoppingProblemsValueSet
					While valueSetIterator.MoveNext
						valueSet = New ShoppingProblemsValueSet
						Dim valueSetParameterIterator As XPathNodeIterator
						valueSetParameterIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
						valueSet.ReadXml(valueSetParameterIterator)
						ValueSets.Add(valueSet)
					End While
				End If
			End If

			'clear the problems list if the options are being replaced from file
			Problems.Clear()

			'retrieve the problems from the read file
			Dim propertyIterator As XPathNodeIterator
			Dim problemIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)
			If problemIterator.Count > 0 Then
				problemIterator.MoveNext()
				problemIterator = problemIterator.Current.SelectChildren(XPathNodeType.Element)
				If problemIterator.Count > 0 Then
					While problemIterator.MoveNext
						Dim problem As New ShoppingProblem
						propertyIterator = problemIterator.Current.SelectChildren(XPathNodeType.Element)
						problem.ReadXml(propertyIterator)
						' The problem text is not read from the file. It is looked up again from
						' the stored index.
						problem.Value = GetProblemValue(problem.Index)
						Problems.Add(problem)
					End While
				End If
			End If

			'retrieve the shopping items from the read file
			ActiveShoppingItems.Clear()
			Dim shoppingItemIterator As XPathNodeIterator
			Dim shoppingItemParameterIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ShoppingItems", "http://www.zallalor.com", True)
			If shoppingItemParameterIterator.Count > 0 Then
				shoppingItemParameterIterator.MoveNext()
				shoppingItemParameterIterator = shoppingItemParameterIterator.Current.SelectChildren(XPathNodeType.Element)
				If shoppingItemParameterIterator.Count > 0 Then
					While shoppingItemParameterIterator.MoveNext
						Dim newItem As New ShoppingItem
						shoppingItemIterator = shoppingItemParameterIterator.Current.SelectChildren(XPathNodeType.Element)
						newItem.ReadXml(shoppingItemIterator)
						ActiveShoppingItems.Add(newItem)
					End While
				End If
			End If

			'clear the shoppers list if the options are being replaced from file
			Shoppers.Clear()

			'retrieve the shoppers from the read file
			Dim shopperIterator As XPathNodeIterator
			Dim shopperParameterIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Shoppers", "http://www.zallalor.com", True)
			If shopperParameterIterator.Count > 0 Then
				shopperParameterIterator.MoveNext()
				shopperParameterIterator = shopperParameterIterator.Current.SelectChildren(XPathNodeType.Element)
				If shopperParameterIterator.Count > 0 Then
					While shopperParameterIterator.MoveNext
						Dim newShopper As New Shopper
						shopperIterator = shopperParameterIterator.Current.SelectChildren(XPathNodeType.Element)
						newShopper.ReadXml(shopperIterator)
						Shoppers.Add(newShopper)
					End While
				End If
			End If

		End Sub

		''' <summary>
		''' Only the general properties, the base options and the problem list are restored here.
		''' Shopping items and shoppers are left as they are.
		''' </summary>
		Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

			'exit if the iterator is nothing
			If iterator Is Nothing Then
				Exit Sub
			End If

			'read the common properties
			XmlUtilities.ReadProperties(iterator, Me, "General")

			'call the base class implementation of read options
			MyBase.ReadOptions(iterator)

			'clear the problems list if the options are being replaced from file
			Problems.Clear()

			'retrieve the problems from the new file
			Dim problemIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)
			' Problems stays empty if the options hold no problems. GenerateNewData then needs
			' Problems(0).
			If problemIterator.Count > 0 Then
				problemIterator.MoveNext()
				problemIterator = problemIterator.Current.SelectChildren(XPathNodeType.Element)
				If problemIterator.Count > 0 Then
					While problemIterator.MoveNext
						Dim problem As New ShoppingProblem
						Dim propertyIterator As XPathNodeIterator = problemIterator.Current.SelectChildren(XPathNodeType.Element)
						problem.ReadXml(propertyIterator)
						problem.Value = GetProblemValue(problem.Index)
						Problems.Add(problem)
					End While
				End If
			End If
		End Sub

		Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

			If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then

				Dim exercise As ShoppingProblemsExercise = CType(item, ShoppingProblemsExercise)

				'** Items.Exercise specific properties ***
				If exercise.Edit() Then 'properties were changed

					'change the text in the answer bank
					AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)

					Return True

				End If

			End If

			Return False

		End Function

		Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean

			Select Case propertyId

				' ButtonEditElement opens the problem selector, Extra1 the shopping items editor,
				' and Extra2 the shoppers editor. All three return True whether or not the dialog
				' was confirmed.
				Case PropertyIdEnumeration.ButtonEditElement

					Using selector As New ProblemSelector(Problems)
					Dim result As DialogResult = selector.ShowDialog()
					If result = DialogResult.OK Then
						' The selector's collection replaces the current one, and the set is
						' regenerated at once so that ActiveProblems follows it.
						_problems = selector.Problems
						ExerciseSetGenerate()
					End If

					End Using

					Return True

				Case PropertyIdEnumeration.ButtonEditElementExtra1

					Using editor As New ShoppingItemsEditor(ShoppingItems)
					Dim result As DialogResult = editor.ShowDialog()
					If result = DialogResult.OK Then
						' GetActiveElements rebuilds ActiveShoppingItems from this new collection
						' during the regeneration.
						_shoppingItems = editor.ShoppingItems
						ExerciseSetGenerate()
					End If

					End Using

					Return True

				Case PropertyIdEnumeration.ButtonEditElementExtra2

					Using editor As New ShoppersEditor(Shoppers)
					Dim result As DialogResult = editor.ShowDialog()
					If result = DialogResult.OK Then
						_shoppers = editor.Shoppers
						ExerciseSetGenerate()
					End If

					End Using

					Return True

			End Select

			Return False

		End Function

		Public Overrides Function Clone() As Object

			'clone the exercise set
			Dim newSet As ShoppingProblems = CType(MemberwiseClone(), ShoppingProblems)

			'clone each data item or class referred to by reference
			newSet._valueSets = CType(ValueSets.Clone, TCollection(Of ShoppingProblemsValueSet))
			' MemberwiseClone leaves _shoppingItems, _activeProblems and _activeShoppers pointing
			' at the same collections as the original. Only these four collections get their own
			' copies.
			newSet._activeShoppingItems = CType(ActiveShoppingItems.Clone, TCollection(Of ShoppingItem))
			newSet._problems = CType(Problems.Clone, TCollection(Of ShoppingProblem))
			newSet._shoppers = CType(Shoppers.Clone, TCollection(Of Shopper))

			'clone the price list
			newSet.ReferenceList = CType(ReferenceList.Clone, ShoppingPricelist)

			'clone the parent class
			newSet = CType(MyBase.Clone(newSet), ShoppingProblems)

			'return the cloned object
			Return newSet

		End Function

#End Region

	End Class

End Namespace
