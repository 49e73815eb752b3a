Imports System.Xml

Namespace Properties
''' -----------------------------------------------------------------------------
''' <summary>This class provides xml utilities.</summary>
''' -----------------------------------------------------------------------------
Public Module XmlUtilities

#Region " Utility methods to write xml "
    ''' -------------------------------------------------------------------------
    ''' <summary>This routine writes the properties object to disk as xml.</summary>
    ''' -------------------------------------------------------------------------
    Public Function WriteProperties(ByVal writer As XmlTextWriter, _
                                    ByVal properties As Object, _
                                    ByVal prefix As String) As XmlTextWriter

        'Validate Parameters
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        ' Only I/O failures are caught and shown to the user. The writer is returned in either
        ' case.
        Try
            Dim propertyType As String = String.Empty

            'Write start element
            writer.WriteStartElement(prefix, "http://www.zallalor.com")

            'Loop through all properties
            For Each propertyInfo As Reflection.PropertyInfo In properties.GetType().GetProperties()
                'Determine if the property is categorized as unbrowsable
                If IsBrowsable(propertyInfo) = True Then
                    'Get the property type name
                    propertyType = propertyInfo.PropertyType.Name

                    'Branch based on the property type
                    Select Case propertyType
                        ' A Nothing image is written as an empty value, which
                        ' ImageFromBase64String turns back into Nothing.
                        Case "Image"
                            'Write start element
                            writer.WriteStartElement("property")

                            'Write name attribute
                            writer.WriteAttributeString("name", propertyInfo.Name.ToString)

                            'Write type attribute
                            writer.WriteAttributeString("type", propertyInfo.PropertyType.Name.ToString)

                            'Convert image to base64 string
                            Dim img As Image = DirectCast(propertyInfo.GetValue(properties, Nothing), Image)

                            'Write value attribute
                            writer.WriteAttributeString("value", ImageToBase64String(img))

                            'Write end element
                            writer.WriteEndElement()
                        ' The Font is stored as BinaryFormatter output in base64. If serializing
                        ' fails, an empty value is written, which reads back as the size-9 default
                        ' font.
                        Case "Font"
                            'Write start element
                            writer.WriteStartElement("property")

                            'Write name attribute
                            writer.WriteAttributeString("name", propertyInfo.Name.ToString)

                            'Write type attribute
                            writer.WriteAttributeString("type", propertyInfo.PropertyType.Name.ToString)

                            'Convert font to base64 string
                            Dim fnt As Font = DirectCast(propertyInfo.GetValue(properties, Nothing), Font)

                            'Write value attribute
                            writer.WriteAttributeString("value", SerializeFontObject(fnt))

                            'Write end element
                            writer.WriteEndElement()
                        ' The Color is stored the same way. An empty or unreadable value reads
                        ' back as black.
                        Case "Color"
                            'Write start element
                            writer.WriteStartElement("property")

                            'Write name attribute
                            writer.WriteAttributeString("name", propertyInfo.Name.ToString)

                            'Write type attribute
                            writer.WriteAttributeString("type", propertyInfo.PropertyType.Name.ToString)

                            'Convert color to base64 string
                            Dim clr As Color = DirectCast(propertyInfo.GetValue(properties, Nothing), Color)

                            'Write value attribute
                            writer.WriteAttributeString("value", SerializeColorObject(clr))

                            'Write end element
                            writer.WriteEndElement()
                        ' The value is converted with CType to String, so Boolean values are
                        ' written as "True" or "False". A Nothing string is written as an empty
                        ' attribute and reads back as an empty string.
                        Case "String", "Int32", "Int64", "Boolean", "Decimal"
                            'Write start element
                            writer.WriteStartElement("property")

                            'Write name attribute
                            writer.WriteAttributeString("name", propertyInfo.Name.ToString)

                            'Write type attribute
                            writer.WriteAttributeString("type", propertyInfo.PropertyType.Name.ToString)

                            'Write value attribute
                            writer.WriteAttributeString("value", CType(propertyInfo.GetValue(properties, Nothing), String))

                            'Write end element
                            writer.WriteEndElement()

                            'Enumerations
                        Case Else
                            ' Only enum types reach this branch, and any other unlisted type is
                            ' not saved. The reader parses this value as an Integer, so it must
                            ' round-trip as numeric text; anything else becomes 0 on reading.
                            If propertyInfo.PropertyType.IsEnum = True Then
                                'Write start element
                                writer.WriteStartElement("property")

                                'Write name attribute
                                writer.WriteAttributeString("name", propertyInfo.Name.ToString)

                                'Write type attribute
                                writer.WriteAttributeString("type", propertyInfo.PropertyType.Name.ToString)

                                'Write value attribute
                                writer.WriteAttributeString("value", CType(propertyInfo.GetValue(properties, Nothing), String))

                                'Write end element
                                writer.WriteEndElement()
                            End If
                    End Select
                End If
            Next

            'Write end element
            writer.WriteEndElement()

        Catch ex As IO.IOException
            Utilities.ShowErrorMessage(ex.Message)
        End Try

        ' Returning the writer lets the caller go on writing further sections to the same stream.
        Return writer
    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>This routine determines if the property is categorized as browsable.</summary>
    ''' -------------------------------------------------------------------------
    Public Function IsBrowsable(ByVal propertyInfo As Reflection.MemberInfo) As Boolean
        'Validate the parameters
        If propertyInfo Is Nothing Then
            Throw New ArgumentNullException("propertyInfo")
        End If

        'Get the browsable attribute
        Dim attributes() As Object

        ' Inherited attributes are included. A property with no Browsable attribute falls through
        ' to the function's default of False, so only properties explicitly marked Browsable(True)
        ' are written.
        attributes = propertyInfo.GetCustomAttributes(GetType(System.ComponentModel.BrowsableAttribute), True)

        'Return the browsable attribute value
        If Not attributes Is Nothing AndAlso attributes.Length > 0 Then
            Dim browsable As System.ComponentModel.BrowsableAttribute = DirectCast(attributes(0), System.ComponentModel.BrowsableAttribute)
            Return browsable.Browsable
        End If
    End Function
#End Region

#Region " Utility methods to read xml "
    ''' -------------------------------------------------------------------------
    ''' <summary>This routine reads the xml from disk.</summary>
    ''' -------------------------------------------------------------------------
    Public Sub ReadProperties(ByVal iterator As XPath.XPathNodeIterator, _
                              ByVal properties As Object, _
                              ByVal prefix As String)

        'Validate Parameters
        If iterator Is Nothing Then
            Throw New ArgumentNullException("iterator")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        'Create and initialize variables
        Dim propertyName As String = String.Empty
        Dim propertyValue As String = String.Empty
        Dim propertyType As String = String.Empty
        Dim iter1 As XPath.XPathNodeIterator
        Dim iter2 As XPath.XPathNodeIterator

        'Extract the root name from the document
        iter2 = iterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", True)
        ' Only the first element with this name in the namespace is read, and any later ones are
        ' ignored.
        iter2.MoveNext()

        ' Every child element is treated as a property entry, whatever its element name.
        iter1 = iter2.Current.SelectChildren(XPath.XPathNodeType.Element)
        If iter1.Count > 0 Then
            Dim propertyInfo As Reflection.PropertyInfo

            'Loop through property elements
            While iter1.MoveNext
                'Move to first attribute
                iter1.Current.MoveToFirstAttribute()

                'Get the property name
                propertyName = iter1.Current.Value

                'Move to third attribute
                iter1.Current.MoveToNextAttribute()
                ' Attributes are read by position, not by name. The first is taken as the name and
                ' the third as the value, and the second (type) is skipped. This relies on the
                ' writer emitting name, type, value in that order, so adding or reordering
                ' attributes changes what is read. The target type always comes from the property
                ' on the object, never from the type attribute.
                iter1.Current.MoveToNextAttribute()

                'Get the property value
                propertyValue = iter1.Current.Value

                'Move back to parent
                iter1.Current.MoveToParent()

                'Get the property info
                propertyInfo = properties.GetType().GetProperty(propertyName)
                ' A name with no matching public property on the object, such as a renamed or
                ' removed setting, is skipped without error.
                If Not propertyInfo Is Nothing Then
                    'Get the property type name
                    propertyType = propertyInfo.PropertyType.Name

                    'Branch based on property type
                    Select Case propertyType
                        Case "Image"
                            'Convert base64 string to image
                            Dim img As Image = ImageFromBase64String(propertyValue)

                            'Set the value
                            propertyInfo.SetValue(properties, img, Nothing)
                        Case "Font"
                            'Convert base64 string to font
                            Dim fnt As Font = DeserializeFontObject(propertyValue)

                            'Set the value
                            propertyInfo.SetValue(properties, fnt, Nothing)
                        Case "Color"
                            'Convert base64 string to color
                            Dim clr As Color = DeserializeColorObject(propertyValue)

                            'Set the value
                            propertyInfo.SetValue(properties, clr, Nothing)
                        Case "String"
                            'Set the value
                            propertyInfo.SetValue(properties, propertyValue, Nothing)
                        ' Text that is not a valid Int32 sets 0. For example, "12a" and
                        ' "3000000000" (above Int32.MaxValue) both become 0.
                        Case "Int32"
                            Dim number As Integer

                            'Attempt to parse the value
                            If Integer.TryParse(propertyValue, number) = True Then
                                'Set the value
                                propertyInfo.SetValue(properties, number, Nothing)
                            Else
                                'Set the value
                                propertyInfo.SetValue(properties, 0, Nothing)
                            End If
                        ' Unlike Int32, text that cannot be converted raises an exception here
                        ' instead of falling back to a default.
                        Case "Int64"
                            'Set the value
                            propertyInfo.SetValue(properties, CType(propertyValue, Int64), Nothing)
                        ' Text that cannot be converted to Decimal raises an exception rather than
                        ' setting a default.
                        Case "Decimal"
                            'Set the value
                            propertyInfo.SetValue(properties, CType(propertyValue, Decimal), Nothing)
                        ' This accepts the "True"/"False" text that the writer produces, and other
                        ' text raises an exception.
                        Case "Boolean"
                            'Set the value
                            propertyInfo.SetValue(properties, CType(propertyValue, Boolean), Nothing)
                        Case Else
                            'Check for enumerations
                            If propertyInfo.PropertyType.IsEnum = True Then
                                Dim number As Integer

                                'Attempt to parse the value
                                If Integer.TryParse(propertyValue, number) = True Then
                                    'Set the value
                                    propertyInfo.SetValue(properties, number, Nothing)
                                Else
                                    'Set the value
                                    propertyInfo.SetValue(properties, 0, Nothing)
                                End If
                            End If
                    End Select
                End If
            End While
        End If
    End Sub

    ''' -------------------------------------------------------------------------
    ''' <summary>This routine reads the xml from disk.</summary>
    ''' -------------------------------------------------------------------------
    Public Sub ReadProperties(ByVal iterator As XPath.XPathNodeIterator, _
                              ByVal properties As Object, _
                              ByVal prefix As String, _
                              ByVal altPrefix As String)

        'Validate Parameters
        If iterator Is Nothing Then
            Throw New ArgumentNullException("iterator")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        'Create and initialize variables
        Dim propertyName As String = String.Empty
        Dim propertyValue As String = String.Empty
        Dim propertyType As String = String.Empty
        Dim iter1 As XPath.XPathNodeIterator
        Dim iter2 As XPath.XPathNodeIterator

        'Extract the root name from the document
        iter2 = iterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", True)
        ' The alternative name is tried only when no element with the primary name exists. An
        ' existing but empty primary element is used as is, and its children (none) are read.
        If iter2.Count < 1 Then
            iter2 = iterator.Current.SelectDescendants(altPrefix, "http://www.zallalor.com", True)
        End If
        ' As in the single-name overload, only the first matching element is read.
        iter2.MoveNext()

        iter1 = iter2.Current.SelectChildren(XPath.XPathNodeType.Element)
        If iter1.Count > 0 Then
            Dim propertyInfo As Reflection.PropertyInfo

            'Loop through property elements
            While iter1.MoveNext
                'Move to first attribute
                iter1.Current.MoveToFirstAttribute()

                'Get the property name
                propertyName = iter1.Current.Value

                'Move to third attribute
                iter1.Current.MoveToNextAttribute()
                iter1.Current.MoveToNextAttribute()

                'Get the property value
                propertyValue = iter1.Current.Value

                'Move back to parent
                iter1.Current.MoveToParent()

                'Get the property info
                propertyInfo = properties.GetType().GetProperty(propertyName)
                If Not propertyInfo Is Nothing Then
                    'Get the property type name
                    propertyType = propertyInfo.PropertyType.Name

                    'Branch based on property type
                    Select Case propertyType
                        Case "Image"
                            'Convert base64 string to image
                            Dim img As Image = ImageFromBase64String(propertyValue)

                            'Set the value
                            propertyInfo.SetValue(properties, img, Nothing)
                        Case "Font"
                            'Convert base64 string to font
                            Dim fnt As Font = DeserializeFontObject(propertyValue)

                            'Set the value
                            propertyInfo.SetValue(properties, fnt, Nothing)
                        Case "Color"
                            'Convert base64 string to color
                            Dim clr As Color = DeserializeColorObject(propertyValue)

                            'Set the value
                            propertyInfo.SetValue(properties, clr, Nothing)
                        Case "String"
                            'Set the value
                            propertyInfo.SetValue(properties, propertyValue, Nothing)
                        Case "Int32"
                            Dim number As Integer

                            'Attempt to parse the value
                            If Integer.TryParse(propertyValue, number) = True Then
                                'Set the value
                                propertyInfo.SetValue(properties, number, Nothing)
                            Else
                                'Set the value
                                propertyInfo.SetValue(properties, 0, Nothing)
                            End If
                        Case "Int64"
                            'Set the value
                            propertyInfo.SetValue(properties, CType(propertyValue, Int64), Nothing)
                        Case "Decimal"
                            'Set the value
                            propertyInfo.SetValue(properties, CType(propertyValue, Decimal), Nothing)
                        Case "Boolean"
                            'Set the value
                            propertyInfo.SetValue(properties, CType(propertyValue, Boolean), Nothing)
                        Case Else
                            'Check for enumerations
                            If propertyInfo.PropertyType.IsEnum = True Then
                                Dim number As Integer

                                'Attempt to parse the value
                                If Integer.TryParse(propertyValue, number) = True Then
                                    'Set the value
                                    propertyInfo.SetValue(properties, number, Nothing)
                                Else
                                    'Set the value
                                    propertyInfo.SetValue(properties, 0, Nothing)
                                End If
                            End If
                    End Select
                End If
            End While
        End If
    End Sub
#End Region

#Region " Utility methods to convert data types to and from base64Strings "
    ''' -------------------------------------------------------------------------
    ''' <summary>This routine converts an image to base64string.</summary>
    ''' -------------------------------------------------------------------------
    Public Function ImageToBase64String(ByVal image As Image) As String
        Dim base64String As String = String.Empty
        Dim memoryStream As IO.MemoryStream = Nothing

        Try
            ' Nothing gives an empty string, which ImageFromBase64String maps back to Nothing.
            ' Images are always saved as PNG whatever their original format, so a JPEG reads back
            ' as a bitmap decoded from PNG data.
            If Not image Is Nothing Then
                'Create memory stream
                memoryStream = New IO.MemoryStream

                'Save image to the memory stream
                image.Save(memoryStream, System.Drawing.Imaging.ImageFormat.Png)

                'Read data into byte array (buffer)
                Dim buffer() As Byte

                ' ToArray copies the whole stream regardless of the current position.
                buffer = memoryStream.ToArray

                'Convert byte array to string
                base64String = Convert.ToBase64String(buffer)
            End If

            Return base64String
        Catch ex As ArgumentNullException
            'Buffer is null or the offset is less than zero
            Return String.Empty
        Catch ex As ArgumentException
            'Length is less than zero (memory stream)
            Return String.Empty
        Catch ex As FormatException
            'The string length is not 0 (zero) or is not divisible by four
            Return String.Empty
        Catch ex As IO.IOException
            'An I/O error occurred
            Return String.Empty
        Finally
            If Not memoryStream Is Nothing Then
                'Close memory stream
                memoryStream.Close()
            End If
        End Try
    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>This routine converts a base64string to an image.</summary>
    ''' -------------------------------------------------------------------------
    Public Function ImageFromBase64String(ByVal base64 As String) As Image
        Dim img As Image = Nothing
        Dim buffer() As Byte
        Dim memoryStream As IO.MemoryStream = Nothing

        'Attempt to create image
        If base64 <> String.Empty Then
            Try
                'Convert string to byte array (buffer)
                buffer = Convert.FromBase64String(base64)

                'Create memory stream
                memoryStream = New IO.MemoryStream(buffer)

                'Convert stream to image
                Using loaded As New Bitmap(memoryStream)
                    img = New Bitmap(loaded)
                End Using

                Return img
            Catch ex As ArgumentNullException
                'Buffer is null or the offset is less than zero
                Return Nothing
            Catch ex As ArgumentException
                'Length is less than zero (memory stream)
                Return Nothing
            Catch ex As FormatException
                'The string length is not 0 (zero) or is not divisible by four
                Return Nothing
            Catch ex As IO.IOException
                'An I/O error occurred
                Return Nothing
            Finally
                If Not memoryStream Is Nothing Then
                    'Close Stream
                    memoryStream.Close()
                End If
            End Try
        End If

        Return Nothing
    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>This routine converts font to a base64 string.</summary>
    ''' -------------------------------------------------------------------------
    Private Function SerializeFontObject(ByVal fnt As Font) As String
        Dim formatter As Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim memoryStream As IO.MemoryStream

        ' A new formatter and stream are made for each call, and the stream is closed in Finally
        ' on every path, including the early returns.
        formatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        memoryStream = New IO.MemoryStream

        Try
            'Serialize font to memory stream
            formatter.Serialize(memoryStream, fnt)

            'Convert memory stream to base64 string
            Return Convert.ToBase64String(memoryStream.ToArray())
        Catch ex As Runtime.Serialization.SerializationException
            Return String.Empty
        Catch ex As Security.SecurityException
            Return String.Empty
        Catch ex As ArgumentNullException
            Return String.Empty
        Finally
            'Close Stream
            memoryStream.Close()
        End Try
    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>This routine converts a base64 string to font.</summary>
    ''' -------------------------------------------------------------------------
    Private Function DeserializeFontObject(ByVal fnt As String) As Font
        Dim formatter As Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim memoryStream As IO.MemoryStream
        Dim data() As Byte

        ' Each stage has its own handler, so bad base64 text, a failed stream and a failed
        ' deserialization all end in the same size-9 default font rather than an exception.
        Try
            'Convert font string to byte array
            data = Convert.FromBase64String(fnt)
        Catch ex As ArgumentNullException
            'Return default font
            Return Utilities.GetFullStyleSansSerifFont(9)
        Catch ex As FormatException
            'Return default font
            Return Utilities.GetFullStyleSansSerifFont(9)
        End Try

        Try
            'Convert byte array to memory stream
            memoryStream = New IO.MemoryStream(data)
        Catch ex As ArgumentNullException
            'Return default font
            Return Utilities.GetFullStyleSansSerifFont(9)
        End Try

        'Deserialize memory stream to font
        formatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        ' The binder must be set before Deserialize is called. Data naming any type outside the
        ' binder's list then ends in a SerializationException, and the size-9 default font is
        ' returned.
        formatter.Binder = New DrawingTypesBinder
        Try
            Return DirectCast(formatter.Deserialize(memoryStream), Font)
        Catch ex As Reflection.TargetInvocationException
            'Return default font
            Return Utilities.GetFullStyleSansSerifFont(9)
        Catch ex As Runtime.Serialization.SerializationException
            'Return default font
            Return Utilities.GetFullStyleSansSerifFont(9)
        Catch ex As Security.SecurityException
            'Return default font
            Return Utilities.GetFullStyleSansSerifFont(9)
        Catch ex As ArgumentNullException
            'Return default font
            Return Utilities.GetFullStyleSansSerifFont(9)
        Finally
            If Not memoryStream Is Nothing Then
                'Close Stream
                memoryStream.Close()
            End If
        End Try
    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>This routine converts color to a base64 string.</summary>
    ''' -------------------------------------------------------------------------
    Private Function SerializeColorObject(ByVal clr As Color) As String
        Dim formatter As Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim memoryStream As IO.MemoryStream

        formatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        memoryStream = New IO.MemoryStream

        Try
            'Serialize color to memory stream
            formatter.Serialize(memoryStream, clr)

            'Convert memory stream to base64 string
            Return Convert.ToBase64String(memoryStream.ToArray())
        Catch ex As Runtime.Serialization.SerializationException
            Return String.Empty
        Catch ex As Security.SecurityException
            Return String.Empty
        Catch ex As ArgumentNullException
            Return String.Empty
        Catch ex As InvalidCastException
            Return String.Empty
        Finally
            'Close Stream
            memoryStream.Close()
        End Try
    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>This routine converts a base64 string to color.</summary>
    ''' -------------------------------------------------------------------------
    Private Function DeserializeColorObject(ByVal clr As String) As Color
        Dim formatter As Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim memoryStream As IO.MemoryStream
        Dim data() As Byte

        ' The stages match the font reader, and any failure gives Color.Black.
        Try
            'Convert color string to byte array
            data = Convert.FromBase64String(clr)
        Catch ex As ArgumentNullException
            'Return Color Black
            Return Color.Black
        Catch ex As FormatException
            'Return Color Black
            Return Color.Black
        End Try

        Try
            'Convert byte array to memory stream
            memoryStream = New IO.MemoryStream(data)
        Catch ex As ArgumentNullException
            'Return default Color Black
            Return Color.Black
        End Try

        'Deserialize memory stream to color
        formatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        ' This is the same binder as for fonts, so the stream may also hold a Font. That passes
        ' the binder but fails the cast below, which yields black.
        formatter.Binder = New DrawingTypesBinder
        Try
            Return DirectCast(formatter.Deserialize(memoryStream), Color)
        Catch ex As Reflection.TargetInvocationException
            'Return Color Black
            Return Color.Black
        Catch ex As Runtime.Serialization.SerializationException
            'Return Color Black
            Return Color.Black
        Catch ex As Security.SecurityException
            'Return Color Black
            Return Color.Black
        Catch ex As ArgumentNullException
            'Return Color Black
            Return Color.Black
        Catch ex As InvalidCastException
            'Return Color Black
            Return Color.Black
        Finally
            If Not memoryStream Is Nothing Then
                'Close Stream
                memoryStream.Close()
            End If
        End Try
    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>This binder only allows the drawing types stored for fonts and colors.</summary>
    ''' -------------------------------------------------------------------------
    Private NotInheritable Class DrawingTypesBinder
        Inherits Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' Only the type names that a serialized Font or Color can contain are resolved: Font, its
        ''' FontStyle and GraphicsUnit fields, and Color. Any other name throws, and the
        ''' deserializers below catch that and return their defaults. The assembly name from the
        ''' stream is ignored, and each allowed type is looked up in the assembly that defines Font.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Select Case typeName
                Case GetType(Font).FullName, GetType(FontStyle).FullName, GetType(GraphicsUnit).FullName, GetType(Color).FullName
                    Return GetType(Font).Assembly.GetType(typeName)
            End Select

            Throw New Runtime.Serialization.SerializationException("Unexpected type in serialized data.")
        End Function
    End Class
#End Region

#Region " ZallaLor Property Expansion Info Collection Utilities "
    ''' --------------------------------------------------------------------------------
    ''' <summary>This routine writes the property info collection object to disk as xml.</summary>
    ''' --------------------------------------------------------------------------------
    Public Function WritePropertyExpansionInfo(ByVal writer As XmlTextWriter, _
                                    ByVal propExpansionInfo As MyCollections.TCollection(Of Grid.PropertyExpansionInfoItem), _
                                    ByVal prefix As String) As XmlTextWriter

        'Write start element
        writer.WriteStartElement(prefix, "http://www.zallalor.com")

        ' Items are written in collection order and read back in document order, so the order
        ' survives a round trip. Duplicate titles are written as separate items. The type
        ' attribute is always "String" even though the value is Boolean text, because the reader
        ' ignores it and reads the third attribute.
        For Each pExpInfo As Grid.PropertyExpansionInfoItem In propExpansionInfo
            'Write start element
            writer.WriteStartElement("item")

            'Write name attribute
            writer.WriteAttributeString("name", pExpInfo.Title)

            'Write type attribute
            writer.WriteAttributeString("type", "String")

            'Write value attribute
            writer.WriteAttributeString("value", pExpInfo.Expanded.ToString)

            'Write end element
            writer.WriteEndElement()
        Next

        'Write end element
        writer.WriteEndElement()

        Return writer
    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>This routine reads the xml from disk.</summary>
    ''' -------------------------------------------------------------------------
    Public Sub ReadPropertyExpansionInfo(ByVal iterator As XPath.XPathNodeIterator, _
                                         ByVal propExpansionInfo As MyCollections.TCollection(Of Grid.PropertyExpansionInfoItem), _
                                         ByVal prefix As String)

        'Clear the collection of existing items
        propExpansionInfo.Clear()

        'Create and initialize variables
        Dim expanded As Boolean
        Dim item As Grid.PropertyExpansionInfoItem
        Dim iter2 As XPath.XPathNodeIterator

        'Extract the root name from the document
        Dim iter1 As XPath.XPathNodeIterator = iterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", True)

        ' The collection has already been cleared, so a section with no items leaves it empty
        ' rather than keeping the old entries.
        iter1.MoveNext()
        iter2 = iter1.Current.SelectChildren(XPath.XPathNodeType.Element)
        If iter2.Count > 0 Then
            'Loop through item elements
            While iter2.MoveNext
                'Create new instance of property expansion info item
                item = New Grid.PropertyExpansionInfoItem

                'Move to first attribute
                iter2.Current.MoveToFirstAttribute()

                'Get the item title
                item.Title = iter2.Current.Value

                'Move to third attribute
                iter2.Current.MoveToNextAttribute()
                ' Only "True" or "False" parses (case and surrounding white space are ignored).
                ' Any other value, including an empty one, reads as collapsed.
                iter2.Current.MoveToNextAttribute()

                'Get the item expanded value
                If Boolean.TryParse(iter2.Current.Value, expanded) = True Then
                    'Set the expanded value
                    item.Expanded = expanded
                Else
                    'Set the expanded value to false
                    item.Expanded = False
                End If

                'Add item to collection
                propExpansionInfo.Add(item)

                'Move back to parent
                iter2.Current.MoveToParent()
            End While
        End If
    End Sub

    ''' -------------------------------------------------------------------------
    ''' <summary>This routine reads the xml from disk.</summary>
    ''' -------------------------------------------------------------------------
    Public Sub ReadPropertyExpansionInfo(ByVal iterator As XPath.XPathNodeIterator, _
                                         ByVal propExpansionInfo As MyCollections.TCollection(Of Grid.PropertyExpansionInfoItem), _
                                         ByVal prefix As String, _
                                         ByVal altPrefix As String)

        'Clear the collection of existing items
        propExpansionInfo.Clear()

        'Create and initialize variables
        Dim expanded As Boolean
        Dim item As Grid.PropertyExpansionInfoItem
        Dim iter2 As XPath.XPathNodeIterator

        'Extract the root name from the document
        Dim iter1 As XPath.XPathNodeIterator = iterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", True)
        ' The alternative name is used only when the primary name matches no element at all.
        If iter1.Count < 1 Then
            iter1 = iterator.Current.SelectDescendants(altPrefix, "http://www.zallalor.com", True)
        End If

        ' Only the first matching element is read, and duplicates further down the document are
        ' ignored.
        iter1.MoveNext()
        iter2 = iter1.Current.SelectChildren(XPath.XPathNodeType.Element)
        If iter2.Count > 0 Then
            'Loop through item elements
            While iter2.MoveNext
                'Create new instance of property expansion info item
                item = New Grid.PropertyExpansionInfoItem

                'Move to first attribute
                iter2.Current.MoveToFirstAttribute()

                'Get the item title
                item.Title = iter2.Current.Value

                'Move to third attribute
                iter2.Current.MoveToNextAttribute()
                iter2.Current.MoveToNextAttribute()

                'Get the item expanded value
                If Boolean.TryParse(iter2.Current.Value, expanded) = True Then
                    'Set the expanded value
                    item.Expanded = expanded
                Else
                    'Set the expanded value to false
                    item.Expanded = False
                End If

                'Add item to collection
                propExpansionInfo.Add(item)

                'Move back to parent
                iter2.Current.MoveToParent()
            End While
        End If
    End Sub
#End Region

#Region " Utility Methods to Deal with IO Streams "
    ''' -------------------------------------------------------------------------
    ''' <summary>This routine gets the xml text writer.</summary>
    ''' -------------------------------------------------------------------------
    Public Function GetXmlTextWriter(ByVal fs As IO.Stream) As XmlTextWriter
        Try
            ' Encoding.Unicode writes UTF-16 little-endian. Each listed failure returns Nothing
            ' instead of throwing, so callers must check the result before using it.
            Return New XmlTextWriter(fs, System.Text.Encoding.Unicode)
        Catch ex As ArgumentNullException
            Return Nothing
        Catch ex As IO.DirectoryNotFoundException
            Return Nothing
        Catch ex As ArgumentException
            Return Nothing
        Catch ex As Security.SecurityException
            Return Nothing
        Catch ex As UnauthorizedAccessException
            Return Nothing
        Catch ex As IO.IOException
            Return Nothing
        End Try
    End Function
#End Region

End Module
End Namespace
