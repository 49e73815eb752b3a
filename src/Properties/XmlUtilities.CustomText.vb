Option Explicit On 
Option Strict On

Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

' Part of Properties.XmlUtilities: as a root module of the same name it hid that one from every caller.
Namespace Properties
Partial Module XmlUtilities

    ''' <summary>
    ''' Returns the value of every text node in the file, in document order, ignoring element
    ''' names and attributes. Returns Nothing rather than an empty list when the path is empty,
    ''' the file is missing, the stream cannot be opened or the XML is malformed.
    ''' </summary>
    Public Function GetCustomTextCollection(filePath As String) As ArrayList

        Dim customTextCollection As ArrayList = Nothing

        'initialize values
        If filePath = String.Empty Then Return customTextCollection
        If Not File.Exists(filePath) Then Return customTextCollection

        Dim customText As String  'to hold the custom text
        Dim i As Integer
        Dim fs As FileStream = Nothing  'the file stream

        Try
            'get the file
            fs = FolderFileUtilities.OpenFileStreamReadOnly(filePath, False)

            If fs Is Nothing Then Return customTextCollection

            'get the document object
            Dim doc As New XmlDocument()
            ' With no resolver, external DTDs or entities named in the file are not fetched.
            doc.XmlResolver = Nothing

            'load the document
            Try
                'open/load the document
                doc.Load(fs)
            Catch ex As XmlException
                ' Only parse errors are swallowed; other exceptions leave through Finally with
                ' the stream closed.
                Return customTextCollection
            End Try

            'get the navigator
            '-----------------
            Dim nav As XPathNavigator = doc.CreateNavigator()
            If nav Is Nothing Then Return customTextCollection

            'get the iterator for the root elements
            Dim xPathIterator As XPathNodeIterator = nav.Select("/")

            'set the pointer at the root
            '---------------------------
            Dim rootNav As XPathNavigator = xPathIterator.Current

            'get the iterator for the children of the root
            '---------------------------------------------
            Dim childIterator As XPathNodeIterator = _
                                   rootNav.SelectDescendants(XPathNodeType.Text, False)

            'create a new collection
            customTextCollection = New ArrayList()

            'read the collection
            '-------------------
            Do While childIterator.MoveNext

                'increment counter
                i += 1

                'get the custom text
                customText = childIterator.Current.Value.ToString()

                'add item to collection
                customTextCollection.Add(customText)
            Loop

            ' An empty list here means the document parsed but held no text nodes.
            Return customTextCollection

        Finally
            ' Runs on every exit, including the early returns inside Try.
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try

    End Function

End Module
End Namespace
