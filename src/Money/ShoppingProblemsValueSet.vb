' Builds one shopping word problem at a time: a caller sets the problem index, shopper, tax and
' discount rates and items, then calls CalculateSolution, which dispatches on the index to one of
' the private ProblemNNNN routines. Each routine prices the items through ShoppingUtilitiesModule
' and adjusts that cost for change, sales tax or discount as its problem needs. It then picks a
' random wording and writes the question into ProblemText and the currency answer into
' ProblemSolution. Only the index, text and solution travel through WriteXml and ReadXml, so a
' read-back set holds a finished problem rather than the inputs that built it. Clone gives a
' shallow copy whose item collection and shopper are shared with the source.
Namespace Money

    ''' <summary>
    ''' Holds both the inputs of one problem (shopper, rates, items) and its outputs (text and
    ''' solution); the outputs stay as they are until CalculateSolution or ReadXml overwrites them.
    ''' </summary>
    Public Class ShoppingProblemsValueSet
        Implements ICloneable

#Region "Constructors"

        ''' <summary>
        ''' Leaves every field at its initializer: empty text and solution, zero index and rates, no
        ''' shopper and an empty item collection.
        ''' </summary>
        Public Sub New()

        End Sub

#End Region

#Region "Fields"

        ''' <summary>
        ''' Selects the routine in CalculateSolution; a value outside 1000 to 1013 is kept as set
        ''' but is handled there as 1000.
        ''' </summary>
        Private _problemIndex As Integer
        ''' <summary>
        ''' Text and solution start as empty strings, so reading them before any calculation gives
        ''' an empty string rather than Nothing.
        ''' </summary>
        Private _problemText As String = String.Empty
        Private _problemSolution As String = String.Empty

        ''' <summary>
        ''' Supplies the name and pronouns for every wording that mentions a person; it starts as
        ''' Nothing and is not written by WriteXml.
        ''' </summary>
        Private _shopper As Shopper
        ''' <summary>
        ''' Each rate feeds both the cost arithmetic and the percent text shown in the question, so
        ''' the stated rate and the computed answer come from the same value.
        ''' </summary>
        Private _salesTaxRate As Decimal
        Private _discountRate As Decimal
        ''' <summary>
        ''' Starts as an empty collection, so the routines have a collection to read even if
        ''' AddItems is never called; AddItems swaps in the caller's collection rather than copying
        ''' its items.
        ''' </summary>
        Private _items As New MyCollections.TCollection(Of ShoppingItem)
        Private _itemQuantity As Integer

#End Region

#Region "Properties"

        Public Property ProblemIndex() As Integer
            Get
                Return Me._problemIndex
            End Get
            Set(ByVal value As Integer)
                Me._problemIndex = value
            End Set
        End Property

        Public Property ProblemText() As String
            Get
                Return Me._problemText
            End Get
            Set(ByVal value As String)
                Me._problemText = value
            End Set
        End Property

        Public Property ProblemSolution() As String
            Get
                Return Me._problemSolution
            End Get
            Set(ByVal value As String)
                Me._problemSolution = value
            End Set
        End Property

        ''' <summary>
        ''' Must be set before CalculateSolution for indexes 1001 to 1004, 1006, 1007, 1009, 1010,
        ''' 1012 and 1013, whose wordings read its name and pronouns; 1000, 1005, 1008 and 1011
        ''' never touch it.
        ''' </summary>
        Public Property Shopper() As Shopper
            Get
                Return Me._shopper
            End Get
            Set(ByVal value As Shopper)
                Me._shopper = value
            End Set
        End Property

        Public Property SalesTaxRate() As Decimal
            Get
                Return Me._salesTaxRate
            End Get
            Set(ByVal value As Decimal)
                Me._salesTaxRate = value
            End Set
        End Property

        Public Property DiscountRate() As Decimal
            Get
                Return Me._discountRate
            End Get
            Set(ByVal value As Decimal)
                Me._discountRate = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only only in that the reference can't be assigned through this property; callers
        ''' can still change the returned collection, and AddItems replaces it outright.
        ''' </summary>
        Public ReadOnly Property Items() As MyCollections.TCollection(Of ShoppingItem)
            Get
                Return Me._items
            End Get
        End Property

        Public Property ItemQuantity() As Integer
            Get
                Return Me._itemQuantity
            End Get
            Set(ByVal value As Integer)
                Me._itemQuantity = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Keeps a reference to the passed collection and drops the previous one, so changes the
        ''' caller later makes to that collection show up in the next CalculateSolution.
        ''' </summary>
        Public Sub AddItems(ByVal items As MyCollections.TCollection(Of ShoppingItem))
            Me._items = items
        End Sub

        ''' <summary>
        ''' Rebuilds ProblemText and ProblemSolution from the current inputs. Two calls with the
        ''' same inputs can give differently worded text because each routine picks a phrasing at
        ''' random, while the solution comes from the items, the rates and, for change problems, the
        ''' amount CalculateAmountPaid returns.
        ''' </summary>
        Public Sub CalculateSolution()
            ' Indexes form groups: 1000 to 1002 plain total, 1003 and 1004 change, 1005 to 1007
            ' sales tax, 1008 to 1010 discount, 1011 to 1013 discount plus tax; within a group the
            ' answer is computed the same way and only the sentence shape differs.
            Select Case Me.ProblemIndex
                Case 1000
                    Me.Problem1000()
                Case 1001
                    Me.Problem1001()
                Case 1002
                    Me.Problem1002()
                Case 1003
                    Me.Problem1003()
                Case 1004
                    Me.Problem1004()
                Case 1005
                    Me.Problem1005()
                Case 1006
                    Me.Problem1006()
                Case 1007
                    Me.Problem1007()
                Case 1008
                    Me.Problem1008()
                Case 1009
                    Me.Problem1009()
                Case 1010
                    Me.Problem1010()
                Case 1011
                    Me.Problem1011()
                Case 1012
                    Me.Problem1012()
                Case 1013
                    Me.Problem1013()
                ' Any unlisted index, including the default 0, falls back to the plain total-cost
                ' problem; ProblemIndex itself is not changed, so WriteXml still writes the
                ' original value.
                Case Else
                    Me.Problem1000()
            End Select
        End Sub

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Writes one valueSet element whose three attributes come in a fixed order that ReadXml
        ''' depends on. Shopper, rates and items are not written, so they must be set again before
        ''' recalculating a read-back set. Returns the same writer for chaining; a Nothing writer is
        ''' returned with nothing written.
        ''' </summary>
        Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                ' The index is formatted with the invariant culture so it reads back the same
                ' under any machine locale.
                writer.WriteAttributeString("problemIndex", Me.ProblemIndex.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("problemText", Me.ProblemText)
                writer.WriteAttributeString("problemSolution", Me.ProblemSolution)
                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Expects the iterator's current node to be a valueSet element and reads its attributes by
        ''' position, not by name: index, then text, then solution, the order WriteXml emits. A
        ''' Nothing iterator leaves the set unchanged.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                iterator.Current.MoveToFirstAttribute()
                ' Parsing goes through the invariant-culture helper to match the invariant
                ' formatting used in WriteXml.
                Me.ProblemIndex = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.ProblemText = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Me.ProblemSolution = iterator.Current.Value
            End If
        End Sub

#End Region

#Region "ICloneable Members"

        ''' <summary>
        ''' MemberwiseClone copies each field, so the clone has its own index, text, solution and
        ''' rates but points at the same Shopper and the same item collection; AddItems on the clone
        ''' replaces only its own reference, while editing items inside the shared collection
        ''' affects both.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(Me.MemberwiseClone, ShoppingProblemsValueSet)
        End Function

#End Region

#Region "Problems"

        ''' <summary>
        ''' Plain total with no shopper, tax or discount: the answer is the currency form of
        ''' CalculateTotalItemsCost, and the question is a fixed sentence around the item list.
        ''' </summary>
        Private Sub Problem1000()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)

            Me.ProblemText = "What is the total cost of " & itemsString & "?"
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(itemsCost)
        End Sub

        ''' <summary>
        ''' Same answer as Problem1000, phrased as a conditional question about the shopper; the
        ''' chosen ending follows the item list directly, which is why each one starts with a comma.
        ''' </summary>
        Private Sub Problem1001()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            Dim askString As String = String.Empty

            ' Only results 0, 1 and 2 match a case; any other result leaves askString empty and
            ' the text ends right after the item list. The same holds for every random pick below.
            Select Case Math.Utilities.GetRandomInteger(0, 3)
                Case 0
                    askString = ", how much would it cost " & Me.Shopper.ObjectivePronoun & "?"
                Case 1
                    askString = ", how much would " & Me.Shopper.SubjectivePronoun & " have to pay?"
                Case 2
                    askString = ", how much money would " & Me.Shopper.SubjectivePronoun & " need?"
            End Select

            ' The sentence opens with If and the shopper's name; askString supplies the closing
            ' clause and the question mark.
            Me.ProblemText = "If " & Me.Shopper.Name & " wanted to buy " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(itemsCost)
        End Sub

        ''' <summary>
        ''' Same answer again, phrased as a statement about the shopper followed by a separate
        ''' question sentence, which is why each ending starts with a period.
        ''' </summary>
        Private Sub Problem1002()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            Dim askString As String = String.Empty

            Select Case Math.Utilities.GetRandomInteger(0, 3)
                Case 0
                    askString = ". How much will it cost " & Me.Shopper.ObjectivePronoun & "?"
                Case 1
                    askString = ". How much will " & Me.Shopper.SubjectivePronoun & " have to pay?"
                Case 2
                    askString = ". How much money will " & Me.Shopper.SubjectivePronoun & " need?"
            End Select

            Me.ProblemText = Me.Shopper.Name & " wants to buy " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(itemsCost)
        End Sub

        ''' <summary>
        ''' Change problem: the amount paid comes from CalculateAmountPaid on the items cost, the
        ''' answer is CalculateChange of cost and paid, and the paid figure is printed in the
        ''' question so the reader has both numbers. For a cost of 7.40 and 10.00 paid, the text
        ''' shows 10.00 and, if CalculateChange returns the difference, the solution is the currency
        ''' form of 2.60.
        ''' </summary>
        Private Sub Problem1003()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            ' Computed once and reused both for the change and in every wording, so the amount
            ' printed and the amount used always agree.
            Dim amountPaid As Decimal = ShoppingUtilitiesModule.CalculateAmountPaid(itemsCost)
            Dim change As Decimal = ShoppingUtilitiesModule.CalculateChange(itemsCost, amountPaid)
            Dim askString As String = String.Empty

            ' Four wordings here, so the range passed is wider than in the two- and three-wording
            ' routines.
            Select Case Math.Utilities.GetRandomInteger(0, 4)
                Case 0
                    askString = ", what will " & Me.Shopper.PossessivePronoun & " change be if " & Me.Shopper.SubjectivePronoun & " pays " & ShoppingUtilitiesModule.ToCurrencyString(amountPaid) & "?"
                Case 1
                    askString = ", how much change will " & Me.Shopper.SubjectivePronoun & " get back from " & ShoppingUtilitiesModule.ToCurrencyString(amountPaid) & "?"
                Case 2
                    askString = ", how much money will " & Me.Shopper.SubjectivePronoun & " get back if " & Me.Shopper.SubjectivePronoun & " pays " & ShoppingUtilitiesModule.ToCurrencyString(amountPaid) & "?"
                Case 3
                    askString = ", and if " & Me.Shopper.SubjectivePronoun & " had " & ShoppingUtilitiesModule.ToCurrencyString(amountPaid) & ", how much money will " & Me.Shopper.SubjectivePronoun & " have left?"
            End Select

            Me.ProblemText = "If " & Me.Shopper.Name & " buys " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(change)
        End Sub

        ''' <summary>
        ''' Same change calculation as Problem1003, in the statement-then-question form, so each
        ''' ending starts with a period.
        ''' </summary>
        Private Sub Problem1004()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            Dim amountPaid As Decimal = ShoppingUtilitiesModule.CalculateAmountPaid(itemsCost)
            Dim change As Decimal = ShoppingUtilitiesModule.CalculateChange(itemsCost, amountPaid)
            Dim askString As String = String.Empty

            Select Case Math.Utilities.GetRandomInteger(0, 4)
                Case 0
                    askString = ". What will " & Me.Shopper.PossessivePronoun & " change be if " & Me.Shopper.SubjectivePronoun & " pays " & ShoppingUtilitiesModule.ToCurrencyString(amountPaid) & "?"
                Case 1
                    askString = ". How much change will " & Me.Shopper.SubjectivePronoun & " get back from " & ShoppingUtilitiesModule.ToCurrencyString(amountPaid) & "?"
                Case 2
                    askString = ". How much money will " & Me.Shopper.SubjectivePronoun & " get back if " & Me.Shopper.SubjectivePronoun & " pays " & ShoppingUtilitiesModule.ToCurrencyString(amountPaid) & "?"
                Case 3
                    askString = ". If " & Me.Shopper.SubjectivePronoun & " had " & ShoppingUtilitiesModule.ToCurrencyString(amountPaid) & ", how much money will " & Me.Shopper.SubjectivePronoun & " have left?"
            End Select

            Me.ProblemText = Me.Shopper.Name & " purchases " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(change)
        End Sub

        ''' <summary>
        ''' Tax is computed on the full items cost and added to it, with the rate shown as a percent
        ''' from the same SalesTaxRate. If CalculateSalesTax returned 0.80 on 10.00, the solution
        ''' would be the currency form of 10.80.
        ''' </summary>
        Private Sub Problem1005()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim salesTaxString As String = String.Empty
            Dim salesTax As Decimal
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            salesTax = ShoppingUtilitiesModule.CalculateSalesTax(Me.SalesTaxRate, itemsCost)
            Dim totalCost As Decimal = itemsCost + salesTax
            salesTaxString = ShoppingUtilitiesModule.ToPercentString(Me.SalesTaxRate)
            Dim askString As String = String.Empty

            ' Two wordings only, both stating the tax rate and asking for the taxed total.
            Select Case Math.Utilities.GetRandomInteger(0, 2)
                Case 0
                    askString = " if there is a " & salesTaxString & " sales tax?"
                Case 1
                    askString = " if the sales tax is " & salesTaxString & "?"
            End Select

            Me.ProblemText = "What is the total cost of " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(totalCost)
        End Sub

        ''' <summary>
        ''' Taxed total exactly as in Problem1005, in the conditional shopper form.
        ''' </summary>
        Private Sub Problem1006()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim salesTaxString As String = String.Empty
            Dim salesTax As Decimal
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            salesTax = ShoppingUtilitiesModule.CalculateSalesTax(Me.SalesTaxRate, itemsCost)
            Dim totalCost As Decimal = itemsCost + salesTax
            salesTaxString = ShoppingUtilitiesModule.ToPercentString(Me.SalesTaxRate)
            Dim askString As String = String.Empty

            Select Case Math.Utilities.GetRandomInteger(0, 3)
                Case 0
                    askString = ", how much would it cost " & Me.Shopper.ObjectivePronoun & " if " & Me.Shopper.SubjectivePronoun & " also had to pay a " & salesTaxString & " sales tax?"
                Case 1
                    askString = ", how much would " & Me.Shopper.SubjectivePronoun & " have to pay if there was a " & salesTaxString & " sales tax?"
                Case 2
                    askString = ", how much money would " & Me.Shopper.SubjectivePronoun & " need if the sales tax was " & salesTaxString & "?"
            End Select

            Me.ProblemText = "If " & Me.Shopper.Name & " wanted to buy " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(totalCost)
        End Sub

        ''' <summary>
        ''' Taxed total exactly as in Problem1005, in the statement-then-question form.
        ''' </summary>
        Private Sub Problem1007()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim salesTaxString As String = String.Empty
            Dim salesTax As Decimal
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            salesTax = ShoppingUtilitiesModule.CalculateSalesTax(Me.SalesTaxRate, itemsCost)
            Dim totalCost As Decimal = itemsCost + salesTax
            salesTaxString = ShoppingUtilitiesModule.ToPercentString(Me.SalesTaxRate)
            Dim askString As String = String.Empty

            Select Case Math.Utilities.GetRandomInteger(0, 3)
                Case 0
                    askString = ". How much would it cost " & Me.Shopper.ObjectivePronoun & " if " & Me.Shopper.SubjectivePronoun & " also had to pay a " & salesTaxString & " sales tax?"
                Case 1
                    askString = ". How much would " & Me.Shopper.SubjectivePronoun & " have to pay if there was a " & salesTaxString & " sales tax?"
                Case 2
                    askString = ". How much money would " & Me.Shopper.SubjectivePronoun & " need if the sales tax was " & salesTaxString & "?"
            End Select

            Me.ProblemText = Me.Shopper.Name & " purchases " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(totalCost)
        End Sub

        ''' <summary>
        ''' Discount problem with no tax: the discount amount is subtracted from the items cost. If
        ''' CalculateDiscount returned 2.00 on 20.00, the solution would be the currency form of
        ''' 18.00.
        ''' </summary>
        Private Sub Problem1008()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            Dim discount As Decimal = ShoppingUtilitiesModule.CalculateDiscount(Me.DiscountRate, itemsCost)
            Dim totalCost As Decimal = itemsCost - discount

            Dim discountString As String = ShoppingUtilitiesModule.ToPercentString(Me.DiscountRate)
            Dim askString As String = String.Empty

            ' Both phrasings present the same DiscountRate, either as a discount or as a percent
            ' off the regular price.
            Select Case Math.Utilities.GetRandomInteger(0, 2)
                Case 0
                    askString = " if there is a " & discountString & " discount?"
                Case 1
                    askString = " if the items are on sale for " & discountString & " off the regular price?"
            End Select

            Me.ProblemText = "What is the total cost of " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(totalCost)
        End Sub

        ''' <summary>
        ''' Discounted total exactly as in Problem1008, in the conditional shopper form.
        ''' </summary>
        Private Sub Problem1009()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            Dim discount As Decimal = ShoppingUtilitiesModule.CalculateDiscount(Me.DiscountRate, itemsCost)
            Dim totalCost As Decimal = itemsCost - discount

            Dim discountString As String = ShoppingUtilitiesModule.ToPercentString(Me.DiscountRate)
            Dim askString As String = String.Empty

            Select Case Math.Utilities.GetRandomInteger(0, 3)
                Case 0
                    askString = ", how much would it cost " & Me.Shopper.ObjectivePronoun & " if there was a " & discountString & " discount?"
                Case 1
                    askString = ", how much would " & Me.Shopper.SubjectivePronoun & " have to pay if the items were on sale for " & discountString & " off the regular price?"
                Case 2
                    askString = ", how much money would " & Me.Shopper.SubjectivePronoun & " need if the items were reduced by " & discountString & "?"
            End Select


            Me.ProblemText = "If " & Me.Shopper.Name & " wanted to buy " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(totalCost)
        End Sub

        ''' <summary>
        ''' Discounted total exactly as in Problem1008, in the statement-then-question form.
        ''' </summary>
        Private Sub Problem1010()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            Dim discount As Decimal = ShoppingUtilitiesModule.CalculateDiscount(Me.DiscountRate, itemsCost)
            Dim totalCost As Decimal = itemsCost - discount

            Dim discountString As String = ShoppingUtilitiesModule.ToPercentString(Me.DiscountRate)
            Dim askString As String = String.Empty

            Select Case Math.Utilities.GetRandomInteger(0, 3)
                Case 0
                    askString = ". How much would it cost " & Me.Shopper.ObjectivePronoun & " if there was a " & discountString & " discount?"
                Case 1
                    askString = ". How much would " & Me.Shopper.SubjectivePronoun & " have to pay if the items were on sale for " & discountString & " off the regular price?"
                Case 2
                    askString = ". How much money would " & Me.Shopper.SubjectivePronoun & " need if the items were reduced by " & discountString & "?"
            End Select

            Me.ProblemText = Me.Shopper.Name & " purchases " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(totalCost)
        End Sub

        ''' <summary>
        ''' Combined problem: the discount comes off first and the sales tax is then computed on the
        ''' discounted cost, not the original. Tracing it, items of 20.00 with a discount amount of
        ''' 2.00 leave 18.00; if CalculateSalesTax returns 1.08 on 18.00, the total is 19.08, a
        ''' different figure from taxing the undiscounted 20.00.
        ''' </summary>
        Private Sub Problem1011()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim salesTaxString As String
            Dim salesTax As Decimal
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            Dim discount As Decimal = ShoppingUtilitiesModule.CalculateDiscount(Me.DiscountRate, itemsCost)
            Dim discountedItemsCost As Decimal = itemsCost - discount
            ' The tax base is the discounted cost; Problem1012 and Problem1013 use the same order,
            ' so the three routines must change together to keep their answers consistent.
            salesTax = ShoppingUtilitiesModule.CalculateSalesTax(Me.SalesTaxRate, discountedItemsCost)
            Dim totalCost As Decimal = discountedItemsCost + salesTax
            salesTaxString = ShoppingUtilitiesModule.ToPercentString(Me.SalesTaxRate)
            Dim discountString As String = ShoppingUtilitiesModule.ToPercentString(Me.DiscountRate)
            Dim askString As String = String.Empty

            Select Case Math.Utilities.GetRandomInteger(0, 2)
                Case 0
                    askString = " if there is a " & discountString & " discount as well as a " & salesTaxString & " sales tax?"
                Case 1
                    ' Both phrasings state the discount before the tax, matching the order the
                    ' arithmetic applies them.
                    askString = " if the items are on sale for " & discountString & " off the regular price and there is a sales tax of " & salesTaxString & "?"
            End Select

            Me.ProblemText = "What is the total cost of " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(totalCost)
        End Sub

        ''' <summary>
        ''' Discount-then-tax total exactly as in Problem1011, in the conditional shopper form.
        ''' </summary>
        Private Sub Problem1012()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim salesTaxString As String
            Dim salesTax As Decimal
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            Dim discount As Decimal = ShoppingUtilitiesModule.CalculateDiscount(Me.DiscountRate, itemsCost)
            Dim discountedItemsCost As Decimal = itemsCost - discount
            salesTax = ShoppingUtilitiesModule.CalculateSalesTax(Me.SalesTaxRate, discountedItemsCost)
            Dim totalCost As Decimal = discountedItemsCost + salesTax
            salesTaxString = ShoppingUtilitiesModule.ToPercentString(Me.SalesTaxRate)
            Dim discountString As String = ShoppingUtilitiesModule.ToPercentString(Me.DiscountRate)
            Dim askString As String = String.Empty

            ' Every wording states both rates, so the question always carries all numbers needed
            ' to reach totalCost.
            Select Case Math.Utilities.GetRandomInteger(0, 3)
                Case 0
                    askString = ", how much would it cost " & Me.Shopper.ObjectivePronoun & " if there was a " & discountString & " discount as well as a " & salesTaxString & " sales tax?"
                Case 1
                    askString = ", how much would " & Me.Shopper.SubjectivePronoun & " have to pay if the items were on sale for " & discountString & " off the regular price and there was a sales tax of " & salesTaxString & "?"
                Case 2
                    askString = ", how much money would " & Me.Shopper.SubjectivePronoun & " need if the items were reduced by " & discountString & " and there was also a " & salesTaxString & " sales tax?"
            End Select


            Me.ProblemText = "If " & Me.Shopper.Name & " wanted to buy " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(totalCost)
        End Sub

        ''' <summary>
        ''' Discount-then-tax total exactly as in Problem1011, in the statement-then-question form.
        ''' </summary>
        Private Sub Problem1013()
            Dim itemsString As String = ShoppingUtilitiesModule.GetItemsString(Me.Items)
            Dim salesTaxString As String
            Dim salesTax As Decimal
            Dim itemsCost As Decimal = ShoppingUtilitiesModule.CalculateTotalItemsCost(Me.Items)
            Dim discount As Decimal = ShoppingUtilitiesModule.CalculateDiscount(Me.DiscountRate, itemsCost)
            Dim discountedItemsCost As Decimal = itemsCost - discount
            salesTax = ShoppingUtilitiesModule.CalculateSalesTax(Me.SalesTaxRate, discountedItemsCost)
            ' The answer is the discounted cost plus tax on that discounted cost, the same figure
            ' the other two combined routines produce for equal inputs.
            Dim totalCost As Decimal = discountedItemsCost + salesTax
            salesTaxString = ShoppingUtilitiesModule.ToPercentString(Me.SalesTaxRate)
            Dim discountString As String = ShoppingUtilitiesModule.ToPercentString(Me.DiscountRate)
            Dim askString As String = String.Empty

            Select Case Math.Utilities.GetRandomInteger(0, 3)
                Case 0
                    askString = ". How much would it cost " & Me.Shopper.ObjectivePronoun & " if there was a " & discountString & " discount as well as a " & salesTaxString & " sales tax?"
                Case 1
                    askString = ". How much would " & Me.Shopper.SubjectivePronoun & " have to pay if the items were on sale for " & discountString & " off the regular price and there was a sales tax of " & salesTaxString & "?"
                Case 2
                    askString = ". How much money would " & Me.Shopper.SubjectivePronoun & " need if the items were reduced by " & discountString & " and there was also a " & salesTaxString & " sales tax?"
            End Select


            Me.ProblemText = Me.Shopper.Name & " purchases " & itemsString & askString
            Me.ProblemSolution = ShoppingUtilitiesModule.ToCurrencyString(totalCost)
        End Sub

#End Region

    End Class

End Namespace
