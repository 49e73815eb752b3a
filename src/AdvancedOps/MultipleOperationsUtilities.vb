' Opens and parses XML files from disk, supplies the built-in list of expression patterns, and
' tests whether a parsed document declares a given activity type. VerifyFilePath turns an empty or
' missing path into String.Empty, and GetXmlDocument turns any open or XML parse failure into
' Nothing, so those failures show up as return values rather than exceptions. FileIsMatch works on
' an XPathNavigator, so a document loaded by GetXmlDocument needs a navigator created from it
' before it can be tested. The members share no state, and each call stands alone.
Imports System.IO
Imports System.Xml
Imports System.Linq
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace AdvancedOps
    
    Module MultipleOperationsUtilities

        ''' <summary>
        ''' Returns the path unchanged only when it is non-empty and names an existing file,
        ''' otherwise String.Empty. VB string equality treats Nothing as equal to String.Empty, so a
        ''' Nothing path also yields String.Empty. A directory path does too, because File.Exists is
        ''' False for directories.
        ''' </summary>
        Public Function VerifyFilePath(filePath As String) As String
            If filePath = String.Empty Then
                Return String.Empty
            Else
                If Not File.Exists(filePath) Then
                    Return String.Empty
                End If
            End If

            Return filePath

        End Function

        Public Function GetXmlDocument(filePath As String) As XmlDocument
            Dim returnXmlDoc As New XmlDocument
            ' Clearing the resolver stops Load from fetching external DTDs or entities that the
            ' file refers to.
            returnXmlDoc.XmlResolver = Nothing
            Dim xmlStream As FileStream

            Try
                ' Opens the file read-only with FileShare.None. The open fails with an IOException
                ' if another handle already has the file open, and no one else can open it until
                ' Close runs.
                xmlStream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)

            Catch e1 As ArgumentNullException

                ' Every open failure maps to Nothing. The derived types must come before their
                ' base classes IOException and ArgumentException, because the first matching Catch
                ' wins.
                Return Nothing
            Catch e2 As ArgumentOutOfRangeException
                Return Nothing
            Catch e3 As ArgumentException
                Return Nothing
            Catch e4 As UnauthorizedAccessException
                Return Nothing
            Catch e5 As NotSupportedException
                Return Nothing
            Catch e6 As DirectoryNotFoundException
                Return Nothing
            Catch e7 As PathTooLongException
                Return Nothing
            Catch e8 As FileNotFoundException
                Return Nothing
            Catch e9 As IOException
                Return Nothing
            End Try

            Try
                ' Only XmlException is caught here, and other errors from Load propagate. The
                ' Finally still closes the stream on every path, including the early Return.
                returnXmlDoc.Load(xmlStream)
            Catch x As XmlException
                Return Nothing
            Finally
                xmlStream.Close()
            End Try

            Return returnXmlDoc
        End Function

#Region " Patterns "

        ''' <summary>
        ''' Builds a new collection of 19 patterns on each call, so changing the result never
        ''' affects a later call. Only the first two are marked Active, and the rest keep
        ''' PatternItem's default of False.
        ''' </summary>
        Public Function GetDefaultPatterns() As TCollection(Of PatternItem)
            Dim tempPattern As PatternItem
            Dim patterns As New TCollection(Of PatternItem)()

            ' create defalt patterns 
            tempPattern = New PatternItem()
            tempPattern.Value = "n + n + n"
            tempPattern.Active = True
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "n + n + n + n"
            tempPattern.Active = True
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "d + d + d"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "n + n - n + n"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "n * n + n"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "n * (n + n)"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "(n + n) * (n + n)"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "(n + n) / n"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "(n * n) - (n + n)"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "d * n"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "n + ne"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "(n + n)e"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "n + ne + n + ne"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "(n + n)e + (n + n)e"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "n * n * n"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "(ne) * (ne) + n"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "(de) * (de) + d"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            tempPattern.Value = "(n + n)(n + n)"
            patterns.Add(tempPattern)

            tempPattern = New PatternItem()
            ' The leading space is stored as part of this pattern's Value.
            tempPattern.Value = " n(n + n)"
            patterns.Add(tempPattern)

            Return patterns
        End Function

#End Region

        ''' <summary>
        ''' Takes the first Info element in the given namespace, where the navigator's own node
        ''' counts as a candidate, and compares the text of its activity child with matchFileType.
        ''' If there are several activity children, the last one wins, and Value includes all
        ''' descendant text. If there is none, the stored value stays String.Empty, so only an empty
        ''' or Nothing matchFileType matches. Example: an activity child with the text "Sums" and a
        ''' matchFileType of "Sums" returns True.
        ''' </summary>
        Public Function FileIsMatch(navigator As XPathNavigator, matchFileType As String) As Boolean

            Dim matchFileTypeOk As Boolean = False
            Dim workNode As XPathNodeIterator

            workNode = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)
            workNode.MoveNext()
            workNode = workNode.Current.SelectChildren(XPathNodeType.Element)

            Dim pedagogicalModel As String
            pedagogicalModel = String.Empty
            If workNode.Count > 0 Then
                While workNode.MoveNext
                    Dim key As String = workNode.Current.Name
                    Select Case key
                        Case "activity"
                            pedagogicalModel = workNode.Current.Value

                    End Select
                End While
            End If
            If pedagogicalModel = matchFileType Then
                Return True
            End If

            Return False
        End Function

    End Module

End Namespace
