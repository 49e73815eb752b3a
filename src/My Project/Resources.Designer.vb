' Hand-written, not generated: the program reaches its strings and images as My.Resources.X and
' as My.Resources.Resources.X. A Module in Namespace My.Resources serves both spellings, which the
' class that the resource generator writes would not. Every property reads Resources.resx, embedded
' as ZallaLor.MathResourceStudio.Resources.resources.
Namespace My.Resources

    ''' <summary>
    ''' The program's strings and images, one property per entry of Resources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        ''' <summary>
        ''' The resource manager over the embedded resources, created on first use.
        ''' </summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ZallaLor.MathResourceStudio.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The culture the lookups use; Nothing means the current UI culture.
        ''' </summary>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

#Region " Strings "

        Friend ReadOnly Property EditorColorControlTabCustomColors() As String
            Get
                Return ResourceManager.GetString("EditorColorControlTabCustomColors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EditorColorControlTabRecentColors() As String
            Get
                Return ResourceManager.GetString("EditorColorControlTabRecentColors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EditorColorControlTabStandardColors() As String
            Get
                Return ResourceManager.GetString("EditorColorControlTabStandardColors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstructionsAddition() As String
            Get
                Return ResourceManager.GetString("InstructionsAddition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstructionsCompleteGraph() As String
            Get
                Return ResourceManager.GetString("InstructionsCompleteGraph", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstructionsDivision() As String
            Get
                Return ResourceManager.GetString("InstructionsDivision", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstructionsMultiplication() As String
            Get
                Return ResourceManager.GetString("InstructionsMultiplication", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstructionsSubtraction() As String
            Get
                Return ResourceManager.GetString("InstructionsSubtraction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstructionsTable() As String
            Get
                Return ResourceManager.GetString("InstructionsTable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelArea() As String
            Get
                Return ResourceManager.GetString("LabelArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelExerciseSets() As String
            Get
                Return ResourceManager.GetString("LabelExerciseSets", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelOptions() As String
            Get
                Return ResourceManager.GetString("LabelOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelOptionsSection() As String
            Get
                Return ResourceManager.GetString("LabelOptionsSection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelPerimeter() As String
            Get
                Return ResourceManager.GetString("LabelPerimeter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelPrint() As String
            Get
                Return ResourceManager.GetString("LabelPrint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelSide() As String
            Get
                Return ResourceManager.GetString("LabelSide", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelSpace() As String
            Get
                Return ResourceManager.GetString("LabelSpace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelValueArabic() As String
            Get
                Return ResourceManager.GetString("LabelValueArabic", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelValueRoman() As String
            Get
                Return ResourceManager.GetString("LabelValueRoman", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageAppSettingsFileNotAccessed() As String
            Get
                Return ResourceManager.GetString("MessageAppSettingsFileNotAccessed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageAppSettingsFileNotLoaded() As String
            Get
                Return ResourceManager.GetString("MessageAppSettingsFileNotLoaded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageAppSettingsFileNotWrittenTo() As String
            Get
                Return ResourceManager.GetString("MessageAppSettingsFileNotWrittenTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageBaseMustBeBetween() As String
            Get
                Return ResourceManager.GetString("MessageBaseMustBeBetween", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageBrowserNotOpened() As String
            Get
                Return ResourceManager.GetString("MessageBrowserNotOpened", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageCloseTheCurrentCollection1() As String
            Get
                Return ResourceManager.GetString("MessageCloseTheCurrentCollection1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageCloseTheCurrentCollection2() As String
            Get
                Return ResourceManager.GetString("MessageCloseTheCurrentCollection2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageCustomTextFileNotOpened() As String
            Get
                Return ResourceManager.GetString("MessageCustomTextFileNotOpened", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageDesignGroupCannotBeOpened() As String
            Get
                Return ResourceManager.GetString("MessageDesignGroupCannotBeOpened", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageDocumentFileCannotBeOpened() As String
            Get
                Return ResourceManager.GetString("MessageDocumentFileCannotBeOpened", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageDuplicateExercises() As String
            Get
                Return ResourceManager.GetString("MessageDuplicateExercises", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageEnterANumberBetween() As String
            Get
                Return ResourceManager.GetString("MessageEnterANumberBetween", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageExponentMustBeBetween() As String
            Get
                Return ResourceManager.GetString("MessageExponentMustBeBetween", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageFileCannotBeOpened() As String
            Get
                Return ResourceManager.GetString("MessageFileCannotBeOpened", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageFontSizeMsg() As String
            Get
                Return ResourceManager.GetString("MessageFontSizeMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageHighPriceNotValid() As String
            Get
                Return ResourceManager.GetString("MessageHighPriceNotValid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageLowPriceNotValid() As String
            Get
                Return ResourceManager.GetString("MessageLowPriceNotValid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageNoCommonSansSerifFont() As String
            Get
                Return ResourceManager.GetString("MessageNoCommonSansSerifFont", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageNoEditor() As String
            Get
                Return ResourceManager.GetString("MessageNoEditor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageNoItemsToSave() As String
            Get
                Return ResourceManager.GetString("MessageNoItemsToSave", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageNotValidNumber() As String
            Get
                Return ResourceManager.GetString("MessageNotValidNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageNumberCannotBeGreaterThan() As String
            Get
                Return ResourceManager.GetString("MessageNumberCannotBeGreaterThan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessagePrintError() As String
            Get
                Return ResourceManager.GetString("MessagePrintError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessagePrinterNotAvailable() As String
            Get
                Return ResourceManager.GetString("MessagePrinterNotAvailable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageSaveChangesToCollection() As String
            Get
                Return ResourceManager.GetString("MessageSaveChangesToCollection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageSaveChangesToFile() As String
            Get
                Return ResourceManager.GetString("MessageSaveChangesToFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageSelectAtLeastOneItem() As String
            Get
                Return ResourceManager.GetString("MessageSelectAtLeastOneItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageXMLWarning() As String
            Get
                Return ResourceManager.GetString("MessageXMLWarning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MesssageInvalidCharacter() As String
            Get
                Return ResourceManager.GetString("MesssageInvalidCharacter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumericValue0() As String
            Get
                Return ResourceManager.GetString("NumericValue0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumericValue1() As String
            Get
                Return ResourceManager.GetString("NumericValue1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolAddition() As String
            Get
                Return ResourceManager.GetString("SymbolAddition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolColon() As String
            Get
                Return ResourceManager.GetString("SymbolColon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolCurrencyCent() As String
            Get
                Return ResourceManager.GetString("SymbolCurrencyCent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolCurrencyDollar() As String
            Get
                Return ResourceManager.GetString("SymbolCurrencyDollar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolCurrencyEuro() As String
            Get
                Return ResourceManager.GetString("SymbolCurrencyEuro", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolCurrencyPound() As String
            Get
                Return ResourceManager.GetString("SymbolCurrencyPound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolDivision() As String
            Get
                Return ResourceManager.GetString("SymbolDivision", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolEquivalent() As String
            Get
                Return ResourceManager.GetString("SymbolEquivalent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolMultiplication() As String
            Get
                Return ResourceManager.GetString("SymbolMultiplication", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolMultiplicationDot() As String
            Get
                Return ResourceManager.GetString("SymbolMultiplicationDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolNumber() As String
            Get
                Return ResourceManager.GetString("SymbolNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolOf() As String
            Get
                Return ResourceManager.GetString("SymbolOf", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolPercent() As String
            Get
                Return ResourceManager.GetString("SymbolPercent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolQuestionMark() As String
            Get
                Return ResourceManager.GetString("SymbolQuestionMark", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolSolidus() As String
            Get
                Return ResourceManager.GetString("SymbolSolidus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SymbolSubtraction() As String
            Get
                Return ResourceManager.GetString("SymbolSubtraction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TextAnd() As String
            Get
                Return ResourceManager.GetString("TextAnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TextCompanyEmail() As String
            Get
                Return ResourceManager.GetString("TextCompanyEmail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TextCompanyWebsite() As String
            Get
                Return ResourceManager.GetString("TextCompanyWebsite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TextToEstablishStringHeight() As String
            Get
                Return ResourceManager.GetString("TextToEstablishStringHeight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeAm() As String
            Get
                Return ResourceManager.GetString("TimeAm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimePm() As String
            Get
                Return ResourceManager.GetString("TimePm", resourceCulture)
            End Get
        End Property

#End Region

#Region " Images "

        Friend ReadOnly Property ArrowLeft() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ArrowLeft", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ArrowRight() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ArrowRight", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CollapseAll16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CollapseAll16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Copy16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Copy16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Copy24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Copy24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Cut16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cut16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Cut24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cut24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DefaultHeaderImage() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DefaultHeaderImage", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DesignGallery16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DesignGallery16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DesignGallery24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DesignGallery24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ExpandAll16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExpandAll16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FirstPage16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FirstPage16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FirstPage24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FirstPage24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Font16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Font16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Footer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Footer16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Footer24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Footer24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FractionLine16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FractionLine16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FractionLine24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FractionLine24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_obverse_01() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_obverse_01", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_obverse_02() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_obverse_02", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_obverse_05() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_obverse_05", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_obverse_10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_obverse_10", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_obverse_100() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_obverse_100", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_obverse_20() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_obverse_20", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_obverse_200() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_obverse_200", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_obverse_25() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_obverse_25", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_obverse_50() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_obverse_50", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_reverse_01() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_reverse_01", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_reverse_02() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_reverse_02", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_reverse_05() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_reverse_05", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_reverse_10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_reverse_10", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_reverse_100() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_reverse_100", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_reverse_20() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_reverse_20", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_reverse_200() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_reverse_200", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_reverse_25() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_reverse_25", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GEN_reverse_50() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GEN_reverse_50", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Generate16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Generate16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Generate24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Generate24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GenerateAll16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GenerateAll16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GenerateAll24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GenerateAll24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Header16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Header16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Header24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Header24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ImageElement16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ImageElement16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ImageElement24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ImageElement24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Import16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Import16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Import24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Import24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LastPage16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LastPage16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LastPage24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LastPage24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LineElement16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LineElement16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LineElement24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LineElement24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LineSpace16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LineSpace16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LineSpacing24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LineSpacing24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property New16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("New16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property New24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("New24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NextPage16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NextPage16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NextPage24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NextPage24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NumberLine16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NumberLine16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NumberLine24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NumberLine24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Open16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Open16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Open24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Open24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PageSetup16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PageSetup16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Paste16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Paste16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Paste24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Paste24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PreviousPage16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PreviousPage16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PreviousPage24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PreviousPage24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Print16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Print16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Print24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Print24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property QuoteElement16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("QuoteElement16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property QuoteElement24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("QuoteElement24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Randomize24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Randomize24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RandomizeAll24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RandomizeAll24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Redo16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Redo16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Redo24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Redo24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RemoveSelectedRows16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RemoveSelectedRows16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RemoveSelectedRows24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RemoveSelectedRows24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Section24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Section24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SectionElement16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SectionElement16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ShowAnswers16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ShowAnswers16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ShowAnswers24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ShowAnswers24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Shuffle16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Shuffle16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ShuffleAll16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ShuffleAll16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Spelling16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Spelling16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Spelling24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Spelling24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StartPage16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StartPage16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TextCollectionsEditor16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TextCollectionsEditor16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TextElement16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TextElement16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TextElement24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TextElement24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Title24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Title24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TitleElement16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TitleElement16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Undo16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Undo16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Undo24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Undo24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ZoomIn16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ZoomIn16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ZoomIn24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ZoomIn24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ZoomOut16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ZoomOut16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ZoomOut24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ZoomOut24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property addition() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("addition", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colon_division() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("colon_division", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property colorsHighlight() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("colorsHighlight", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property division() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("division", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property division_european() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("division_european", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property division_standard() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("division_standard", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property intro_design_elements() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("intro_design_elements", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property intro_exercise_sets() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("intro_exercise_sets", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property intro_format_menu() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("intro_format_menu", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property intro_generate_active_set() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("intro_generate_active_set", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property intro_generate_sets() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("intro_generate_sets", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property intro_options_pane() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("intro_options_pane", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property intro_print() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("intro_print", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property intro_show_answers() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("intro_show_answers", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property math_logo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("math_logo", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property multiplication() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("multiplication", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property obelus_division() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("obelus_division", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property slash_division() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("slash_division", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property subtraction() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("subtraction", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tornerixlogo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tornerixlogo", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

#End Region

    End Module

End Namespace
