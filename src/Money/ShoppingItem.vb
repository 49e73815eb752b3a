Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace Money

    ''' <summary>
    ''' Basic menu item object
    ''' </summary>
    Public Class ShoppingItem : Implements ICloneable

        Private _singular As String
        Private _plural As String
        Private _lowPrice As Decimal
        Private _highPrice As Decimal

        ''' <summary>
        ''' Price in dollars.
        ''' </summary>
        Private _unitPrice As Decimal
        Private _active As Boolean
        Private _quantity As Integer
        Private _itemString As String

        ''' <summary>
        ''' Nothing too special
        ''' </summary>
        Public Property Singular() As String
            Get
                Return Me._singular
            End Get
            Set(ByVal Value As String)
                Me._singular = Value
            End Set
        End Property

        Public Property Plural() As String
            Get
                Return Me._plural
            End Get
            Set(ByVal Value As String)
                Me._plural = Value
            End Set
        End Property

        Public Property LowPrice() As Decimal
            Get
                Return Me._lowPrice
            End Get
            Set(ByVal Value As Decimal)
                Me._lowPrice = Value
            End Set
        End Property

        Public Property HighPrice() As Decimal
            Get
                Return Me._highPrice
            End Get
            Set(ByVal Value As Decimal)
                Me._highPrice = Value
            End Set
        End Property

        Public Property UnitPrice() As Decimal
            Get
                Return Me._unitPrice
            End Get
            Set(ByVal Value As Decimal)
                Me._unitPrice = Value
            End Set
        End Property

        Public Property Active() As Boolean
            Get
                Return Me._active
            End Get
            Set(ByVal Value As Boolean)
                Me._active = Value
            End Set
        End Property

        Public Property Quantity() As Integer
            Get
                Return Me._quantity
            End Get
            Set(ByVal Value As Integer)
                Me._quantity = Value
            End Set
        End Property

        ''' <summary>
        ''' This property is used for its string represenation when the ShoppingItemList
        ''' is treated as a string through the ToString function. Used in the shopping report.
        ''' We could build this string here, but I prefer to build it in the order UI class.
        ''' (Try that phrase fast ten times!)
        ''' </summary>
        Public Property ItemString() As String
            Get
                Return Me._itemString
            End Get
            Set(ByVal Value As String)
                Me._itemString = Value
            End Set
        End Property

        ''' <summary>
        ''' Assign a unit price in US dollars.
        ''' </summary>
        Public Sub SetUnitPrice(ByVal roundTo As String)

            ' The price is worked in whole cents so the step can be applied with integer division,
            ' and the result is always a whole multiple of roundTo, taken downward unless that falls
            ' below LowPrice, when it is taken one step up.
            Dim integerRoundTo As Integer
            Dim integerLowPrice As Integer
            Dim integerHighPrice As Integer
            Dim integerRandomPrice As Integer
            Dim multiplier As Integer
            Dim multipliedRandom As Integer
            Dim anyStyle As NumberStyles = NumberStyles.Any

            ' italian provider takes comma, not period.
            Dim invariantCulture As IFormatProvider = System.Globalization.CultureInfo.InvariantCulture

            ' make a multiplier for low range (0.10 becomes 10)
            Dim sigDecimals As Decimal = Decimal.Parse(roundTo, anyStyle, invariantCulture) * 100

            ' The implicit Decimal-to-Integer conversion rounds to the nearest whole cent, halves
            ' to even. roundTo must come to at least one cent, since zero here makes the integer
            ' division below throw DivideByZeroException.
            integerRoundTo = sigDecimals
            ' Example: LowPrice 1.10, HighPrice 5.00 and roundTo "0.25" give a draw in cents from
            ' 110 upward. A draw of 437 becomes 437 \ 25 = 17 steps, 17 * 25 = 425, so $4.25. A
            ' draw of 110 would become 100, below LowPrice, so it goes up one step to 125.
            integerLowPrice = LowPrice * 100
            integerHighPrice = HighPrice * 100

            ' validate high range.
            If integerLowPrice > integerHighPrice + 1 Then
                ' Only a low price more than one cent above the high price is pulled down to it.
                integerLowPrice = integerHighPrice
            End If

            ' random price 
            integerRandomPrice = Math.Utilities.GetRandomInteger(integerLowPrice, integerHighPrice + 1)

            ' Get number divided into random unit
            ' e.g. 1 from 11 / 10 (whole numbers only)
            multiplier = integerRandomPrice \ integerRoundTo
            If integerRoundTo * multiplier < integerLowPrice Then
                multiplier += 1
            End If

            ' Multiply random amount by a random unit
            ' e.g. 1 by 10

            ' this is now in cents: 1000 = $10.00
            multipliedRandom = integerRoundTo * multiplier

            ' should convert back to US decimal dollars.
            UnitPrice = multipliedRandom * 0.01

        End Sub

        Public Sub SetQuantity(ByVal quantity As Integer)

            'save the value
            Me.Quantity = quantity

            ' A quantity of one gets an article and the singular name. Every other value, zero and
            ' negatives included, gets the number in words and the plural name.
            If quantity = 1 Then

                ' add article
                Me.ItemString = GetArticle(Me.Singular) & " " & Me.Singular

            Else

                ' add value
                Me.ItemString = NumberToWords(quantity) & " " & Me.Plural
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim clonedItem As ShoppingItem

            ' All fields are value types or strings, so the shallow copy shares nothing that can
            ' change under the original.
            clonedItem = MemberwiseClone()

            Return clonedItem

        End Function

        ''' <summary>
        ''' Also saves inactive items, if problem, so we can turn them back on manually, otherwise we
        ''' couldn't turn them back on!
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

            ' With no writer nothing is written and Nothing is returned.
            If writer IsNot Nothing Then

                ' ReadXml reads these attributes by position, not by name, so their order here
                ' must stay singular, plural, lowRange, highRange, unitPrice, active. Quantity and
                ' ItemString are not saved.
                writer.WriteStartElement("shoppingItem")

                ' write attributes:
                writer.WriteAttributeString("singular", Me.Singular)
                writer.WriteAttributeString("plural", Me.Plural)
                ' Invariant culture keeps a period as the decimal separator whatever the machine's
                ' culture.
                writer.WriteAttributeString("lowRange", Me.LowPrice.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("highRange", Me.HighPrice.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("unitPrice", Me.UnitPrice.ToString(CultureInfo.InvariantCulture))
                ' The Boolean is converted implicitly and written as "True" or "False".
                writer.WriteAttributeString("active", Me.Active)

                writer.WriteEndElement()

            End If

            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

            If iterator IsNot Nothing Then

                ' go to first attribute
                iterator.Current.MoveToFirstAttribute()

                ' notes:
                '
                ' During a read operation, no fault occurs if calling a nonexistant attribute from the
                ' node and iteration waits at the end of the attributes. We can call all the
                ' attributes whether they are there or not, and no fault
                ' will occur, as long as there is only one node in the collection of attributes.
                ' If you get false, the attribute (node) doesn't exist
                ' because you can't parse the next command. This is often important procedural 
                ' information. All we know here is that any attribute could be added of deleted.
                ' So that we call the objects attributes in the proper order, we would count them
                ' here, and issue the proper sequence number calls accordingly. Better it should
                ' be in the IO record.

                Singular = iterator.Current.Value
                ' Each value comes from whichever attribute the navigator sits on, so a file with
                ' attributes missing or reordered puts values into the wrong properties.
                iterator.Current.MoveToNextAttribute()
                Plural = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()

                ' notes: defaults here are inconsequential because not used in item mode.

                Try
                    ' A price that fails to parse falls back to 1 for LowPrice, 5 for HighPrice
                    ' and 5 for UnitPrice.
                    LowPrice = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                Catch e1 As ArgumentNullException
                    ' if error, use default in case sequence changed over versions.
                    LowPrice = 1
                Catch e2 As OverflowException
                    ' if error, use default.
                    LowPrice = 1
                Catch e3 As FormatException
                    ' if error, use default.
                    LowPrice = 1
                Catch e4 As ArgumentException
                    ' if error, use default.
                    LowPrice = 1
                End Try

                iterator.Current.MoveToNextAttribute()

                Try
                    HighPrice = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                Catch e1 As ArgumentNullException
                    ' if error, use default.
                    HighPrice = 5
                Catch e2 As OverflowException
                    ' if error, use default.
                    HighPrice = 5
                Catch e3 As FormatException
                    ' if error, use default.
                    HighPrice = 5
                Catch e4 As ArgumentException
                    ' if error, use default.
                    HighPrice = 5
                End Try

                iterator.Current.MoveToNextAttribute()

                Try
                    UnitPrice = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                Catch e1 As ArgumentNullException
                    ' if error, use default.
                    UnitPrice = 5
                Catch e2 As OverflowException
                    ' if error, use default.
                    UnitPrice = 5
                Catch e3 As FormatException
                    ' if error, use default.
                    UnitPrice = 5
                Catch e4 As ArgumentException
                    ' if error, use default.
                    UnitPrice = 5
                End Try

                iterator.Current.MoveToNextAttribute()

                ' The implicit String-to-Boolean conversion has no guard, so an active value that
                ' is neither Boolean nor numeric text throws InvalidCastException.
                Active = iterator.Current.Value

            End If
        End Sub

    End Class
End Namespace
