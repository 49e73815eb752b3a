' Helpers for reading equation files and for seeding a pattern list. VerifyFilePath and
' GetXmlDocument check a path and load it as XML, and for the cases they handle they return an
' empty or Nothing result instead of throwing. GetDefaultPatterns builds a fresh default pattern
' list. FileIsMatch reads the activity element under an Info element to decide whether a loaded
' document is of the expected type.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports System.IO
Imports System.Xml

Namespace Algebra

    Module EquationsIUtilities

        ''' <summary>
        ''' Returns the path unchanged when it is non-empty and names an existing file, otherwise
        ''' String.Empty, so callers test a single value. In VB a Nothing string compares equal to
        ''' String.Empty, so a Nothing path is caught by the first check.
        ''' </summary>
        Public Function VerifyFilePath(ByVal filePath As String) As String

            If filePath = String.Empty Then
                Return String.Empty
            End If
            If Not File.Exists(filePath) Then
                Return String.Empty
            End If

            Return filePath

        End Function

        Public Function GetXmlDocument(ByVal filePath As String) As XmlDocument

            Dim xmlDoc As XmlDocument = New XmlDocument
            ' With no resolver, external DTDs and entities that the file references are not
            ' fetched during Load.
            xmlDoc.XmlResolver = Nothing

            Dim stream As FileStream

            Try
                ' FileShare.None opens the file exclusively, so if another process holds it open,
                ' the open fails with IOException and the function returns Nothing.
                stream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
            Catch ex As ArgumentNullException
                Return Nothing
            Catch ex As ArgumentOutOfRangeException
                Return Nothing
            Catch ex As ArgumentException
                Return Nothing
            Catch ex As UnauthorizedAccessException
                Return Nothing
            Catch ex As NotSupportedException
                Return Nothing
            Catch ex As DirectoryNotFoundException
                Return Nothing
            Catch ex As PathTooLongException
                Return Nothing
            Catch ex As FileNotFoundException
                Return Nothing
            Catch ex As IOException
                Return Nothing
            End Try

            Try
                ' A malformed file raises XmlException, and the handler closes the stream and
                ' returns Nothing.
                xmlDoc.Load(stream)
            Catch ex As XmlException
                stream.Close()
                Return Nothing
            End Try

            stream.Close()
            Return xmlDoc

        End Function

        ''' <summary>
        ''' Builds a new list of 48 pattern strings on each call, in the order they are added, so
        ''' callers may change it freely. Only the first four set Active to True; the others keep
        ''' whatever PatternItem sets by default.
        ''' </summary>
        Public Function GetDefaultPatterns() As TCollection(Of PatternItem)

            Dim collection As New TCollection(Of PatternItem)
            Dim pif As PatternItem

            pif = New PatternItem
            pif.Value = "v + n"
            pif.Active = True
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "v - n"
            pif.Active = True
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n + v"
            pif.Active = True
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n - v"
            pif.Active = True
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * v + n"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * v - n"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n + n * v"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n + v * n"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * v + v"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * v - v"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * (n + v)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * (n - v)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * v + d"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "d * v + d"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "v + d + n * v"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * v + n * v - n"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * v + n - n * v"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * v + n * v + n * v"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * v - n + n * v"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n + (n * v + n)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * v + n + (n * v - n)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * (n * v - n) + n * (n + v)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "(n * v + n) + (n * v - n)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "(n * v + n) + (n * v + n)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n + (n * v + n) - n + (n * v)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "(n + n * v) + (n * v - n) - (n + n * v)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "ne + ve"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "ve + v - n"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n * ve + n * ve"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "(ve + n) - n * (n + v)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "nv + n"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "v(n + v)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n(vn)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "(vn)(nv)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n / v + n"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "(vn)e"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n / v"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "v / n"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n / (v + n)"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "(v + n) / n"
            collection.Add(pif)

            pif = New PatternItem
            ' The strings are stored exactly as written, spacing included, so this entry and the
            ' next differ in spacing as well as content.
            pif.Value = "{n + v} / {v + n}"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "{n + n } / {v + n}"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n + {n} / {v} + ne"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n + {n + v} / {v * n} - n"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "{n} / {v}"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "{v} / {n}"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "{v} / {n} + n"
            collection.Add(pif)

            pif = New PatternItem
            pif.Value = "n + {v} / {n}"
            collection.Add(pif)

            Return collection

        End Function

        ''' <summary>
        ''' Finds the first Info element in the namespace given in the call, searching the
        ''' navigator's own node and its descendants, then scans that element's element children.
        ''' The text of the last child named activity is compared with matchFileType; when no such
        ''' child exists, the compared value is String.Empty.
        ''' </summary>
        Public Function FileIsMatch(ByVal navigator As XPath.XPathNavigator, ByVal matchFileType As String) As Boolean

            Dim itr As XPath.XPathNodeIterator
            itr = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)
            itr.MoveNext()
            itr = itr.Current.SelectChildren(XPath.XPathNodeType.Element)
            Dim itrName, node As String
            node = String.Empty
            If itr.Count > 0 Then
                ' Every child is visited, so a later activity element overwrites an earlier one.
                While itr.MoveNext
                    itrName = itr.Current.Name
                    Select Case itrName
                        Case "activity"
                            ' Value is the element's whole text content, descendant text included.
                            node = itr.Current.Value
                    End Select
                End While
            End If
            ' Returns False unless the text found equals matchFileType.
            If node <> matchFileType Then Return False
            Return True

        End Function

    End Module

End Namespace
