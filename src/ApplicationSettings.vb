' Holds the program's user preferences in module-level fields that start at coded defaults, and
' persists them to appsettings.xml in the application data folder. LoadAppSettings walks the root
' element's children with an XPathNavigator and overwrites a field only when its element is
' present and non-empty, so absent or blank elements keep the defaults. SaveAppSettings rewrites
' the file by passing one XmlTextWriter through the six Write helpers in turn. The element names
' the writers emit must match the Case labels in the loader, or a value is silently dropped on the
' next load. A file stamped with version 4.0 and a build below 14 makes the loader remove every
' other file in the data folder and report failure.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Math
Imports System.Reflection
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports ZallaLor.MathResourceStudio.Properties

Public Module ApplicationSettings

#Region " Declarations "

	Private _version As New AppVersion
	Private _mainWindowDimensions As New WindowDimensions
	''' <summary>
	''' Built from the startup path when the module is first touched. A non-empty ClipartFolder
	''' element in the file replaces it.
	''' </summary>
	Private _clipartFolder As String = Application.StartupPath & "\Clipart"
	Private _defaultInterfaceFont As String = "Verdana"
	Private _defaultWorksheetFont As String = "Arial"
	Private _startPage As Boolean = True
	''' <summary>
	''' The loader falls back to this same 0.66 when the stored zoom fails to parse or exceeds 3, so
	''' a change here should be matched there.
	''' </summary>
	Private _zoom As Decimal = 0.66
	Private _largeToolBarButtons As Boolean = True
	Private _autoSpellchecker As Boolean
	Private _rightPaneWidth As Integer = 260
	Private _leftPaneWidth As Integer = 200
	Private _treeViewFolders As New TreeViewFolders
	''' <summary>
	''' Exposed only through a read-only property, so this one instance lives for the whole run; the
	''' loader clears and refills it rather than replacing it.
	''' </summary>
	Private _recentDocuments As New TCollection(Of RecentDocument)
	Private _dictionary As String = "English (U.S.)"
	''' <summary>
	''' These path settings start empty. The writer saves empty strings as empty elements, and the
	''' loader skips empty elements, so an unset path stays empty across a save and load.
	''' </summary>
	Private _dataFolder As String = String.Empty
	Private _documents As String = String.Empty
	Private _multipleOpsPatternsFilePath As String = String.Empty
	Private _shoppingItemsFilePath As String = String.Empty
	Private _shoppersFilePath As String = String.Empty
	Private _equationsIPatternsFilePath As String = String.Empty
	Private _definedVariablePatternsFilePath As String = String.Empty
	Private _customTextFolder As String = String.Empty
	Private _customTextFile As String = String.Empty
	Private _customTextEditorWidth As Integer = 600
	Private _customTextEditorHeight As Integer = 400
	Private _printCopySettings As New PrintCopySettings
	''' <summary>
	''' Both division formats start at 0 because Integer fields default to zero; the loader only
	''' changes them when a non-empty value is stored.
	''' </summary>
	Private _horizontalDivisionFormat As Integer
	Private _verticalDivisionFormat As Integer
	Private _multiplicationOfFormat As String = "of"
	''' <summary>
	''' Stored and reloaded as a plain integer; no range is enforced here.
	''' </summary>
	Private _backupInterval As Integer = 2
	Private _introductionShown As Boolean

#End Region

#Region " Properties "

	Public Property Version() As AppVersion
		Get
			Return _version
		End Get
		Set(ByVal value As AppVersion)
			_version = value
		End Set
	End Property
	Public Property MainWindowDimensions() As WindowDimensions
		Get
			Return _mainWindowDimensions
		End Get
		Set(ByVal value As WindowDimensions)
			_mainWindowDimensions = value
		End Set
	End Property
	Public Property ClipartFolder() As String
		Get
			Return _clipartFolder
		End Get
		Set(ByVal value As String)
			_clipartFolder = value
		End Set
	End Property
	Public Property DefaultInterfaceFont() As String
		Get
			Return _defaultInterfaceFont
		End Get
		Set(ByVal value As String)
			_defaultInterfaceFont = value
		End Set
	End Property
	Public Property DefaultWorksheetFont() As String
		Get
			Return _defaultWorksheetFont
		End Get
		Set(ByVal value As String)
			_defaultWorksheetFont = value
		End Set
	End Property
	Public Property StartPage() As Boolean
		Get
			Return _startPage
		End Get
		Set(ByVal value As Boolean)
			_startPage = value
		End Set
	End Property
	Public Property Zoom() As Decimal
		Get
			Return _zoom
		End Get
		Set(ByVal value As Decimal)
			_zoom = value
		End Set
	End Property
	Public Property LargeToolBarButtons() As Boolean
		Get
			Return _largeToolBarButtons
		End Get
		Set(ByVal value As Boolean)
			_largeToolBarButtons = value
		End Set
	End Property
	Public Property AutoSpellchecker() As Boolean
		Get
			Return _autoSpellchecker
		End Get
		Set(ByVal value As Boolean)
			_autoSpellchecker = value
		End Set
	End Property
	Public Property RightPaneWidth() As Integer
		Get
			Return _rightPaneWidth
		End Get
		Set(ByVal value As Integer)
			_rightPaneWidth = value
		End Set
	End Property
	Public Property LeftPaneWidth() As Integer
		Get
			Return _leftPaneWidth
		End Get
		Set(ByVal value As Integer)
			_leftPaneWidth = value
		End Set
	End Property
	Public Property TreeViewFolders() As TreeViewFolders
		Get
			Return _treeViewFolders
		End Get
		Set(ByVal value As TreeViewFolders)
			_treeViewFolders = value
		End Set
	End Property
	''' <summary>
	''' No setter, so callers change the list through its own members; the save writes whatever the
	''' collection holds at that moment.
	''' </summary>
	Public ReadOnly Property RecentDocuments() As TCollection(Of RecentDocument)
		Get
			Return _recentDocuments
		End Get
	End Property
	Public Property Dictionary() As String
		Get
			Return _dictionary
		End Get
		Set(ByVal value As String)
			_dictionary = value
		End Set
	End Property
	Public Property DataFolder() As String
		Get
			Return _dataFolder
		End Get
		Set(ByVal value As String)
			_dataFolder = value
		End Set
	End Property
	Public Property DocumentsFolder() As String
		Get
			Return _documents
		End Get
		Set(ByVal value As String)
			_documents = value
		End Set
	End Property
	Public Property MultipleOpsPatternsFilePath() As String
		Get
			Return _multipleOpsPatternsFilePath
		End Get
		Set(ByVal value As String)
			_multipleOpsPatternsFilePath = value
		End Set
	End Property
	Public Property ShoppingItemsFilePath() As String
		Get
			Return _shoppingItemsFilePath
		End Get
		Set(ByVal value As String)
			_shoppingItemsFilePath = value
		End Set
	End Property
	Public Property ShoppersFilePath() As String
		Get
			Return _shoppersFilePath
		End Get
		Set(ByVal value As String)
			_shoppersFilePath = value
		End Set
	End Property
	Public Property EquationsIPatternsFilePath() As String
		Get
			Return _equationsIPatternsFilePath
		End Get
		Set(ByVal value As String)
			_equationsIPatternsFilePath = value
		End Set
	End Property
	Public Property DefinedVariablePatternsFilePath() As String
		Get
			Return _definedVariablePatternsFilePath
		End Get
		Set(ByVal value As String)
			_definedVariablePatternsFilePath = value
		End Set
	End Property
	Public Property CustomTextFolder() As String
		Get
			Return _customTextFolder
		End Get
		Set(ByVal value As String)
			_customTextFolder = value
		End Set
	End Property
	Public Property CustomTextFile() As String
		Get
			Return _customTextFile
		End Get
		Set(ByVal value As String)
			_customTextFile = value
		End Set
	End Property
	Public Property CustomTextEditorWidth() As Integer
		Get
			Return _customTextEditorWidth
		End Get
		Set(ByVal value As Integer)
			_customTextEditorWidth = value
		End Set
	End Property
	Public Property CustomTextEditorHeight() As Integer
		Get
			Return _customTextEditorHeight
		End Get
		Set(ByVal value As Integer)
			_customTextEditorHeight = value
		End Set
	End Property
	Public Property PrintCopySettings() As PrintCopySettings
		Get
			Return _printCopySettings
		End Get
		Set(ByVal value As PrintCopySettings)
			_printCopySettings = value
		End Set
	End Property
	Public Property HorizontalDivisionFormat() As Integer
		Get
			Return _horizontalDivisionFormat
		End Get
		Set(ByVal value As Integer)
			_horizontalDivisionFormat = value
		End Set
	End Property
	Public Property VerticalDivisionFormat() As Integer
		Get
			Return _verticalDivisionFormat
		End Get
		Set(ByVal value As Integer)
			_verticalDivisionFormat = value
		End Set
	End Property
	Public Property MultiplicationOfFormat() As String
		Get
			Return _multiplicationOfFormat
		End Get
		Set(ByVal value As String)
			_multiplicationOfFormat = value
		End Set
	End Property
	Public Property BackupInterval() As Integer
		Get
			Return _backupInterval
		End Get
		Set(ByVal value As Integer)
			_backupInterval = value
		End Set
	End Property
	Public Property IntroductionShown() As Boolean
		Get
			Return _introductionShown
		End Get
		Set(ByVal value As Boolean)
			_introductionShown = value
		End Set
	End Property

#End Region

#Region " Public Methods "

	''' <summary>
	''' Returns True only when the file exists, opens, parses as XML and is walked to the end. It
	''' returns False when the file is missing, cannot be opened, is not well-formed, or carries an
	''' obsolete version. Values read before a failure stay applied. An exception from a value
	''' conversion is not caught here: it leaves the method once the Finally block has closed the
	''' stream.
	''' </summary>
	Public Function LoadAppSettings() As Boolean

		Dim message As String
		Dim majorVersion As Integer
		Dim minorVersion As Integer
		Dim buildVersion As Integer
		Dim filepathAppSettings As String = String.Empty
		Dim fileAppSettings As FileStream = Nothing

		' Built by plain concatenation, so it assumes the returned path has no trailing backslash.
		filepathAppSettings = GlobalSettings.AcquireApplicationDataPath() & "\appsettings.xml"
		' if file does not exist, return False
		If Not File.Exists(filepathAppSettings) Then
			Return False
		End If

		' The helper reports failure through a non-empty message instead of an exception; on
		' success, the stream it opens is the one loaded below.
		message = Utilities.OpenFileStreamReadOnly(fileAppSettings, filepathAppSettings)
		If message <> String.Empty Then
			Utilities.ShowErrorMessage(My.Resources.MessageAppSettingsFileNotAccessed & message)
			Return False
		End If

		Dim xml As New XmlDocument
		' With no resolver, Load does not fetch external DTDs or entities that the file refers to.
		xml.XmlResolver = Nothing
		Try
			xml.Load(fileAppSettings)
		Catch ex As Xml.XmlException
			Utilities.ShowErrorMessage(My.Resources.MessageAppSettingsFileNotLoaded & ex.Message)
			fileAppSettings.Close()
			Return False
		End Try

		Try

			Dim documentNavigator As XPathNavigator
			Dim documentIterator As XPathNodeIterator
			documentNavigator = xml.CreateNavigator
			' Moves from the document node to its first child. In a file written by
			' SaveAppSettings this is the ApplicationSettings element, because the XML declaration
			' is not a node and the comments sit inside the root.
			documentNavigator.MoveToFirstChild()
			' Only element children are selected, so the indentation whitespace and the comments
			' SaveAppSettings writes are skipped.
			documentIterator = documentNavigator.SelectChildren(XPathNodeType.Element)

			While documentIterator.MoveNext()

				' Elements are matched by name alone; the root's name and namespace are never
				' checked, and unknown names fall through with no effect.
				Select Case documentIterator.Current.Name
					Case "Version"
						Dim versionNavigator As XPathNavigator
						Dim versionIterator As XPathNodeIterator
						versionNavigator = documentIterator.Current
						versionIterator = versionNavigator.SelectChildren(XPathNodeType.Element)

						' Major, Minor and Build are parsed; Revision is matched but ignored. Any
						' part that is absent stays at 0.
						While versionIterator.MoveNext()
							Select Case versionIterator.Current.Name
								Case "Major"
									majorVersion = IntegerStringToInvariantInteger(versionIterator.Current.Value)
								Case "Minor"
									minorVersion = IntegerStringToInvariantInteger(versionIterator.Current.Value)
								Case "Build"
									buildVersion = IntegerStringToInvariantInteger(versionIterator.Current.Value)
								Case "Revision"
								Case Else
							End Select
						End While
						' Example: a file saved by 4.0.12 gives 4, 0 and 12, so the other data
						' files are removed and False is returned. Files from 4.0.14 or 4.1.3
						' pass. SaveAppSettings writes Version first, so this check runs before
						' any other stored value is applied. The Return still runs the outer
						' Finally.
						If (majorVersion = 4) And (minorVersion = 0) And (buildVersion < 14) Then
							fileAppSettings.Close()
							DeleteObsoleteSettings()
							Return False
						End If

					Case "MainWindowDimensions"
						Dim mainWindowDimensionsNavigator As XPathNavigator
						Dim mainWindowDimensionsIterator As XPathNodeIterator
						mainWindowDimensionsNavigator = documentIterator.Current
						mainWindowDimensionsIterator = mainWindowDimensionsNavigator.SelectChildren(XPathNodeType.Element)

						While mainWindowDimensionsIterator.MoveNext()
							Select Case mainWindowDimensionsIterator.Current.Name
								Case "Width"
									' The empty check keeps the current dimension instead of
									' parsing an empty string.
									If mainWindowDimensionsIterator.Current.Value <> String.Empty Then
										MainWindowDimensions.Width = IntegerStringToInvariantInteger(mainWindowDimensionsIterator.Current.Value)
									End If
								Case "Height"
									If mainWindowDimensionsIterator.Current.Value <> String.Empty Then
										MainWindowDimensions.Height = IntegerStringToInvariantInteger(mainWindowDimensionsIterator.Current.Value)
									End If
								Case "Left"
									If mainWindowDimensionsIterator.Current.Value <> String.Empty Then
										MainWindowDimensions.Left = IntegerStringToInvariantInteger(mainWindowDimensionsIterator.Current.Value)
									End If
								Case "Top"
									If mainWindowDimensionsIterator.Current.Value <> String.Empty Then
										MainWindowDimensions.Top = IntegerStringToInvariantInteger(mainWindowDimensionsIterator.Current.Value)
									End If
								Case "WindowState"
									If mainWindowDimensionsIterator.Current.Value <> String.Empty Then
										MainWindowDimensions.WindowState = IntegerStringToInvariantInteger(mainWindowDimensionsIterator.Current.Value)
									End If
							End Select
						End While


					' Each folder keeps its current value unless the file supplies a non-empty
					' one; folder names the loader does not list are ignored.
					Case "TreeViewFolders"
						Dim treeViewFoldersNavigator As XPathNavigator
						Dim treeViewFoldersIterator As XPathNodeIterator
						treeViewFoldersNavigator = documentIterator.Current
						treeViewFoldersIterator = treeViewFoldersNavigator.SelectChildren(XPathNodeType.Element)

						While treeViewFoldersIterator.MoveNext()
							Select Case treeViewFoldersIterator.Current.Name
								Case "Algebra"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.Algebra = treeViewFoldersIterator.Current.Value
									End If
								Case "AdvancedNumberOperations"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.AdvancedNumberOperations = treeViewFoldersIterator.Current.Value
									End If
								Case "BasicNumberOperations"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.BasicNumberOperations = treeViewFoldersIterator.Current.Value
									End If
								Case "TablesAndDrills"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.TablesAndDrills = treeViewFoldersIterator.Current.Value
									End If
								Case "Fractions"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.Fractions = treeViewFoldersIterator.Current.Value
									End If
								Case "NumberConcepts"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.NumberConcepts = treeViewFoldersIterator.Current.Value
									End If
								Case "Numeration"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.Numeration = treeViewFoldersIterator.Current.Value
									End If
								Case "RatioPercent"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.RatioPercent = treeViewFoldersIterator.Current.Value
									End If
								Case "Time"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.Time = treeViewFoldersIterator.Current.Value
									End If
								Case "Geometry"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.Geometry = treeViewFoldersIterator.Current.Value
									End If
								Case "Puzzles"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.Puzzles = treeViewFoldersIterator.Current.Value
									End If
								Case "Measurement"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.Measurement = treeViewFoldersIterator.Current.Value
									End If
								Case "Graphing"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.Graphing = treeViewFoldersIterator.Current.Value
									End If
								Case "Coordinates"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.Coordinates = treeViewFoldersIterator.Current.Value
									End If
								Case "Money"
									If treeViewFoldersIterator.Current.Value <> String.Empty Then
										TreeViewFolders.Money = treeViewFoldersIterator.Current.Value
									End If
							End Select
						End While

					Case "PrintCopySettings"
						Dim printCopySettingsNavigator As XPathNavigator
						Dim printCopySettingsIterator As XPathNodeIterator
						printCopySettingsNavigator = documentIterator.Current
						printCopySettingsIterator = printCopySettingsNavigator.SelectChildren(XPathNodeType.Element)

						While printCopySettingsIterator.MoveNext()
							Select Case printCopySettingsIterator.Current.Name
								Case "SaveCopySettings"
									If printCopySettingsIterator.Current.Value <> String.Empty Then
										' Assigned straight from the element text, so the
										' conversion to the property's type is left to Visual
										' Basic.
										PrintCopySettings.SaveCopySettings = printCopySettingsIterator.Current.Value
									End If

								Case "Documents"
									If printCopySettingsIterator.Current.Value <> String.Empty Then
										' Documents and Keys go through the integer parser;
										' SaveCopySettings and Collate are assigned as text.
										PrintCopySettings.Documents = IntegerStringToInvariantInteger(printCopySettingsIterator.Current.Value)
									End If

								Case "Keys"
									If printCopySettingsIterator.Current.Value <> String.Empty Then
										PrintCopySettings.Keys = IntegerStringToInvariantInteger(printCopySettingsIterator.Current.Value)
									End If

								Case "Collate"
									If printCopySettingsIterator.Current.Value <> String.Empty Then
										PrintCopySettings.Collate = printCopySettingsIterator.Current.Value
									End If

							End Select
						End While

					' Each RecentDocument element is read only for its first child element, which
					' WriteRecentDocuments always writes as FilePath.
					Case "RecentDocuments"
						Dim recentDocumentsNavigator As XPathNavigator
						Dim recentDocumentsIterator As XPathNodeIterator
						Dim recentDocumentNavigator As XPathNavigator
						Dim recentDocumentIterator As XPathNodeIterator
						recentDocumentsNavigator = documentIterator.Current
						recentDocumentsIterator = recentDocumentsNavigator.SelectChildren(XPathNodeType.Element)

						' Read afresh, so a second load does not add the paths again.
						RecentDocuments.Clear()
						While recentDocumentsIterator.MoveNext()
							recentDocumentNavigator = recentDocumentsIterator.Current
							recentDocumentIterator = recentDocumentNavigator.SelectChildren(XPathNodeType.Element)

							recentDocumentIterator.MoveNext()
							If recentDocumentIterator.Current.Value <> String.Empty Then
								' Appended in file order, the order WriteRecentDocuments saved them (most recent
								' first); AddToRecentDocuments would put each at the top and reverse the list.
								RecentDocuments.Add(New RecentDocument With {.FilePath = recentDocumentIterator.Current.Value, .FileName = IO.Path.GetFileName(recentDocumentIterator.Current.Value)})
							End If
						End While

					Case "ClipartFolder"
						If documentIterator.Current.Value <> String.Empty Then
							ClipartFolder = documentIterator.Current.Value
						End If
					Case "DefaultInterfaceFont"
						If documentIterator.Current.Value <> String.Empty Then
							DefaultInterfaceFont = documentIterator.Current.Value
						End If
					Case "DefaultWorksheetFont"
						If documentIterator.Current.Value <> String.Empty Then
							DefaultWorksheetFont = documentIterator.Current.Value
						End If
					Case "StartPage"
						If documentIterator.Current.Value <> String.Empty Then
							' A string assigned to a Boolean relies on Visual Basic's conversion,
							' which accepts the True and False text the writer produces. Other
							' text throws InvalidCastException, which this method does not catch.
							StartPage = documentIterator.Current.Value
						End If
					Case "Zoom"
						If documentIterator.Current.Value <> String.Empty Then
							' ArgumentNullException is caught before ArgumentException because it
							' derives from it; in the reverse order the specific clause could
							' never run.
							Try
								Zoom = (DecimalStringToInvariantDecimal(documentIterator.Current.Value))
							Catch ex As ArgumentNullException
								Zoom = 0.66
							Catch ex As OverflowException
								Zoom = 0.66
							Catch ex As FormatException
								Zoom = 0.66
							Catch ex As ArgumentException
								Zoom = 0.66
							End Try
							' Parsed values above 3 are also reset, so 2.5 is kept and 4 becomes
							' 0.66. No lower bound is applied here.
							If Zoom > 3 Then
								Zoom = 0.66
							End If
						End If
					Case "LargeToolBarButtons"
						If documentIterator.Current.Value <> String.Empty Then
							LargeToolBarButtons = documentIterator.Current.Value
						End If
					Case "AutoSpellchecker"
						If documentIterator.Current.Value <> String.Empty Then
							AutoSpellchecker = documentIterator.Current.Value
						End If
					Case "RightPaneWidth"
						If documentIterator.Current.Value <> String.Empty Then
							RightPaneWidth = IntegerStringToInvariantInteger(documentIterator.Current.Value)
						End If
					Case "LeftPaneWidth"
						If documentIterator.Current.Value <> String.Empty Then
							LeftPaneWidth = IntegerStringToInvariantInteger(documentIterator.Current.Value)
						End If
					Case "Dictionary"
						If documentIterator.Current.Value <> String.Empty Then
							Dictionary = documentIterator.Current.Value
						End If
					Case "DataFolder"
						If documentIterator.Current.Value <> String.Empty Then
							DataFolder = documentIterator.Current.Value
						End If
					Case "DocumentsFolder"
						If documentIterator.Current.Value <> String.Empty Then
							DocumentsFolder = documentIterator.Current.Value
						End If
					Case "MultipleOpsPatternsFilePath"
						If documentIterator.Current.Value <> String.Empty Then
							MultipleOpsPatternsFilePath = documentIterator.Current.Value
						End If
					Case "ShoppingItemsFilePath"
						If documentIterator.Current.Value <> String.Empty Then
							ShoppingItemsFilePath = documentIterator.Current.Value
						End If
					Case "ShoppersFilePath"
						If documentIterator.Current.Value <> String.Empty Then
							ShoppersFilePath = documentIterator.Current.Value
						End If
					Case "EquationsIPatternsFilePath"
						If documentIterator.Current.Value <> String.Empty Then
							EquationsIPatternsFilePath = documentIterator.Current.Value
						End If
					Case "DefinedVariablePatternsFilePath"
						If documentIterator.Current.Value <> String.Empty Then
							DefinedVariablePatternsFilePath = documentIterator.Current.Value
						End If
					Case "CustomTextFolder"
						If documentIterator.Current.Value <> String.Empty Then
							CustomTextFolder = documentIterator.Current.Value
						End If
					Case "CustomTextFile"
						If documentIterator.Current.Value <> String.Empty Then
							CustomTextFile = documentIterator.Current.Value
						End If
					' Height is matched before Width here and in WriteOtherProperties. Because
					' matching is by name, the order of the elements in the file does not matter.
					Case "CustomTextEditorHeight"
						If documentIterator.Current.Value <> String.Empty Then
							CustomTextEditorHeight = IntegerStringToInvariantInteger(documentIterator.Current.Value)
						End If
					Case "CustomTextEditorWidth"
						If documentIterator.Current.Value <> String.Empty Then
							CustomTextEditorWidth = IntegerStringToInvariantInteger(documentIterator.Current.Value)
						End If
					Case "HorizontalDivisionFormat"
						If documentIterator.Current.Value <> String.Empty Then
							HorizontalDivisionFormat = IntegerStringToInvariantInteger(documentIterator.Current.Value)
						End If
					Case "VerticalDivisionFormat"
						If documentIterator.Current.Value <> String.Empty Then
							VerticalDivisionFormat = IntegerStringToInvariantInteger(documentIterator.Current.Value)
						End If
					Case "MultiplicationOfFormat"
						If documentIterator.Current.Value <> String.Empty Then
							MultiplicationOfFormat = documentIterator.Current.Value
						End If
					Case "BackupInterval"
						If documentIterator.Current.Value <> String.Empty Then
							BackupInterval = IntegerStringToInvariantInteger(documentIterator.Current.Value)
						End If
					Case "IntroductionShown"
						If documentIterator.Current.Value <> String.Empty Then
							IntroductionShown = documentIterator.Current.Value
						End If
				End Select
			End While

			' Returning inside the Try still runs the Finally, so the stream is closed on every
			' exit from this block.
			Return True

		Finally
			fileAppSettings.Close()
		End Try

	End Function

	''' <summary>
	''' Rewrites the whole document from the current field values each time. It returns False, after
	''' showing a message, when the file stream or the XML writer cannot be obtained.
	''' </summary>
	Public Function SaveAppSettings() As Boolean

		Dim message As String
		Dim filepathAppSettings As String
		Dim fileAppSettings As FileStream = Nothing

		filepathAppSettings = GlobalSettings.AcquireApplicationDataPath() & "\appsettings.xml"

		' The same error-string convention as the read path: an empty message means the stream was
		' created.
		message = Utilities.CreateFileStreamWrite(fileAppSettings, filepathAppSettings)
		If message <> String.Empty Then
			Utilities.ShowErrorMessage(My.Resources.MessageAppSettingsFileNotAccessed & message)
			Return False
		End If

		Dim writer As XmlTextWriter

		writer = XmlUtilities.GetXmlTextWriter(fileAppSettings)

		If writer Is Nothing Then
			Utilities.ShowErrorMessage(My.Resources.MessageAppSettingsFileNotWrittenTo & message)
			fileAppSettings.Close()
			Return False
		End If

		' Indentation only changes the layout; the loader reads element children and ignores the
		' whitespace between them.
		writer.Formatting = Formatting.Indented
		writer.Indentation = 4

		writer.WriteStartDocument()

		' Child elements are written with the same namespace URI, so they take the default
		' namespace without a prefix, and their names match the loader's Case labels exactly.
		writer.WriteStartElement("ApplicationSettings", "http://www.zallalor.com")
		' These comments are written inside the root element; the loader never sees them because
		' it selects only element nodes.
		writer.WriteComment(My.Resources.TextCompanyWebsite)
		writer.WriteComment(My.Resources.TextCompanyEmail)
		writer.WriteComment(My.Resources.MessageXMLWarning)

		' Version must stay first so that the loader can reject an obsolete file before any other
		' stored value is applied.
		writer = WriteVersion(writer)
		writer = WriteMainWindowDimensions(writer)
		writer = WriteTreeViewFolders(writer)
		writer = WritePrintCopySettings(writer)
		writer = WriteRecentDocuments(writer)
		writer = WriteOtherProperties(writer)

		writer.WriteEndElement()

		writer.WriteEndDocument()
		' Flush pushes buffered output into the stream before it is closed. Closing the stream,
		' not the writer, releases the file.
		writer.Flush()
		fileAppSettings.Close()

		Return True

	End Function

	''' <summary>
	''' Stamps the file with the running application's version. The loader compares Major, Minor and
	''' Build against the 4.0 build 14 cutoff.
	''' </summary>
	Private Function WriteVersion(ByVal writer As XmlTextWriter) As XmlTextWriter

		writer.WriteStartElement("Version", "http://www.zallalor.com")
		' The integer parts are passed where strings are expected, so Visual Basic converts them
		' implicitly.
		writer.WriteElementString("Major", My.Application.Info.Version.Major)
		writer.WriteElementString("Minor", My.Application.Info.Version.Minor)
		writer.WriteElementString("Build", My.Application.Info.Version.Build)
		writer.WriteElementString("Revision", My.Application.Info.Version.Revision)
		writer.WriteEndElement()

		Return writer

	End Function

	''' <summary>
	''' Writes the five dimension values that the loader's MainWindowDimensions case reads back by
	''' name.
	''' </summary>
	Private Function WriteMainWindowDimensions(ByVal writer As XmlTextWriter) As XmlTextWriter

		writer.WriteStartElement("MainWindowDimensions", "http://www.zallalor.com")
		writer.WriteElementString("Width", MainWindowDimensions.Width)
		writer.WriteElementString("Height", MainWindowDimensions.Height)
		writer.WriteElementString("Left", MainWindowDimensions.Left)
		writer.WriteElementString("Top", MainWindowDimensions.Top)
		writer.WriteElementString("WindowState", MainWindowDimensions.WindowState)
		writer.WriteEndElement()

		Return writer

	End Function

	''' <summary>
	''' Each folder string is written even when empty; on reload, an empty element leaves that
	''' folder at whatever value it already has.
	''' </summary>
	Private Function WriteTreeViewFolders(ByVal writer As XmlTextWriter) As XmlTextWriter

		writer.WriteStartElement("TreeViewFolders", "http://www.zallalor.com")
		writer.WriteElementString("Algebra", TreeViewFolders.Algebra)
		writer.WriteElementString("AdvancedNumberOperations", TreeViewFolders.AdvancedNumberOperations)
		writer.WriteElementString("BasicNumberOperations", TreeViewFolders.BasicNumberOperations)
		writer.WriteElementString("TablesAndDrills", TreeViewFolders.TablesAndDrills)
		writer.WriteElementString("Fractions", TreeViewFolders.Fractions)
		writer.WriteElementString("NumberConcepts", TreeViewFolders.NumberConcepts)
		writer.WriteElementString("Numeration", TreeViewFolders.Numeration)
		writer.WriteElementString("RatioPercent", TreeViewFolders.RatioPercent)
		writer.WriteElementString("Time", TreeViewFolders.Time)
		writer.WriteElementString("Geometry", TreeViewFolders.Geometry)
		writer.WriteElementString("Puzzles", TreeViewFolders.Puzzles)
		writer.WriteElementString("Measurement", TreeViewFolders.Measurement)
		writer.WriteElementString("Graphing", TreeViewFolders.Graphing)
		writer.WriteElementString("Coordinates", TreeViewFolders.Coordinates)
		writer.WriteElementString("Money", TreeViewFolders.Money)
		writer.WriteEndElement()

		Return writer

	End Function

	''' <summary>
	''' The four values written here match the four names the loader's PrintCopySettings case
	''' handles.
	''' </summary>
	Private Function WritePrintCopySettings(ByVal writer As XmlTextWriter) As XmlTextWriter

		writer.WriteStartElement("PrintCopySettings", "http://www.zallalor.com")
		writer.WriteElementString("SaveCopySettings", PrintCopySettings.SaveCopySettings)
		writer.WriteElementString("Documents", PrintCopySettings.Documents)
		writer.WriteElementString("Keys", PrintCopySettings.Keys)
		writer.WriteElementString("Collate", PrintCopySettings.Collate)
		writer.WriteEndElement()

		Return writer

	End Function

	''' <summary>
	''' Writes the paths in collection order, which is the order the loader appends them in. Only
	''' FilePath is stored; FileName is rebuilt from it on load.
	''' </summary>
	Private Function WriteRecentDocuments(ByVal writer As XmlTextWriter) As XmlTextWriter

		writer.WriteStartElement("RecentDocuments", "http://www.zallalor.com")
		Dim counterRecentDocuments As Integer = 0

		' Stops once the counter passes the last index. With three documents, indices 0, 1 and 2
		' are written; with none, the condition 0 > -1 holds at once, and an empty RecentDocuments
		' element results.
		Do Until counterRecentDocuments > RecentDocuments.Count - 1

			writer.WriteStartElement("RecentDocument", "http://www.zallalor.com")
			writer.WriteElementString("FilePath", RecentDocuments.Item(counterRecentDocuments).FilePath)
			writer.WriteEndElement()
			counterRecentDocuments += 1

		Loop

		writer.WriteEndElement()

		Return writer

	End Function

	''' <summary>
	''' Writes these values directly under the root, with no wrapper element, to match the loader's
	''' top-level Case labels.
	''' </summary>
	Private Function WriteOtherProperties(ByVal writer As XmlTextWriter) As XmlTextWriter

		writer.WriteElementString("ClipartFolder", ClipartFolder)
		writer.WriteElementString("DefaultInterfaceFont", DefaultInterfaceFont)
		writer.WriteElementString("DefaultWorksheetFont", DefaultWorksheetFont)
		' Booleans are converted implicitly and come out as True or False, the text the loader's
		' Boolean assignments accept.
		writer.WriteElementString("StartPage", StartPage)
		' Invariant formatting keeps the decimal point as a period whatever the user's locale, so
		' 0.66 is written as 0.66 and never as 0,66. This matches the invariant parse used on
		' load.
		writer.WriteElementString("Zoom", Zoom.ToString((System.Globalization.CultureInfo.InvariantCulture)))
		writer.WriteElementString("LargeToolBarButtons", LargeToolBarButtons)
		writer.WriteElementString("AutoSpellchecker", AutoSpellchecker)
		writer.WriteElementString("RightPaneWidth", RightPaneWidth)
		writer.WriteElementString("LeftPaneWidth", LeftPaneWidth)
		writer.WriteElementString("Dictionary", Dictionary)
		writer.WriteElementString("DataFolder", DataFolder)
		writer.WriteElementString("DocumentsFolder", DocumentsFolder)
		writer.WriteElementString("MultipleOpsPatternsFilePath", MultipleOpsPatternsFilePath)
		writer.WriteElementString("ShoppingItemsFilePath", ShoppingItemsFilePath)
		writer.WriteElementString("ShoppersFilePath", ShoppersFilePath)
		writer.WriteElementString("EquationsIPatternsFilePath", EquationsIPatternsFilePath)
		writer.WriteElementString("DefinedVariablePatternsFilePath", DefinedVariablePatternsFilePath)
		writer.WriteElementString("CustomTextFolder", CustomTextFolder)
		writer.WriteElementString("CustomTextFile", CustomTextFile)
		writer.WriteElementString("CustomTextEditorHeight", CustomTextEditorHeight)
		writer.WriteElementString("CustomTextEditorWidth", CustomTextEditorWidth)
		writer.WriteElementString("HorizontalDivisionFormat", HorizontalDivisionFormat)
		writer.WriteElementString("VerticalDivisionFormat", VerticalDivisionFormat)
		writer.WriteElementString("MultiplicationOfFormat", MultiplicationOfFormat)
		writer.WriteElementString("BackupInterval", BackupInterval)
		writer.WriteElementString("IntroductionShown", IntroductionShown)

		Return writer

	End Function

