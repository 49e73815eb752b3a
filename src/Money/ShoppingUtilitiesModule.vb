' Helpers for shopping word problems: they build English phrases for item lists, articles, small
' numbers and percentages, and they do the Decimal money arithmetic for totals, tax, discount,
' payment and change. They also load and check XML files and supply default items, shoppers and
' question templates. The arithmetic functions pass results along by value: a total from
' CalculateTotalItemsCost can feed CalculateSalesTax, CalculateDiscount and CalculateAmountPaid,
' and CalculateChange takes that total and a payment. ToPercentString reuses NumberToWords.
' CalculateAmountPaid and ToPercentString draw from Utilities.GetRandomInteger, so repeated calls
' with the same input can return different results.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Math

Namespace Money

    ''' <summary>
    ''' Because this is a Friend Module, its members are shared, need no instance, and can be
    ''' reached only from within this assembly.
    ''' </summary>
    Friend Module ShoppingUtilitiesModule

        ''' <summary>
        ''' Gets the item string.
        ''' </summary>
        ''' <param name="items">The items.</param>
        Public Function GetItemsString(ByVal items As TCollection(Of ShoppingItem)) As String
            ' Joins each item's ItemString into an English list, with the connector chosen by the
            ' item count.
            Dim strItemsString As New Text.StringBuilder

            ' Two items get a bare " and " with no comma. Three or more get commas and a final ",
            ' and ". An empty collection falls into Case Else, where the loop runs from 0 to -1
            ' and never executes, so the result is an empty string.
            Select Case items.Count
                Case 1
                    strItemsString.Append(items(0).ItemString)
                Case 2
                    strItemsString.Append(items(0).ItemString)
                    strItemsString.Append(" and ")
                    strItemsString.Append(items(1).ItemString)
                Case Else
                    ' Worked example with three items a, b, c: i=0 is Count-3 and appends ", ",
                    ' i=1 is Count-2 and appends ", and ", and i=2 is the last item and appends
                    ' nothing, giving "a, and b"… correctly "a, b, and c".
                    For i As Integer = 0 To items.Count - 1
                        strItemsString.Append(items(i).ItemString)
                        Select Case i
                            ' This branch is empty on purpose, so nothing follows the last item.
                            ' It must come before the Count-2 case so the last index never gets a
                            ' separator.
                            Case items.Count - 1
                            Case items.Count - 2
                                strItemsString.Append(", and ")
                            Case Else
                                strItemsString.Append(", ")
                        End Select
                    Next i
            End Select
            Return strItemsString.ToString
        End Function

        ''' <summary>
        ''' Gets the article.
        ''' </summary>
        ''' <param name="word">The word.</param>
        Public Function GetArticle(ByVal word As String) As String
            ' Trim is called on the word, so Nothing throws a NullReferenceException here.
            ' Whitespace-only or empty input returns an empty article.
            If word.Trim = String.Empty Then
                Return String.Empty
            End If

            ' The test looks only at the first character of the untrimmed word, so a leading space
            ' gives "a". The Case match is against lowercase vowels only, so "Apple" gives "a"
            ' while "apple" gives "an".
            Select Case word.Substring(0, 1)
                Case "a", "e", "i", "o", "u"
                    Return "an"
                Case Else
                    Return "a"
            End Select
        End Function

        ''' <summary>
        ''' Numbers to words.
        ''' </summary>
        ''' <param name="number">The number.</param>
        ''' <remarks>
        ''' Converts the numbers one to nineteen into words.
        ''' </remarks>
        Public Function NumberToWords(ByVal number As Integer) As String
            ' Zero maps to an empty string. Negative numbers and numbers of 20 or more come back
            ' as digits through CStr, so 25 returns "25".
            Select Case number
                Case 0
                    Return String.Empty
                Case 1 To 19
                    Dim oneDigitNumbers() As String = _
                        {"one", "two", "three", "four", "five", "six", "seven", "eight", _
                        "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", _
                        "sixteen", "seventeen", "eighteen", "nineteen"}
                    ' The array starts at "one", so the index is number - 1. For example, 7 reads
                    ' element 6, which is "seven".
                    Return oneDigitNumbers(number - 1)
                Case Else
                    Return CStr(number)
            End Select
        End Function

        ''' <summary>
        ''' Calculates the total items cost.
        ''' </summary>
        ''' <param name="items">The items.</param>
        Public Function CalculateTotalItemsCost(ByVal items As TCollection(Of ShoppingItem)) As Decimal
            ' A Decimal starts at zero, so an empty collection returns 0. Each item adds its
            ' UnitPrice times its Quantity, for example 3 at 1.50 adds 4.50.
            Dim totalCost As Decimal
            For Each item As ShoppingItem In items
                totalCost += item.UnitPrice * item.Quantity
            Next
            Return totalCost
        End Function

        ''' <summary>
        ''' Calculates the amount paid.
        ''' </summary>
        ''' <param name="totalCost">The total cost.</param>
        Public Function CalculateAmountPaid(ByVal totalCost As Decimal) As Decimal
            ' Rounds the total to the nearest multiple of 5 or 10 and then adds one more step, so
            ' the payment is always above the total.
            Dim amountPaid As Decimal
            ' Result 0 picks the 5-step and result 1 picks the 10-step. For any other result
            ' amountPaid keeps its Decimal default of zero.
            Select Case Utilities.GetRandomInteger(0, 2)
                Case 0
                    ' CInt rounds to the nearest integer with ties to even. Example: 12.30 / 5 =
                    ' 2.46 rounds to 2, times 5 is 10, plus 5 gives 15. Because rounding moves the
                    ' value down by at most half a step, the result is always at least the total
                    ' plus 2.50.
                    amountPaid = _
                           (CInt(totalCost / 5) * 5) + 5
                Case 1
                    ' Same rule with a 10-step. Example: 12.30 / 10 = 1.23 rounds to 1, giving 10
                    ' + 10 = 20. The result is always at least the total plus 5.
                    amountPaid = _
                        (CInt(totalCost / 10) * 10) + 10
            End Select
            Return amountPaid
        End Function

        ''' <summary>
        ''' Calculates the change.
        ''' </summary>
        ''' <param name="totalCost">The total cost.</param>
        ''' <param name="amountPaid">The amount paid.</param>
        Public Function CalculateChange(ByVal totalCost As Decimal, ByVal amountPaid As Decimal) As Decimal
            ' The result is positive when the payment exceeds the total. With the payment from
            ' CalculateAmountPaid it is at least 2.50.
            Return amountPaid - totalCost
        End Function

        ''' <summary>
        ''' Calculates the sales tax.
        ''' </summary>
        ''' <param name="salesTaxRate">The sales tax rate.</param>
        ''' <param name="totalcost">The total cost.</param>
        Public Function CalculateSalesTax(ByVal salesTaxRate As Decimal, ByVal totalcost As Decimal) As Decimal
            ' The rate is a percentage, so it is scaled by 0.01. The math is done in Double and
            ' converted back to Decimal, which can add binary fraction error before rounding.
            ' Example: 20 at 7.5 gives 20 * 0.075 = 1.5.
            Dim salesTax As Decimal = CDec( _
                CDbl(totalcost) * _
                    (CDbl(salesTaxRate) * 0.01))
            ' Math.Round with two places uses ties-to-even on the Decimal, giving cents. 1.5
            ' becomes 1.50.
            Return System.Math.Round(salesTax, 2)
        End Function

        ''' <summary>
        ''' Calculates the discount.
        ''' </summary>
        ''' <param name="discount">The Discount.</param>
        ''' <param name="totalcost">The total cost.</param>
        Public Function CalculateDiscount(ByVal discount As Decimal, ByVal totalcost As Decimal) As Decimal
            ' Returns only the amount taken off, not the reduced total. The percentage is applied
            ' through Double exactly as in CalculateSalesTax, so 10% of 30 gives 3.
            Dim discountAmount As Decimal = CDec( _
                CDbl(totalcost) * _
                    (CDbl(discount) * 0.01))
            ' Rounded to cents using the same ties-to-even rule as the sales tax.
            Return System.Math.Round(discountAmount, 2)
        End Function

        ''' <summary>
        ''' To currency string.
        ''' </summary>
        ''' <param name="value">The value.</param>
        Public Function ToCurrencyString(ByVal value As Decimal) As String
            ' The "C" format uses the current culture's currency symbol, separators and decimal
            ' places, so the output depends on the machine's regional settings.
            Return value.ToString("C", Globalization.CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' To percent string.
        ''' </summary>
        ''' <param name="value">The value.</param>
        Public Function ToPercentString(ByVal value As Decimal) As String
            ' Fractional values always use the numeric form. Whole values randomly use either the
            ' numeric form or words.
            Dim percentString As String = String.Empty

            ' Whether a value counts as fractional is decided by Utilities.IsFractional. Only the
            ' non-fractional branch converts to Integer.
            Dim fractional As Boolean = Utilities.IsFractional(value)
            If fractional Then
                percentString = Utilities.NumberToCurrentCultureFormat(value) & My.Resources.SymbolPercent
            Else
                ' Result 0 gives the numeric form and result 1 the worded form. For any other
                ' result percentString stays an empty string.
                Select Case Utilities.GetRandomInteger(0, 2)
                    Case 0
                        percentString = Utilities.NumberToCurrentCultureFormat(value) & My.Resources.SymbolPercent
                    Case 1
                        ' The value is whole here, so CInt does not round it. Values from 20 up
                        ' come back as digits from NumberToWords, for example "25 percent", while
                        ' 8 gives "eight percent".
                        Dim cellValue As Integer = CInt(value)
                        percentString = NumberToWords(cellValue) & " percent"
                End Select
            End If

            Return percentString
        End Function

        ''' <summary>
        ''' Verifies the file path.
        ''' </summary>
        ''' <param name="filePath">The file path.</param>
        Public Function VerifyFilePath(ByVal filePath As String) As String
            ' In Visual Basic, comparing Nothing to String.Empty with = is True, so a Nothing path
            ' also returns an empty string here.
            If filePath = String.Empty Then
                Return String.Empty
            End If

            ' An empty return means "no usable file"; otherwise the path is handed back unchanged.
            ' File.Exists returns False when the path is invalid or access is denied, rather than
            ' throwing.
            If IO.File.Exists(filePath) = False Then
                Return String.Empty
            End If
            Return filePath
        End Function

        ''' <summary>
        ''' Gets the XML document.
        ''' </summary>
        ''' <param name="filePath">The file path.</param>
        Public Function GetXmlDocument(ByVal filePath As String) As Xml.XmlDocument
            ' Returns Nothing whenever the file cannot be opened or parsed, so callers must check
            ' for Nothing before using the result.
            Dim xdoc As New Xml.XmlDocument
            ' Setting XmlResolver to Nothing stops Load from fetching external DTDs or entities
            ' referenced by the file.
            xdoc.XmlResolver = Nothing
            Dim fs As IO.Stream
            Try
                ' FileShare.None takes an exclusive hold while reading. If another handle has the
                ' file open, Open throws an IOException, which is caught below and returns
                ' Nothing. The catch blocks are checked in order, so the derived exception types
                ' (ArgumentNull, ArgumentOutOfRange, DirectoryNotFound, PathTooLong, FileNotFound)
                ' must stay ahead of ArgumentException and IOException. Exceptions not listed,
                ' such as SecurityException, propagate to the caller.
                fs = IO.File.Open(filePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            Catch argNullEx As ArgumentNullException
                'filePath was nothing
                Return Nothing
            Catch argOutEx As ArgumentOutOfRangeException
                'an invalid mode or access value was given
                Return Nothing
            Catch argEx As ArgumentException
                'filePath was empty or contained invalid characters
                Return Nothing
            Catch authEx As UnauthorizedAccessException
                'we don't have permissions to load this file
                Return Nothing
            Catch notSupEx As NotSupportedException
                'filePath was in an invalid format
                Return Nothing
            Catch dirNotFound As IO.DirectoryNotFoundException
                'directory not found
                Return Nothing
            Catch longpathEx As IO.PathTooLongException
                'path too long
                Return Nothing
            Catch fileNotFoundEx As IO.FileNotFoundException
                'file not found
                Return Nothing
            Catch ioEx As IO.IOException
                'an I/O error occurred, for example,
                '   disk is not ready,
                '   file is locked, already opened, or possibly existing on a read-only volume
                Return Nothing
            End Try
            Try
                ' Only XmlException is caught while parsing. On that path the stream is closed
                ' before returning Nothing.
                xdoc.Load(fs)
            Catch xmlEx As Xml.XmlException
                'doc was not XML or not well-formed
                fs.Close()
                Return Nothing
            End Try
            ' The stream is closed once Load has read everything, so the returned document keeps
            ' no hold on the file.
            fs.Close()
            Return xdoc
        End Function

        ''' <summary>
        ''' Determines whether the file is of the given file type.
        ''' </summary>
        ''' <param name="navigator">The navigator.</param>
        ''' <param name="matchFileType">Type of the match file.</param>
        Public Function FileIsMatch(ByVal navigator As Xml.XPath.XPathNavigator, ByVal matchFileType As String) As Boolean
            ' Searches the whole tree, including the navigator's own node because matchSelf is
            ' True, for an element named Info in that namespace URI. Only the first match is used.
            Dim infoSection As Xml.XPath.XPathNodeIterator = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)
            infoSection.MoveNext()
            ' Takes only the element children of that Info node; text and comment nodes are
            ' skipped.
            Dim infoItems As Xml.XPath.XPathNodeIterator = infoSection.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            Dim fileType As String = String.Empty
            If infoItems.Count > 0 Then
                ' Every child is visited, so if several are named fileType, the value of the last
                ' one wins. Value is the concatenated text of the element.
                Do While infoItems.MoveNext
                    ' Name is the qualified name, so a prefixed element such as p:fileType does
                    ' not match the Case below.
                    Dim itemName As String = infoItems.Current.Name
                    Select Case itemName
                        Case "fileType"
                            fileType = infoItems.Current.Value
                    End Select
                Loop
            End If
            ' The comparison is an exact string match against matchFileType, with no trimming.
            If fileType <> matchFileType Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Gets the problem value.
        ''' </summary>
        ''' <param name="index">The index.</param>
        Public Function GetProblemValue(ByVal index As Integer) As String
            ' Indices 1000 to 1013 fall into groups: 1000 to 1002 ask for a cost, 1003 to 1004 for
            ' change, 1005 to 1007 cost with tax, 1008 to 1010 with discount, and 1011 to 1013
            ' with both. The templates contain the literal letters n and x, which this module does
            ' not replace.
            Select Case index
                Case 1000
                    Return "What is the total cost of x items?"
                Case 1001
                    Return "If n wanted to buy x items, how much would it cost?"
                Case 1002
                    Return "n wants to purchase x items. How much will it cost?"
                Case 1003
                    Return "If n buys x items, how much change?"
                Case 1004
                    Return "n purchases x items. How much change?"
                Case 1005
                    Return "What is the total cost of x items with sales tax?"
                Case 1006
                    Return "If n wanted to buy x items, how much would it cost with tax?"
                Case 1007
                    Return "n purchases x items. How much will it cost with tax?"
                Case 1008
                    Return "What is the total cost of x items with discount?"
                Case 1009
                    Return "If n wanted to buy x items, how much would it cost with discount?"
                Case 1010
                    Return "n purchases x items. How much will it cost with discount?"
                Case 1011
                    Return "What is the total cost of x items with discount and tax?"
                Case 1012
                    Return "If n wanted to buy x items, how much would it cost with discount and tax?"
                Case 1013
                    Return "n purchases x items. How much will it cost with discount and tax?"
                ' Any index outside 1000 to 1013 falls back to the same text as 1000.
                Case Else
                    Return "What is the total cost of x items?"
            End Select
        End Function

        ''' <summary>
        ''' Gets the default shopping items.
        ''' </summary>
        Public Function GetDefaultShoppingItems() As TCollection(Of ShoppingItem)
            ' Builds a new list of 18 items on each call, so callers can change it without
            ' affecting later calls. The first eight are food and are Active; the ten clothing
            ' items are not.
            Dim items As New TCollection(Of ShoppingItem)

            ' Singular and Plural are kept separately because plurals such as "orders of
            ' French-fries" and "pairs of socks" change an inner word, not the ending. LowPrice
            ' and HighPrice give each item's price bounds.
            Dim item As New ShoppingItem
            item.Singular = "hot dog"
            item.Plural = "hot dogs"
            item.LowPrice = 1D
            item.HighPrice = 2D
            item.Active = True
            items.Add(item)

            ' Each entry is built from its own New ShoppingItem before being added, so the setters
            ' below never touch an item already in the list.
            item = New ShoppingItem
            item.Singular = "order of French-fries"
            item.Plural = "orders of French-fries"
            item.LowPrice = 0.75D
            item.HighPrice = 1.5D
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "hamburger"
            item.Plural = "hamburgers"
            item.LowPrice = 2D
            item.HighPrice = 3D
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "deluxe cheeseburger"
            item.Plural = "deluxe cheeseburgers"
            item.LowPrice = 3D
            item.HighPrice = 4D
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "cola"
            item.Plural = "colas"
            item.LowPrice = 1D
            item.HighPrice = 1.5D
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            ' With GetArticle, this singular name gets "an", since it starts with a lowercase
            ' vowel.
            item.Singular = "ice cream cone"
            item.Plural = "ice cream cones"
            item.LowPrice = 1D
            item.HighPrice = 2D
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "milk shake"
            item.Plural = "milk shakes"
            item.LowPrice = 2D
            item.HighPrice = 3D
            item.Active = True
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "taco"
            item.Plural = "tacos"
            item.LowPrice = 2D
            item.HighPrice = 3D
            item.Active = True
            items.Add(item)

            ' From here on, every item is created with Active set to False.
            item = New ShoppingItem
            item.Singular = "shirt"
            item.Plural = "shirts"
            item.LowPrice = 6D
            item.HighPrice = 10D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "tie"
            item.Plural = "ties"
            item.LowPrice = 5D
            item.HighPrice = 10D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "pair of socks"
            item.Plural = "pairs of socks"
            item.LowPrice = 4D
            item.HighPrice = 6D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "sweater"
            item.Plural = "sweaters"
            item.LowPrice = 20D
            item.HighPrice = 30D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "hat"
            item.Plural = "hats"
            item.LowPrice = 10D
            item.HighPrice = 14D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "belt"
            item.Plural = "belts"
            item.LowPrice = 5D
            item.HighPrice = 12D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "jacket"
            item.Plural = "jackets"
            item.LowPrice = 30D
            item.HighPrice = 50D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "pair of pants"
            item.Plural = "pairs of pants"
            item.LowPrice = 20D
            item.HighPrice = 40D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "bathing suit"
            item.Plural = "bathing suits"
            item.LowPrice = 12D
            item.HighPrice = 25D
            item.Active = False
            items.Add(item)

            item = New ShoppingItem
            item.Singular = "t-shirt"
            item.Plural = "t-shirts"
            item.LowPrice = 6D
            item.HighPrice = 20D
            item.Active = False
            items.Add(item)

            ' The list keeps the order in which items were added, food first and clothing after.
            Return items
        End Function

        ''' <summary>
        ''' Gets the default shoppers.
        ''' </summary>
        Public Function GetDefaultShoppers() As TCollection(Of Shopper)
            ' Builds a new list of 20 shoppers on each call, all marked Active. Gender is stored
            ' as the lowercase string "female" or "male".
            Dim shoppers As New TCollection(Of Shopper)

            ' Every shopper is created with its own New Shopper before being added, matching the
            ' pattern used for the default items.
            Dim newShopper As New Shopper
            newShopper.Name = "Marin"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Brian"
            newShopper.Gender = "male"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Amy"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Billy"
            newShopper.Gender = "male"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Steven"
            newShopper.Gender = "male"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Marcie"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Jennifer"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Jake"
            newShopper.Gender = "male"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Sharon"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Adam"
            newShopper.Gender = "male"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Jackie"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Michele"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Donald"
            newShopper.Gender = "male"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Allan"
            newShopper.Gender = "male"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Sandra"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "David"
            newShopper.Gender = "male"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Ellen"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Paul"
            newShopper.Gender = "male"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Janet"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            newShopper = New Shopper
            newShopper.Name = "Audrey"
            newShopper.Gender = "female"
            newShopper.Active = True
            shoppers.Add(newShopper)

            ' The shoppers are returned in the order they were added; nothing here sorts them or
            ' checks for duplicates.
            Return shoppers
        End Function


    End Module

End Namespace