#End Region

#Region " Private Methods "

	''' <summary>
	''' Called only from the version check in LoadAppSettings. It removes every file in the
	''' application data folder except appsettings.xml and leaves subfolders alone.
	''' </summary>
	Private Sub DeleteObsoleteSettings()

		Dim files As FileInfo()
		Dim filecounter As Integer
		Dim appfolder As DirectoryInfo

		Dim dataFolderPath As String = GlobalSettings.AcquireApplicationDataPath()
		appfolder = New DirectoryInfo(dataFolderPath)
		' If the folder cannot be listed for one of these three reasons, nothing is deleted and
		' control returns quietly. LoadAppSettings still returns False.
		Try
			files = appfolder.GetFiles("*.*")
		Catch ex As Security.SecurityException
			Return
		Catch ex As ArgumentNullException
			Return
		Catch ex As DirectoryNotFoundException
			Return
		End Try

		' Works on the array captured above, so the deletions do not affect which entries are
		' visited. An exception from Delete is not caught and propagates to the caller.
		For filecounter = files.Length - 1 To 0 Step -1
			' The file being kept is matched by exact name, so the settings file itself survives
			' while the other files in the folder are deleted.
			If files(filecounter).Name <> "appsettings.xml" Then
				files(filecounter).Delete()
			End If
		Next

	End Sub

#End Region
End Module
