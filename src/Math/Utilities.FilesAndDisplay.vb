' Holds shared helpers for a Windows Forms application: file streams whose errors come back as
' text, message boxes, loading an embedded metafile, timed pauses, text measurement and line
' wrapping, font selection with fallbacks, color adjustment, copying files, a recent-documents
' list, checking the printer, drawing zoomed borders and backgrounds, and rendering thumbnails.
' Text measurement, font height and line wrapping all go through one hidden TextBox's Graphics
' surface, which lives as long as the module. Their results therefore follow that surface's screen
' resolution. The font helpers build on each other: FontNameExists and IsFontFullStyle decide
' whether a candidate family is accepted, and the Get...Font functions fall back to settings or to
' a fixed list of names. The recent-documents list lives in ApplicationSettings and the printer
' name in GlobalSettings, and these routines read and rewrite both in place.
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Imaging

' Part of Math.Utilities (reached through the project-level import): as a root module of the same name it hid that one.
Namespace Math
Partial Module Utilities

    ''' <summary>
    ''' Hidden control used only as the source of MyGraphics below; nothing here adds it to a form.
    ''' </summary>
    Private MyTextBox As New TextBox
    ''' <summary>
    ''' Shared measuring surface, created once when the module initializes. Every measuring routine
    ''' sets TextRenderingHint on it before calling MeasureString, because the setting persists
    ''' between calls and affects the measured sizes.
    ''' </summary>
    Private MyGraphics As Graphics = MyTextBox.CreateGraphics

#Region " MESSAGE BOXES "

#Region " FILE STREAMS "

    ''' <summary>
    ''' Creates a new file and FileStream object
    ''' </summary>
    ''' <param name="fs">The FileStream object to create</param>
    ''' <param name="filePath">Full path to the file to be created</param>
    ''' <returns>Error message if there is a problem, String.Empty if success</returns>
    ''' <remarks></remarks>
    Public Function CreateFileStreamWrite(ByRef fs As FileStream, ByVal filePath As String) As String
        ' File.Create creates or overwrites the file and opens it for reading and writing. On
        ' success fs refers to the open stream, and the caller owns it and must close it. On any
        ' caught failure fs keeps its previous value and the exception's message is returned
        ' instead of thrown. Exceptions not listed here still propagate.
        Try
            fs = File.Create(filePath)
        Catch exArgEmpty As ArgumentNullException
            Return exArgEmpty.Message
        Catch exArg As ArgumentException
            Return exArg.Message
        Catch exAccess As UnauthorizedAccessException
            Return exAccess.Message
        Catch exSupported As NotSupportedException
            Return exSupported.Message
        Catch exDir As DirectoryNotFoundException
            Return exDir.Message
        Catch exPath As PathTooLongException
            Return exPath.Message
        Catch exFile As FileNotFoundException
            Return exFile.Message
        Catch ex As IOException
            Return ex.Message
        End Try
        ' String.Empty signals success, so any non-empty return means fs was not assigned by this
        ' call.
        Return String.Empty
    End Function
    ''' <summary>
    ''' Opens a file and FileStream object with ReadWrite access
    ''' </summary>
    ''' <param name="fs">The FileStream object to open</param>
    ''' <param name="filePath">Full path to the file to be open</param>
    ''' <returns>Error message if there is a problem, String.Empty if success</returns>
    ''' <remarks></remarks>
    Public Function OpenFileStreamReadWrite(ByRef fs As FileStream, ByVal filePath As String) As String
        ' FileMode.Open accepts only an existing file, so a missing file returns the
        ' FileNotFoundException message. FileShare.None makes the lock exclusive: any other open
        ' of the same file, in this process or another, fails until fs is closed. Likewise, a file
        ' already open elsewhere gives an IOException message here.
        Try
            fs = File.Open(filePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        Catch exArgEmpty As ArgumentNullException
            Return exArgEmpty.Message
        Catch exArgOutOfRange As ArgumentOutOfRangeException
            Return exArgOutOfRange.Message
        Catch exArg As ArgumentException
            Return exArg.Message
        Catch exAccess As UnauthorizedAccessException
            Return exAccess.Message
        Catch exSupported As NotSupportedException
            Return exSupported.Message
        Catch exDir As DirectoryNotFoundException
            Return exDir.Message
        Catch exPath As PathTooLongException
            Return exPath.Message
        Catch exFile As FileNotFoundException
            Return exFile.Message
        Catch ex As IOException
            Return ex.Message
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Opens a file and FileStream object with Read access
    ''' </summary>
    ''' <param name="fs">The FileStream object to be opened</param>
    ''' <param name="filePath">Full path to the file to be open</param>
    ''' <returns>Error message if there is a problem, String.Empty if success</returns>
    ''' <remarks></remarks>
    Public Function OpenFileStreamReadOnly(ByRef fs As FileStream, ByVal filePath As String) As String
        Try
            ' Same as OpenFileStreamReadWrite but with read access only. FileShare.None still
            ' blocks other readers and writers while the stream is open.
            fs = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch exArgEmpty As ArgumentNullException
            Return exArgEmpty.Message
        Catch exArgOutOfRange As ArgumentOutOfRangeException
            Return exArgOutOfRange.Message
        Catch exArg As ArgumentException
            Return exArg.Message
        Catch exAccess As UnauthorizedAccessException
            Return exAccess.Message
        Catch exSupported As NotSupportedException
            Return exSupported.Message
        Catch exDir As DirectoryNotFoundException
            Return exDir.Message
        Catch exPath As PathTooLongException
            Return exPath.Message
        Catch exFile As FileNotFoundException
            Return exFile.Message
        Catch ex As IOException
            Return ex.Message
        End Try
        Return String.Empty
    End Function

#End Region

    ''' <summary>
    ''' The caption is the application's product name, and GetMessageBoxOptions adds right-to-left
    ''' layout when the UI culture needs it. The listed exceptions go to Exceptions.Handle instead
    ''' of being rethrown, so the caller carries on as if the box had been dismissed.
    ''' </summary>
    Public Sub ShowErrorMessage(ByVal message As String)
        Try
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.[Error], MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch exEnumArg As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(exEnumArg)
        Catch exArg As ArgumentException
            Exceptions.Handle(exArg)
        Catch exInvalidOp As InvalidOperationException
            Exceptions.Handle(exInvalidOp)
        End Try
    End Sub
    ''' <summary>
    ''' Same as ShowErrorMessage apart from the exclamation icon.
    ''' </summary>
    Public Sub ShowWarningMessage(ByVal message As String)
        Try
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch exEnumArg As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(exEnumArg)
        Catch exArg As ArgumentException
            Exceptions.Handle(exArg)
        Catch exInvalidOp As InvalidOperationException
            Exceptions.Handle(exInvalidOp)
        End Try
    End Sub
    ''' <summary>
    ''' Yes is the default button. If MessageBox.Show throws one of the caught exceptions, the
    ''' function ends without a Return and yields DialogResult.None. That value is neither Yes nor
    ''' No, so a caller that tests only for Yes treats it as a refusal.
    ''' </summary>
    Public Function ShowWarningMessageYesNo(ByVal message As String) As DialogResult
        Try
            Return MessageBox.Show(message, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch exEnumArg As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(exEnumArg)
        Catch exArg As ArgumentException
            Exceptions.Handle(exArg)
        Catch exInvalidOp As InvalidOperationException
            Exceptions.Handle(exInvalidOp)
        End Try
    End Function
    ''' <summary>
    ''' Information-icon version of the same OK-only box, with the same caption and right-to-left
    ''' options.
    ''' </summary>
    Public Sub ShowInfoMessage(ByVal message As String)
        Try
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch exEnumArg As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(exEnumArg)
        Catch exArg As ArgumentException
            Exceptions.Handle(exArg)
        Catch exInvalidOp As InvalidOperationException
            Exceptions.Handle(exInvalidOp)
        End Try
    End Sub

#End Region

#Region " GLOBAL SETTINGS EXTENSION "

    ''' <summary>
    ''' Looks up an embedded resource whose name is a fixed namespace prefix followed by imageName.
    ''' The combined string must match a manifest resource name exactly, including case and any
    ''' extension. On every failure path the function returns Nothing, and the caller owns any
    ''' Metafile returned.
    ''' </summary>
    Public Function GetMetaImageFromAssembly(ByVal imageName As String) As Metafile
        Dim resourceName As String = "ZallaLor.MathResourceStudio." & imageName
        Dim executingAssembly As [Assembly] = [Assembly].GetExecutingAssembly()

        Dim imageStream As Stream = Nothing
        Try
            ' GetManifestResourceStream returns Nothing when no resource has that name. Combined
            ' with the swallowed exceptions below, every lookup failure leaves imageStream
            ' Nothing, and the function ends without a Return.
            imageStream = executingAssembly.GetManifestResourceStream(resourceName)
        Catch exFileLoad As System.IO.FileLoadException
        Catch exArgNull As ArgumentNullException
        Catch exFileNotFound As System.IO.FileNotFoundException
        Catch exArg As ArgumentException
        Catch exBadImage As System.BadImageFormatException
        End Try
        Dim m As Metafile = Nothing
        ' Data that is not a valid metafile makes the constructor throw ExternalException. That
        ' exception is swallowed, so control falls past the If and the function yields Nothing.
        If Not imageStream Is Nothing Then
            Try
                m = New Metafile(imageStream)
                Return m
            Catch exExternal As Runtime.InteropServices.ExternalException
            Finally
                ' Runs on the successful Return as well as on the failure path, so an obtained
                ' resource stream is closed either way.
                imageStream.Close()
            End Try
        End If
    End Function

#End Region

#Region " TIMING "

    ''' <summary>
    ''' Both pause routines share this timer and the flag below. A pause started while another is
    ''' still waiting, for example from an event processed by DoEvents, replaces the first timer and
    ''' resets the flag.
    ''' </summary>
    Private m_objTimer As Timers.Timer
    ''' <summary>
    ''' Set to True by OnTimedEvent on a timer thread and polled by the waiting loop on the caller's
    ''' thread.
    ''' </summary>
    Private m_blnTimeElapsed As Boolean

    ''' <summary>
    ''' Blocks the calling thread for roughly intInterval milliseconds by spinning on the flag. No
    ''' window messages are processed meanwhile, so on the UI thread the window stops repainting and
    ''' a processor core stays busy. Timers.Timer rejects an interval of zero or less with
    ''' ArgumentException, so intInterval must be positive.
    ''' </summary>
    Public Sub Pause(ByVal intInterval As Integer)
        m_objTimer = New Timers.Timer
        ' With AutoReset True the timer keeps firing every interval until it is disabled after the
        ' loop. Only the first Elapsed event matters.
        m_objTimer.AutoReset = True
        AddHandler m_objTimer.Elapsed, AddressOf OnTimedEvent
        m_objTimer.Interval = intInterval
        m_objTimer.Enabled = True
        m_blnTimeElapsed = False
        ' Busy-wait: the loop body is empty and exits once the timer thread has set the flag.
        Do
        Loop Until m_blnTimeElapsed
        m_objTimer.Enabled = False
        m_objTimer.Close()
        m_objTimer.Dispose()
    End Sub
    ''' <summary>
    ''' Waits like Pause but calls Application.DoEvents on every pass, so the window keeps
    ''' repainting and handling input. That input can run other code during the wait, including code
    ''' that starts another pause. DrawBackgroundRectangular uses it before retrying a fill.
    ''' </summary>
    Friend Sub PauseForEvents(ByVal intInterval As Integer)
        m_objTimer = New Timers.Timer
        ' With AutoReset False the timer raises Elapsed only once.
        m_objTimer.AutoReset = False
        AddHandler m_objTimer.Elapsed, AddressOf OnTimedEvent
        m_objTimer.Interval = intInterval
        m_objTimer.Enabled = True
        m_blnTimeElapsed = False
        Do While Not m_blnTimeElapsed
            Application.DoEvents()
        Loop
        m_objTimer.Enabled = False
        m_objTimer.Close()
        m_objTimer.Dispose()

    End Sub
    ''' <summary>
    ''' Raised on a thread-pool thread because the timer has no SynchronizingObject. It only sets
    ''' the flag that the waiting loop checks.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal [source] As System.Object, ByVal e As System.Timers.ElapsedEventArgs)
        m_blnTimeElapsed = True
    End Sub

#End Region

#Region " MEASUREMENT "

    ''' <summary>
    ''' Measures text laid out from the origin with near alignment, rounds the width with CInt and
    ''' adds two pixels. It returns 0 when objFont is Nothing or MeasureString raises an argument
    ''' exception. Example: a measured width of 57.6 becomes 58, then 60. CInt rounds halves to
    ''' even, so 56.5 becomes 56 before the two pixels are added.
    ''' </summary>
    Public Function GetStringWidth(ByVal [text] As String, ByVal objFont As Font) As Integer
        If objFont Is Nothing Then Return 0
        Dim stringWidth As Integer
        Dim objStringFormat As StringFormat = StringFormat.GenericDefault
        objStringFormat.Alignment = StringAlignment.Near
        objStringFormat.LineAlignment = StringAlignment.Near
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        Dim pt As New PointF(0, 0)
        Dim objMeasurement As SizeF
        Try
            ' The PointF overload sets no layout width, so the text is not wrapped and the width
            ' is that of its widest line.
            objMeasurement = MyGraphics.MeasureString([text], objFont, pt, objStringFormat)
        Catch exArgNull As ArgumentNullException
            Return 0
        Catch exArg As ArgumentException
            Return 0
        End Try
        objStringFormat.Dispose()

        'Number of pixels to add to the right end to get more precise measurements
        Dim pixelsToAdd As Integer = 2

        'Add the extra pixels
        stringWidth = CInt(objMeasurement.Width) + pixelsToAdd
        Return stringWidth
    End Function
    ''' <summary>
    ''' Like GetStringWidth but with NoClip set and no extra pixels. It returns CInt of the measured
    ''' width, or 0 for a missing font or a measurement argument error.
    ''' </summary>
    Public Function GetStringWidthNoBuffer(ByVal [text] As String, ByVal objFont As Font) As Integer
        If objFont Is Nothing Then Return 0
        Dim objStringFormat As StringFormat = StringFormat.GenericDefault
        objStringFormat.FormatFlags = StringFormatFlags.NoClip
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Dim objMeasurement As SizeF
        Try
            ' GDI+ treats a layout width of 0 as no wrapping limit, so the result is the width of
            ' the text's widest line.
            objMeasurement = MyGraphics.MeasureString([text], objFont, 0, objStringFormat)
        Catch exArgNull As ArgumentNullException
            Return 0
        Catch exArg As ArgumentException
            Return 0
        End Try
        objStringFormat.Dispose()

        Return CInt(objMeasurement.Width)
    End Function
    ''' <summary>
    ''' Uses GenericTypographic, which leaves out the padding that GenericDefault adds at both ends
    ''' of a line. The width therefore stays closer to the glyphs themselves than in the two
    ''' functions above.
    ''' </summary>
    Public Function GetStringWidthExact(ByVal [text] As String, ByVal objFont As Font) As Integer
        If objFont Is Nothing Then Return 0
        Dim objStringFormat As StringFormat
        objStringFormat = StringFormat.GenericTypographic
        ' Assigning FormatFlags replaces the typographic format's own flags with NoClip alone.
        objStringFormat.FormatFlags = StringFormatFlags.NoClip
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        Dim objMeasurement As SizeF
        Try
            objMeasurement = MyGraphics.MeasureString([text], objFont, 0, objStringFormat)
        Catch exArgNull As ArgumentNullException
            Return 0
        Catch exArg As ArgumentException
            Return 0
        End Try
        objStringFormat.Dispose()

        Return CInt(objMeasurement.Width)
    End Function

    ''' <summary>
    ''' Returns the height of text wrapped at the given width, rounded with CInt. The height covers
    ''' every wrapped line, so text that needs three lines at that width measures about three line
    ''' heights. It returns 0 for a missing font or an argument error.
    ''' </summary>
    Public Function GetStringHeight(ByVal [text] As String, ByVal font As Font, ByVal width As Integer) As Integer
        If font Is Nothing Then Return 0
        Dim objStringFormat As StringFormat = StringFormat.GenericDefault
        objStringFormat.Alignment = StringAlignment.Near
        objStringFormat.LineAlignment = StringAlignment.Near
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        MyGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim objMeasurement As SizeF
        Try
            ' The integer-width overload wraps at width. A width of 0 removes the limit, so only
            ' explicit line breaks then add height.
            objMeasurement = MyGraphics.MeasureString([text], font, width, objStringFormat)
        Catch exArgNull As ArgumentNullException
            Return 0
        Catch exArg As ArgumentException
            Return 0
        End Try
        objStringFormat.Dispose()

        Return CInt(objMeasurement.Height)
    End Function
    ''' <summary>
    ''' No layout width or format is passed, so wrapping happens only at line breaks already in the
    ''' text. A string containing breaks returns the combined height of all its lines.
    ''' </summary>
    Public Function GetSingleLineStringHeight(ByVal [text] As String, ByVal font As Font) As Integer
        If font Is Nothing Then Return 0
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        MyGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim objMeasurement As SizeF
        Try
            objMeasurement = MyGraphics.MeasureString([text], font)
        Catch exArgNull As ArgumentNullException
            Return 0
        Catch exArg As ArgumentException
            Return 0
        End Try
        Return CInt(objMeasurement.Height)
    End Function

#End Region

#Region " FONTS "

    ''' <summary>
    ''' Scans every installed font family and compares names with the = operator, so the match
    ''' follows the project's Option Compare setting. Returns True on the first match. When nothing
    ''' matches, the function ends without a Return and yields False, the Boolean default.
    ''' </summary>
    Public Function FontNameExists(ByVal fontName As String) As Boolean
        For Each objFontFamily As FontFamily In FontFamily.Families
            If objFontFamily.Name = fontName Then Return True
        Next
    End Function
    ''' <summary>
    ''' True only when the first installed family with this name offers Regular, Bold, Italic and
    ''' combined Bold Italic. An unknown name leaves all four flags False. Example: a family
    ''' offering only Regular and Bold sets hasRegular and hasBold, leaves the other two False, and
    ''' the result is False.
    ''' </summary>
    Public Function IsFontFullStyle(ByVal fontName As String) As Boolean
        Dim hasRegular As Boolean
        Dim hasBold As Boolean
        Dim hasItalic As Boolean
        Dim hasBoldItalic As Boolean
        For Each objFontFamily As FontFamily In FontFamily.Families
            If objFontFamily.Name = fontName Then
                If objFontFamily.IsStyleAvailable(FontStyle.Regular) Then
                    hasRegular = True
                End If
                If objFontFamily.IsStyleAvailable(FontStyle.Bold) Then
                    hasBold = True
                End If
                If objFontFamily.IsStyleAvailable(FontStyle.Italic) Then
                    hasItalic = True
                End If
                ' Both branches leave the loop, so only the first family whose name matches is
                ' examined.
                If objFontFamily.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) Then
                    hasBoldItalic = True
                    Exit For
                Else
                    Exit For
                End If
            End If
        Next
        If hasRegular And hasBold And hasItalic And hasBoldItalic Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds and then disposes a 9-point bold test font under a fixed family name, discarding
    ''' ArgumentNullException and ArgumentException. It returns no result and changes no state here;
    ''' any other exception from the Font constructor propagates to the caller.
    ''' </summary>
    Public Sub CatchFontError()
        'Test to see if font error occurs
        Try
            Dim objTestFont As Font = New Font("Arial", 9, FontStyle.Bold)
            If objTestFont Is Nothing Then
                objTestFont = Nothing
            End If
            objTestFont.Dispose()
        Catch exArgNull As ArgumentNullException
        Catch exArg As ArgumentException
        End Try
    End Sub

    ''' <summary>
    ''' Uses the requested family only when it is installed and offers all four styles. Otherwise it
    ''' uses the configured default interface font with the same size and style. The returned Font
    ''' is new, and the caller must dispose it.
    ''' </summary>
    Public Function GetSafeInterfaceFont(ByVal name As String, ByVal size As Single, ByVal style As FontStyle) As Font
        'Get font information

        CatchFontError()
        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then Return New Font(name, size, style)
        Return New Font(ApplicationSettings.DefaultInterfaceFont, size, style)
    End Function

    ''' <summary>
    ''' Same selection as GetSafeInterfaceFont, but the fallback is the configured default worksheet
    ''' font.
    ''' </summary>
    Public Function GetSafeWorksheetFont(ByVal name As String, ByVal size As Single, ByVal style As FontStyle) As Font
        'Get font information

        CatchFontError()

        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then Return New Font(name, size, style)
        Return New Font(ApplicationSettings.DefaultWorksheetFont, size, style)
    End Function

    ''' <summary>
    ''' Returns the first name, in a fixed order of seven sans-serif candidates, that is installed
    ''' and passes IsFontFullStyle. If none passes, it warns the user with a message box and then
    ''' takes the first installed family of any design that passes IsFontFullStyle. As a last resort
    ''' it returns the first name of the list, even though that name failed the check.
    ''' </summary>
    Public Function GetFullStyleSansSerifFontName() As String
        Dim objFontName As String = String.Empty

        'Arial available?
        objFontName = "Arial"
        If FontNameExists(objFontName) AndAlso IsFontFullStyle(objFontName) Then Return objFontName

        'Verdana available?
        objFontName = "Verdana"
        If FontNameExists(objFontName) AndAlso IsFontFullStyle(objFontName) Then Return objFontName

        'Tahoma available?
        objFontName = "Tahoma"
        If FontNameExists(objFontName) AndAlso IsFontFullStyle(objFontName) Then Return objFontName

        'Lucida Sans available?
        objFontName = "Lucida Sans"
        If FontNameExists(objFontName) AndAlso IsFontFullStyle(objFontName) Then Return objFontName

        'Futura available?
        objFontName = "Futura"
        If FontNameExists(objFontName) AndAlso IsFontFullStyle(objFontName) Then Return objFontName

        'Trebuchet MS available?
        objFontName = "Trebuchet MS"
        If FontNameExists(objFontName) AndAlso IsFontFullStyle(objFontName) Then Return objFontName

        'Microsoft Sans Serif available?
        objFontName = "Microsoft Sans Serif"
        If FontNameExists(objFontName) AndAlso IsFontFullStyle(objFontName) Then Return objFontName

        ' Reached only after all seven candidates fail. The box uses the same caption and
        ' right-to-left options as the other message helpers.
        MessageBox.Show(My.Resources.MessageNoCommonSansSerifFont, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)

        'Search for any sans serif font
        For Each objFontFamily As FontFamily In FontFamily.Families
            ' IsFontFullStyle rescans every family for each family visited here, so this fallback
            ' costs time proportional to the square of the number of installed fonts.
            If IsFontFullStyle(objFontFamily.Name) Then Return objFontFamily.Name
        Next

        Return "Arial"
    End Function
    ''' <summary>
    ''' Tries the same seven candidates in the same order as GetFullStyleSansSerifFontName but
    ''' returns a new Regular-style Font of the given size. Without a passing candidate it shows the
    ''' same warning and uses the first installed family that passes IsFontFullStyle. If there is
    ''' none, the function ends without a Return and yields Nothing, so callers must allow for a
    ''' null Font.
    ''' </summary>
    Public Function GetFullStyleSansSerifFont(ByVal size As Single) As Font
        Dim name As String
        name = "Arial"
        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then
            Return New Font(name, size)
        End If

        'Verdana available?
        name = "Verdana"
        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then
            Return New Font(name, size)
        End If

        'Tahoma available?
        name = "Tahoma"
        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then
            Return New Font(name, size)
        End If

        'Lucida Sans available?
        name = "Lucida Sans"
        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then
            Return New Font(name, size)
        End If

        'Futura available?
        name = "Futura"
        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then
            Return New Font(name, size)
        End If

        'Trebuchet MS available?
        name = "Trebuchet MS"
        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then
            Return New Font(name, size)
        End If

        'Microsoft Sans Serif available?
        name = "Microsoft Sans Serif"
        If FontNameExists(name) AndAlso IsFontFullStyle(name) Then
            Return New Font(name, size)
        End If

        MessageBox.Show(My.Resources.MessageNoCommonSansSerifFont, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)

        'Search for any sans serif font
        For Each objFontFamily As FontFamily In FontFamily.Families
            If IsFontFullStyle(objFontFamily.Name) Then
                Return New Font(objFontFamily.Name, size)
            End If
        Next
    End Function

#End Region

#Region " COLORS "

    ''' <summary>
    ''' Adds modify to each of R, G and B, clamps each to 0 through 255 and keeps alpha. Example: A
    ''' 255, R 250, G 100, B 10 with modify 20 gives R 270, clamped to 255, then G 120 and B 30.
    ''' With modify -20 it gives R 230, G 80 and B -10, clamped to 0. If FromArgb raises
    ''' ArgumentException, the input color is returned unchanged.
    ''' </summary>
    Public Function ChangeColorBrightness(ByVal color As Drawing.Color, ByVal modify As Integer) As Drawing.Color
        Try
            Dim alpha As Integer
            Dim red As Integer
            Dim green As Integer
            Dim blue As Integer
            alpha = color.A
            ' A Byte channel plus an Integer widens to Integer, so a sum outside 0 to 255 reaches
            ' the clamps below instead of wrapping around.
            red = color.R + modify
            green = color.G + modify
            blue = color.B + modify
            If red < 0 Then
                red = 0
            End If
            If red > 255 Then
                red = 255
            End If
            If green < 0 Then
                green = 0
            End If
            If green > 255 Then
                green = 255
            End If
            If blue < 0 Then
                blue = 0
            End If
            If blue > 255 Then
                blue = 255
            End If
            Return Drawing.Color.FromArgb(alpha, red, green, blue)
        Catch exArg As ArgumentException

            '(Silent failure -- return original color)
            Return color
        Finally
        End Try
    End Function

#End Region

#Region " FONT HEIGHT "

    ''' <summary>
    ''' GetHeight(Graphics) gives the font's line spacing, including the family's line gap, in
    ''' pixels at the shared surface's resolution. CInt rounds halves to even. A Nothing font raises
    ''' NullReferenceException.
    ''' </summary>
    Public Function GetFontHeight(ByVal font As Font) As Integer
        'This gets the font height at the current system dpi,
        'whatever it might be
        Return CInt(font.GetHeight(MyGraphics))
    End Function

#End Region

#Region " GET FONT WITH STYLE "

    ''' <summary>
    ''' Returns a font in the requested style when the family offers it. Otherwise it uses the first
    ''' available of Regular, Bold, Italic and Bold Italic, in that order. Example: a family
    ''' offering only Bold, asked for Italic, gets Bold. If none of the four is available, safeStyle
    ''' keeps its default 0, which is FontStyle.Regular. An uninstalled fontName makes the
    ''' FontFamily constructor throw ArgumentException, which is not caught here.
    ''' </summary>
    Public Function GetFontWithSafeStyle(ByVal fontName As String, ByVal size As Single, ByVal style As FontStyle) As Font
        Dim objFontFamily As FontFamily = New FontFamily(fontName)
        Dim safeStyle As FontStyle
        Dim blnFoundStyle As Boolean
        If objFontFamily.IsStyleAvailable(style) = True Then
            safeStyle = style
        Else
            If objFontFamily.IsStyleAvailable(FontStyle.Regular) = True Then
                safeStyle = FontStyle.Regular
                blnFoundStyle = True
            End If
            If blnFoundStyle = False Then
                If objFontFamily.IsStyleAvailable(FontStyle.Bold) = True Then
                    safeStyle = FontStyle.Bold
                    blnFoundStyle = True
                End If
            End If
            If blnFoundStyle = False Then
                If objFontFamily.IsStyleAvailable(FontStyle.Italic) = True Then
                    safeStyle = FontStyle.Italic
                    blnFoundStyle = True
                End If
            End If
            If blnFoundStyle = False Then
                If objFontFamily.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = True Then
                    safeStyle = (FontStyle.Bold Or FontStyle.Italic)
                End If
            End If
        End If
        ' Only the probe FontFamily is disposed here. The returned Font is built again from the
        ' name and belongs to the caller.
        objFontFamily.Dispose()
        Return New Font(fontName, size, safeStyle)
    End Function

#End Region

#Region " FILE OPERATIONS "

    ''' <summary>
    ''' Copies files from one directory to another 
    ''' </summary>
    ''' <param name="sourceDir">Full path to the source directory</param>
    ''' <param name="destinationDir">Full path to the destination directory</param>
    ''' <param name="extension">File extension for the files  to be copied, which must include the period (.jpg, .png, etc.)</param>
    ''' <returns>Return false if error occurs, otherwise return true</returns>
    ''' <remarks>
    ''' This function will create the destination directory if it does not exist. Files that already exist in the destination directory are not copied again.</remarks>
    Public Function PlaceFiles(ByVal sourceDir As String _
                              , ByVal destinationDir As String _
                              , ByVal extension As String) As Boolean

        'If source directory doesn't exist, return error
        If Directory.Exists(sourceDir) = False Then Return False

        ' Returns False only when the source directory is missing or the destination cannot be
        ' created; each creation failure goes to Exceptions.Handle first. Copy failures for single
        ' files are swallowed, so True means the pass ran, not that every file arrived.
        Dim objFileNames As String()

        'If destination directory doesn't exist ...
        If Directory.Exists(destinationDir) = False Then

            'then create it ...
            Try
                ' CreateDirectory also creates any missing parent directories along the path.
                Directory.CreateDirectory(destinationDir)
            Catch exAccess As UnauthorizedAccessException
                Exceptions.Handle(exAccess)
                Return False
            Catch exNotSupport As NotSupportedException
                Exceptions.Handle(exNotSupport)
                Return False
            Catch exArg As ArgumentException
                Exceptions.Handle(exArg)
                Return False
            Catch exPath As PathTooLongException
                Exceptions.Handle(exPath)
                Return False
            Catch exDir As DirectoryNotFoundException
                Exceptions.Handle(exDir)
                Return False
            Catch exIO As IOException
                Exceptions.Handle(exIO)
                Return False
            End Try
        End If

        'Get the names of the files to copy
        objFileNames = GetFileNames(sourceDir, extension)

        'Copy files
        If objFileNames IsNot Nothing AndAlso objFileNames.Length > 0 Then

            Dim i As Integer
            Dim objSourceFilePath As String
            Dim objDestinationFilePath As String
            For i = 0 To objFileNames.Length - 1
                ' Paths are built by joining with a single backslash. GetFileNames supplies names
                ' without any directory part.
                objSourceFilePath = sourceDir & "\" & objFileNames(i)
                objDestinationFilePath = destinationDir & "\" & objFileNames(i)

                'If file already exists in destination directory,
                'don't copy them again
                If File.Exists(objDestinationFilePath) = False Then
                    ' Existing destination files are never overwritten, even if the source has
                    ' changed. Any listed exception for one file is discarded and the loop moves
                    ' on to the next name.
                    Try
                        File.Copy(objSourceFilePath, objDestinationFilePath)
                    Catch exArgNull As ArgumentNullException
                    Catch exArg As ArgumentException
                    Catch exAccess As UnauthorizedAccessException
                    Catch exSupported As NotSupportedException
                    Catch exDir As DirectoryNotFoundException
                    Catch exPath As PathTooLongException
                    Catch exFile As FileNotFoundException
                    Catch ex As IOException
                    End Try
                End If
            Next
        End If

        'Return success
        Return True
    End Function

    ''' <summary>
    ''' Get file names of files in directory
    ''' </summary>
    ''' <param name="directory">Full path to directory where file names are needed</param>
    ''' <param name="extension">Extension for files that will be included in the list </param>
    ''' <returns>Array of file names, without the path</returns>
    ''' <remarks></remarks>
    Public Function GetFileNames(ByVal directory As String _
                                , ByVal extension As String) As String()
        ' Lists the files directly inside the directory, without subdirectories, whose Extension
        ' equals extension under the = comparison, in the order GetFiles returns them. It returns
        ' Nothing, not an empty array, when nothing matches or on the caught exceptions; others,
        ' such as UnauthorizedAccessException, propagate. Example: a.png, b.jpg and c.png with
        ' ".png" give a.png and c.png.
        Dim objDir As New DirectoryInfo(directory)
        Dim objFiles As FileInfo() = Nothing
        Try
            objFiles = objDir.GetFiles
        Catch exSecurity As Security.SecurityException
            Return Nothing
        Catch exArgNull As ArgumentNullException
            Return Nothing
        Catch exDirNotFound As DirectoryNotFoundException
            Return Nothing
        End Try

        ' i counts matches and doubles as the next free index. ReDim Preserve grows the array by
        ' exactly one element per match.
        Dim i As Integer
        Dim objFile As FileInfo
        Dim objFileNames As String() = Nothing

        'If match found, enlarge the array by one element and add
        'the file name while continuing to examine files
        For Each objFile In objFiles
            ' FileInfo.Extension includes the leading period, so extension must include it too;
            ' "png" without the period matches nothing.
            If objFile.Extension = extension Then

                'Enlarge array, keeping its contents
                ReDim Preserve objFileNames(i)

                'Put file.FileName into array
                objFileNames(i) = objFile.Name.Substring(0, objFile.Name.Length - objFile.Extension.Length) & extension

                'Increment file name counter
                i = i + 1

            End If
        Next

        'Return result of matches for specified extension
        Return objFileNames
    End Function

#End Region

#Region " MESSAGE BOX OPTIONS "

    ''' <summary>
    ''' For right-to-left UI cultures it returns RightAlign combined with RtlReading. Otherwise the
    ''' function ends without a Return and yields 0, meaning no options. Every message box in this
    ''' module passes this value.
    ''' </summary>
    Public Function GetMessageBoxOptions() As MessageBoxOptions
        If Globalization.CultureInfo.CurrentUICulture.TextInfo.IsRightToLeft Then
            Return MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading
        End If
    End Function

#End Region

#Region " STRING PROCESSING "

    ''' <summary>
    ''' Splits text into lines that measure less than width in font, wrapping at the last space or,
    ''' where there is no space, mid-word. A carriage return ends a line and a tab becomes ten
    ''' spaces. Each stored line grows lines to maxLines + 1 elements and fills index maxLines - 1,
    ''' so the returned array ends with one element left Nothing. Empty text returns Nothing because
    ''' the loop never runs.
    ''' </summary>
    Public Function GetTextLines(ByVal [text] As String, ByVal width As Single, ByVal font As Font) As String()
        If [text] Is Nothing Then Throw New System.ArgumentNullException("text")

        '------------
        'function:   GetTextLines
        'parameters: [text] - original text to be divided into lines
        '            width - max width a line can be
        '            font - font used to calculate stringWidths
        'purpose:    takes a string and breaks into an array of strings
        '            each of which can fit on a line of width
        '------------

        Dim textIndex As Integer
        ' i tracks the builder's length. At the top of each pass it is one more than the length,
        ' and right after a character is appended it equals the length. It is incremented at the
        ' end of every pass and reset to 0 whenever a line is cleared.
        Dim i As Integer = 1
        Dim str As String = String.Empty
        Dim objLineBuilder As New System.Text.StringBuilder
        Dim lines As String() = Nothing
        Dim maxLines As Integer                 'max number of lines created
        Dim lastSpace As Integer                'last space in a line
        Dim findPos As Integer                  'variable used to find spaces
        Dim stringWidth As Integer              'Current width of string
        Dim objlineMeasurement As SizeF         'Variable to measure width of line
        ' lineStart is never changed, so every Substring below starts at the beginning of the
        ' current builder.
        Dim lineStart As Integer = 0            'Start of new line
        Dim text2 As String = String.Empty
        Dim lineWidth As Single
        ' textIndex is moved backwards inside the loop after a wrap, and a Visual Basic For loop
        ' continues from the modified value.
        For textIndex = 0 To [text].Length - 1

            'get next char from the original string
            str = [text].Substring(textIndex, 1)

            'Carriage return?
            If str = vbCr Then
                ' findPos equals the builder's length here, so the whole pending line is stored.
                ' For a blank line it is 0 and an empty string is stored.
                findPos = i - 1
                Try
                    ' An empty line before a carriage return is stored as an
                    ' empty string.
                    If (findPos - lineStart) > 0 Then
                        text2 = objLineBuilder.ToString.Substring(lineStart, findPos)
                    Else
                        text2 = String.Empty
                    End If
                    maxLines = maxLines + 1
                    ReDim Preserve lines(maxLines)
                    lines(maxLines - 1) = text2
                Catch exRange As ArgumentOutOfRangeException
                Catch exArgNull As ArgumentNullException
                Catch exArg As ArgumentException
                End Try

                ' After a carriage return the builder and counter restart. The increment at the
                ' end of this pass brings i back to 1, matching the empty builder.
                objLineBuilder.Length = 0
                lineWidth = 0
                i = 0

                'Newline?
            ElseIf str = vbLf Then
                ' A line feed stores nothing; it only clears the builder. In a CR LF pair, the
                ' line is the one the carriage return already stored.
                objLineBuilder.Length = 0
                lineWidth = 0
                i = 0

                'Tab?
            ElseIf str = vbTab Then
                ' Ten characters are appended, so i advances by nine here and by one more at the
                ' end of the pass, staying in step with the builder. A tab is not measured, so it
                ' cannot trigger a wrap by itself.
                objLineBuilder.Append("          ") 'Put 10 spaces for every tab
                i = i + 9
            Else

                'Add char to existing line
                objLineBuilder.Append([text].Substring(textIndex, 1))

                'Get measurement of line
                Try
                    ' Each character re-measures the whole pending line. If font is Nothing or
                    ' measuring fails, the width is taken as 0 and the line never wraps.
                    objlineMeasurement = MyGraphics.MeasureString(objLineBuilder.ToString, font)
                Catch exArgNull As ArgumentNullException
                    objlineMeasurement = New SizeF(0, 0)
                Catch exArg As ArgumentException
                    objlineMeasurement = New SizeF(0, 0)
                End Try
                lineWidth = objlineMeasurement.Width

                'Compare to column width; if width is exceeded ...
                If lineWidth >= width Then
                    ' Runs when the line reaches or exceeds the limit. stringWidth counts the
                    ' characters scanned back from the end of the builder, ending on the space if
                    ' one is found, and is later used to rewind textIndex.
                    stringWidth = 0

                    'Look for the last space in current line
                    For findPos = i - 1 To 0 Step -1
                        stringWidth = stringWidth + 1
                        If objLineBuilder.ToString.Substring(findPos, 1) = " " Then Exit For
                    Next
                    ' After a full scan finds no space, the For loop leaves findPos at -1, which
                    ' is how the no-space case below is detected.
                    lastSpace = findPos

                    'If no space found, then break word
                    If lastSpace < 0 Then
                        ' Without a space the line is cut just before the character that
                        ' overflowed. Example: builder "abcd" overflowing at textIndex 3 gives i
                        ' 4, lastSpace 3 and stringWidth 2, so "abc" is stored and textIndex drops
                        ' to 2. The next pass then starts the new line with "d". lineStart + 1
                        ' keeps at least one character per line when a single character already
                        ' exceeds the width.
                        lastSpace = System.Math.Max(i - 1, lineStart + 1)
                        stringWidth = i - lastSpace + 1
                    End If

                    maxLines = maxLines + 1
                    ReDim Preserve lines(maxLines)
                    ' lastSpace equals lineStart, which is 0, only when the space found is the
                    ' builder's first character; an empty line is stored in that case.
                    If lineStart = lastSpace Then
                        lines(maxLines - 1) = String.Empty
                    Else
                        ' Substring(0, lastSpace) takes the text before the space and leaves the
                        ' space itself out of the stored line.
                        lines(maxLines - 1) = objLineBuilder.ToString.Substring(lineStart, lastSpace)
                    End If
                    ' Moves textIndex back to the space that was found, so after the loop increment
                    ' scanning resumes just past it. In the "ab cd" example, textIndex goes from 4
                    ' to 2, the next pass reads index 3 ("c"), and "ab" is stored as the line.
                    textIndex = textIndex - (stringWidth - 1)

                    'Clear the old line
                    objLineBuilder.Length = 0
                    lineWidth = 0
                    i = 0

                End If

            End If

            'If at last char in original string, then add current line
            'array and add contents of line
            If textIndex = [text].Length - 1 Then
                ' On the last character the remaining builder text is stored, even when it is
                ' empty, as when the text ends with a carriage return. A wrap on the final
                ' character rewinds textIndex, so this store waits until the rescan reaches the
                ' end again.
                maxLines = maxLines + 1
                ReDim Preserve lines(maxLines)
                lines(maxLines - 1) = objLineBuilder.ToString.Substring(lineStart)
            End If

            i = i + 1
        Next
        'Return result
        Return lines
    End Function

#End Region

#Region " RECENT DOCUMENTS "

    ''' <summary>
    ''' Keeps ApplicationSettings.RecentDocuments ordered newest first with at most 20 entries. The
    ''' backward scan removes at most one existing entry for the path, and then a new entry goes in
    ''' at index 0. Example: with 20 entries and the path at index 5, removal leaves 19 and
    ''' insertion restores 20, so nothing is trimmed. A new path instead brings the list to 21, and
    ''' the entry at index 20, the oldest, is removed.
    ''' </summary>
    Public Sub AddToRecentDocuments(ByVal filePath As String)

        'If file exists in list of recent docs, then move it to top
        Dim objCount As Integer
        For objCount = ApplicationSettings.RecentDocuments.Count - 1 To 0 Step -1
            If ApplicationSettings.RecentDocuments(objCount).FilePath = filePath Then
                ApplicationSettings.RecentDocuments.RemoveAt(objCount)
                Exit For
            End If
        Next

        'Then insert it at the top
        Dim objRecentDocument As New RecentDocument
        objRecentDocument.FilePath = filePath
        ' FileName is derived from the path, so the two fields agree for every entry added here.
        objRecentDocument.FileName = System.IO.Path.GetFileName(filePath)
        ApplicationSettings.RecentDocuments.Insert(0, objRecentDocument)

        'Remove last item if master list is too large
        Do While ApplicationSettings.RecentDocuments.Count > 20
            ApplicationSettings.RecentDocuments.RemoveAt(20)
        Loop

    End Sub

    ''' <summary>
    ''' Removes at most one entry, the match nearest the end of the list, using the same =
    ''' comparison as AddToRecentDocuments.
    ''' </summary>
    Public Sub RemoveFromRecentDocuments(ByVal filePath As String)

        'Remove file from list of recent docs
        Dim objCount As Integer
        For objCount = ApplicationSettings.RecentDocuments.Count - 1 To 0 Step -1
            If ApplicationSettings.RecentDocuments(objCount).FilePath = filePath Then
                ApplicationSettings.RecentDocuments.RemoveAt(objCount)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Drops every entry whose file no longer exists. Iterating from the last index down means
    ''' RemoveAt never shifts an entry that has yet to be checked.
    ''' </summary>
    Public Sub CheckRecentDocuments()
        Dim objCount As Integer
        For objCount = ApplicationSettings.RecentDocuments.Count - 1 To 0 Step -1
            If Not System.IO.File.Exists(ApplicationSettings.RecentDocuments(objCount).FilePath) Then
                ApplicationSettings.RecentDocuments.RemoveAt(objCount)
            End If
        Next
    End Sub

#End Region

#Region " PRINTER "

    ''' <summary>
    ''' Checks the stored printer first, so the name returned is either the checked printer or
    ''' String.Empty when none is installed or usable.
    ''' </summary>
    Public Function GetPrinter() As String
        CheckPrinterSettings()
        Return GlobalSettings.PrintSettings.PrinterName
    End Function

    ''' <summary>
    ''' Resolves GlobalSettings.PrintSettings.PrinterName in place. It becomes empty when no printer
    ''' is installed. It becomes the system default when the setting is empty or names a printer
    ''' that is no longer installed. Otherwise the stored name is kept. The chosen name is then
    ''' applied to a PrintDocument, and if that raises InvalidPrinterException or
    ''' AccessViolationException, the stored name becomes empty.
    ''' </summary>
    Public Sub CheckPrinterSettings()

        'Check if any printers are installed
        If Not PrinterInstalled() Then
            GlobalSettings.PrintSettings.PrinterName = String.Empty
            Return
        End If

        'Initiliaze
        Dim objPrinterName As String = String.Empty

        'Object for getting default printer
        Dim prnDoc As New Printing.PrintDocument

        'Set printer to default printer if printer is not specified
        If GlobalSettings.PrintSettings.PrinterName = String.Empty Then
            ' A new PrintDocument's settings start on the system default printer.
            objPrinterName = prnDoc.PrinterSettings.PrinterName
        Else

            'Is specified printer installed?
            Dim blnPrinterFound As Boolean = False
            For Each strPrinter As String In Printing.PrinterSettings.InstalledPrinters
                ' The stored name must match an installed printer name under the = comparison; a
                ' name that matches none falls back to the default below.
                If strPrinter = GlobalSettings.PrintSettings.PrinterName Then
                    objPrinterName = GlobalSettings.PrintSettings.PrinterName
                    blnPrinterFound = True
                    Exit For
                End If
            Next

            'If specified printer not installed, set to default
            If Not blnPrinterFound Then objPrinterName = prnDoc.PrinterSettings.PrinterName
        End If

        'Ensure printer can be accessed
        Try
            prnDoc.PrinterSettings.PrinterName = objPrinterName
            ' Reading DefaultPageSettings.Bounds makes the settings query the printer, which is
            ' where an unusable printer throws. The If has no body because only the read matters.
            If prnDoc.DefaultPageSettings.Bounds.Height = 0 Then
            End If
        Catch exAccessViolation As AccessViolationException
            objPrinterName = String.Empty
        Catch exPrinter As Printing.InvalidPrinterException
            objPrinterName = String.Empty
        End Try

        'Assign printer
        GlobalSettings.PrintSettings.PrinterName = objPrinterName

    End Sub

    ''' <summary>
    ''' True when at least one printer is installed. A Win32Exception raised while enumerating
    ''' installed printers counts as no printer.
    ''' </summary>
    Public Function PrinterInstalled() As Boolean
        Try
            If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch exPrinter As System.ComponentModel.Win32Exception
            Return False
        End Try
    End Function

#End Region

#Region " BORDERS "

    ''' <summary>
    ''' Draws any chosen subset of the four sides of a box given in document units, converting each
    ''' coordinate to the screen as value times zoom minus offset. Each line sits half a line width
    ''' inside its edge and is drawn with a pen lineWidth times zoom wide, so the stroke fills the
    ''' band from the edge inward. Example: left 10, lineWidth 2, zoom 1.5 and offsetLeft 5 put the
    ''' left line at (10 + 1) * 1.5 - 5 = 11.5. Its 3-pixel pen then covers 10 to 13, starting
    ''' exactly at the edge, 10 * 1.5 - 5 = 10.
    ''' </summary>
    Public Sub DrawBorderRectangular(ByVal graphics As Graphics, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer _
                                    , ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer _
                                    , ByVal showLeft As Boolean, ByVal showRight As Boolean, ByVal showTop As Boolean, ByVal showBottom As Boolean _
                                    , ByVal lineWidth As Integer, ByVal color As Drawing.Color)

        If graphics Is Nothing Then Throw New System.ArgumentNullException("graphics")
        ' A zero width draws nothing and creates no pen.
        If lineWidth = 0 Then Return

        'Get pen and offsets (half-line width)
        Dim objPen As New Pen(color, lineWidth * zoom)
        ' The / operator divides in floating point, so an odd width such as 3 gives 1.5 rather
        ' than 1.
        Dim halfLineWidth As Single = lineWidth / 2

        'Determine screen location of borders
        Dim topL As Single = (left + halfLineWidth) * zoom - offsetLeft
        Dim leftOfL As Single = (left * zoom) - offsetLeft
        Dim topT As Single = (top + halfLineWidth) * zoom - offsetTop
        Dim topOfT As Single = (top * zoom) - offsetTop
        Dim bottomB As Single = (bottom - halfLineWidth) * zoom - offsetTop
        Dim bottomOfB As Single = (bottom * zoom) - offsetTop
        Dim rightR As Single = (right - halfLineWidth) * zoom - offsetLeft
        Dim rightOfR As Single = (right * zoom) - offsetLeft

        'Draw borders if display property is true
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single
        ' Vertical sides run between the outer top and bottom edges, and horizontal sides between
        ' the outer left and right edges. Where two shown sides meet, the strokes overlap and the
        ' corner square is filled.
        If showLeft Then
            x1 = topL
            x2 = topL
            y1 = topOfT
            y2 = bottomOfB
            graphics.DrawLine(objPen, x1, y1, x2, y2)
        End If
        If showTop Then
            x1 = leftOfL
            x2 = rightOfR
            y1 = topT
            y2 = topT
            graphics.DrawLine(objPen, x1, y1, x2, y2)
        End If
        If showRight Then
            x1 = rightR
            x2 = rightR
            y1 = topOfT
            y2 = bottomOfB
            graphics.DrawLine(objPen, x1, y1, x2, y2)
        End If
        If showBottom Then
            x1 = leftOfL
            x2 = rightOfR
            y1 = bottomB
            y2 = bottomB
            graphics.DrawLine(objPen, x1, y1, x2, y2)
        End If
        objPen.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a rounded outline with the same coordinate mapping and inward half-width as
    ''' DrawBorderRectangular. The corner radius comes from height: under 10 gives 1, 10 to 14 gives
    ''' 3, 15 to 25 gives 6, 26 to 50 gives 8 and above 50 gives 10. The radius is not multiplied by
    ''' zoom, so corners keep the same pixel size at every zoom level. Example: height 20 gives
    ''' radius 6, with each corner arc inside a 12 by 12 square.
    ''' </summary>
    Public Sub DrawBorderRounded(ByVal graphics As Graphics, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer, ByVal height As Integer _
                                , ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer _
                                , ByVal showLeft As Boolean, ByVal showRight As Boolean, ByVal showTop As Boolean, ByVal showBottom As Boolean _
                                , ByVal lineWidth As Integer, ByVal color As Drawing.Color)

        If graphics Is Nothing Then Throw New System.ArgumentNullException("graphics")
        If lineWidth = 0 Then Return

        'Get pen and offsets
        Dim objPen As New Pen(color, lineWidth * zoom)
        Dim halfLineWidth As Single = lineWidth / 2

        'Determine coordinates to draw boundaries
        Dim xl As Single = (left + halfLineWidth) * zoom - offsetLeft
        Dim xr As Single = (right - halfLineWidth) * zoom - offsetLeft
        Dim yt As Single = (top + halfLineWidth) * zoom - offsetTop
        Dim yb As Single = (bottom - halfLineWidth) * zoom - offsetTop

        'Determine radius of corners
        Dim radius As Single
        Select Case height
            Case Is < 10
                radius = 1
            Case 10 To 14
                radius = 3
            Case 15 To 25
                radius = 6
            Case 26 To 50
                radius = 8
            Case Is > 50
                radius = 10
        End Select

        'Draw borders if display property is true
        Dim aPath As Drawing2D.GraphicsPath
        ' With all four sides shown, the outline is one closed path, so the pen joins smoothly at
        ' the corners. Each arc's bounding square has side radius times 2, and angles run
        ' clockwise from the positive x axis, with 270 at the top.
        If showLeft And showTop And showRight And showBottom Then

            'Draw continuous outline
            aPath = New Drawing2D.GraphicsPath

            ' Within one figure, GraphicsPath joins the end of each segment to the start of the
            ' next with a straight line, so a line end and the following arc start need not
            ' coincide exactly.
            aPath.AddLine(xl + radius, yt, xr - radius * 2, yt)
            aPath.AddArc(xr - radius * 2, yt, radius * 2, radius * 2, 270, 90)
            aPath.AddLine(xr, yt + radius, xr, yb - radius * 2)
            aPath.AddArc(xr - radius * 2, yb - radius * 2, radius * 2, radius * 2, 0, 90)
            aPath.AddLine(xr - radius * 2, yb, xl + radius, yb)
            aPath.AddArc(xl, yb - radius * 2, radius * 2, radius * 2, 90, 90)
            aPath.AddLine(xl, yb - radius * 2, xl, yt + radius)
            aPath.AddArc(xl, yt, radius * 2, radius * 2, 180, 90)
            aPath.CloseFigure()

            'Draw outline
            graphics.DrawPath(objPen, aPath)
            aPath.Dispose()
        Else

            'Draw outlines
            If showLeft Then

                'Draw left border
                aPath = New Drawing2D.GraphicsPath
                ' Each shown side is a separate open path that includes the corner arcs at both
                ' its ends. Two adjacent shown sides therefore both draw the corner they share.
                aPath.AddArc(xl, yb - radius * 2, radius * 2, radius * 2, 90, 90)
                aPath.AddLine(xl, yb - radius * 2, xl, yt + radius)
                aPath.AddArc(xl, yt, radius * 2, radius * 2, 180, 90)
                graphics.DrawPath(objPen, aPath)
                aPath.Dispose()
            End If
            If showTop Then

                'Draw top border
                aPath = New Drawing2D.GraphicsPath
                aPath.AddArc(xl, yt, radius * 2, radius * 2, 180, 90)
                aPath.AddLine(xl + radius, yt, xr - radius * 2, yt)
                aPath.AddArc(xr - radius * 2, yt, radius * 2, radius * 2, 270, 90)
                graphics.DrawPath(objPen, aPath)
                aPath.Dispose()
            End If
            If showRight Then

                'Draw right border
                aPath = New Drawing2D.GraphicsPath
                aPath.AddArc(xr - radius * 2, yt, radius * 2, radius * 2, 270, 90)
                aPath.AddLine(xr, yt + radius, xr, yb - radius * 2)
                aPath.AddArc(xr - radius * 2, yb - radius * 2, radius * 2, radius * 2, 0, 90)
                graphics.DrawPath(objPen, aPath)
                aPath.Dispose()
            End If
            If showBottom Then

                'Draw bottom border
                aPath = New Drawing2D.GraphicsPath
                aPath.AddArc(xr - radius * 2, yb - radius * 2, radius * 2, radius * 2, 0, 90)
                aPath.AddLine(xr - radius * 2, yb, xl + radius, yb)
                aPath.AddArc(xl, yb - radius * 2, radius * 2, radius * 2, 90, 90)
                graphics.DrawPath(objPen, aPath)
                aPath.Dispose()
            End If
        End If

        'Clear resources
        objPen.Dispose()

    End Sub

#End Region

#Region " BACKGROUNDS "

    ''' <summary>
    ''' Fills the box using the same value times zoom minus offset mapping as the border routines.
    ''' Width and height are only scaled, not offset.
    ''' </summary>
    Public Sub DrawBackgroundRectangular(ByVal graphics As Graphics, ByVal backgroundColor As Drawing.Color, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
        If graphics Is Nothing Then Throw New System.ArgumentNullException("graphics")

        Dim brush As New SolidBrush(backgroundColor)
        Dim x As Single = left * zoom - offsetLeft
        Dim y As Single = top * zoom - offsetTop
        Dim w As Single = width * zoom
        Dim h As Single = height * zoom

        Dim rectF As New RectangleF(x, y, w, h)
        Try
            graphics.FillRectangle(brush, rectF)
        Catch ex As AccessViolationException
            ' After an AccessViolationException the routine waits 100 ms while processing window
            ' messages, then fills once more; a second failure propagates. The Finally block
            ' disposes the brush on every path.
            PauseForEvents(100)

            graphics.FillRectangle(brush, rectF)
        Finally
            brush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Fills a rounded box inset by one document unit on each side whenever lineWidth is nonzero,
    ''' whatever its size, and by nothing when it is zero. Example: left 10, top 20, width 100,
    ''' height 30, lineWidth 1, zoom 2 and no offsets give xl 22, yt 42, w 196 and h 56. The height
    ''' of 30 picks radius 8.
    ''' </summary>
    Public Sub DrawBackgroundRounded(ByVal graphics As Graphics, ByVal backgroundColor As Drawing.Color, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal lineWidth As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)

        If graphics Is Nothing Then Throw New System.ArgumentNullException("graphics")

        'Get brush
        Dim brush As New SolidBrush(backgroundColor)

        'Get offsets
        Dim halfLineWidth As Single
        If lineWidth = 0 Then
            halfLineWidth = 0
        Else
            halfLineWidth = 1
        End If

        'Determine coordinates to draw boundaries
        Dim xl As Single = (left + halfLineWidth) * zoom - offsetLeft
        Dim yt As Single = (top + halfLineWidth) * zoom - offsetTop
        Dim w As Single = (width - halfLineWidth * 2) * zoom
        Dim h As Single = (height - halfLineWidth * 2) * zoom

        'Determine radius of corners
        Dim radius As Single
        ' Same radius table as DrawBorderRounded, applied to the unscaled Single height. A height
        ' strictly between 14 and 15, or between 25 and 26, matches no Case and leaves radius 0.
        Select Case height
            Case Is < 10
                radius = 1
            Case 10 To 14
                radius = 3
            Case 15 To 25
                radius = 6
            Case 26 To 50
                radius = 8
            Case Is > 50
                radius = 10
        End Select

        'Draw continuous outline
        Dim aPath As New Drawing2D.GraphicsPath
        ' Traces the same closed rounded outline as DrawBorderRounded, built from xl, yt, w and h
        ' instead of separate right and bottom coordinates.
        aPath.AddLine(xl + radius, yt, xl + w - radius * 2, yt)
        aPath.AddArc(xl + w - radius * 2, yt, radius * 2, radius * 2, 270, 90)
        aPath.AddLine(xl + w, yt + radius, xl + w, yt + h - radius * 2)
        aPath.AddArc(xl + w - radius * 2, yt + h - radius * 2, radius * 2, radius * 2, 0, 90)
        aPath.AddLine(xl + w - radius * 2, yt + h, xl + radius, yt + h)
        aPath.AddArc(xl, yt + h - radius * 2, radius * 2, radius * 2, 90, 90)
        aPath.AddLine(xl, yt + h - radius * 2, xl, yt + radius)
        aPath.AddArc(xl, yt, radius * 2, radius * 2, 180, 90)
        aPath.CloseFigure()

        'Fill outline
        graphics.FillPath(brush, aPath)
        aPath.Dispose()

        'Clear resources
        brush.Dispose()


    End Sub

#End Region

#Region " THUMBNAIL "

    ''' <summary>
    ''' Abort callback that GetThumbnailImage requires. Returning False lets thumbnail creation run
    ''' to completion.
    ''' </summary>
    Private Function ThumbnailCallback() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Renders one section segment into a bitmap scaled by documentZoom, then scales it to fit 150
    ''' by 150 while keeping its aspect ratio. The result is placed on a white 150 by 150 bitmap at
    ''' x 0, centered vertically. It returns Nothing when the scaled size is not a valid bitmap
    ''' size, such as zero width, and the blank 120 by 150 thumbnail if GetThumbnailImage raises
    ''' AccessViolationException. The caller owns the returned image; Finally disposes every
    ''' intermediate.
    ''' </summary>
    Public Function GetDesignGroupThumbnail(ByVal sectionSegment As MyDocument.PageSectionSegment, ByVal documentZoom As Decimal) As Image
        Dim bmp As Bitmap = Nothing
        Dim gr As Graphics = Nothing
        Dim objStringFormat As StringFormat = Nothing
        Dim bmpThumbnail As Bitmap = Nothing
        Dim imageSource As Image = Nothing

        Try

            'Determine size and center of bitmap
            Dim bmpWidth As Integer = CInt(sectionSegment.Width * documentZoom)
            ' CInt on a Decimal rounds to the nearest integer, with halves going to even.
            Dim bmpHeight As Integer = CInt(sectionSegment.Height * documentZoom)

            'Create and initialize Bitmap and Graphics
            Try
                bmp = New Bitmap(bmpWidth, bmpHeight)
            Catch exArg As ArgumentException
                Return Nothing
            End Try
            gr = Graphics.FromImage(bmp)

            'Clear drawing surface
            gr.Clear(Color.White)

            'Initialize graphic settings
            objStringFormat = StringFormat.GenericDefault
            objStringFormat.FormatFlags = StringFormatFlags.NoClip
            gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            gr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            'Draw picture segment
            Dim top As Integer = CInt(sectionSegment.Top * documentZoom)
            Dim left As Integer = CInt(sectionSegment.Left * documentZoom)
            sectionSegment.Draw(gr, left, top, documentZoom, objStringFormat, False, False)

            'Resize original bitmap to create thumbnail of up to 150 x 150 pixels
            Dim cb As New System.Drawing.Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback)
            Dim widthOriginal As Integer = bmp.Width
            Dim heightOrignal As Integer = bmp.Height
            Const widthMaximum As Integer = 150
            Const heightMaximum As Integer = 150
            ' Example: a 600 by 300 bitmap gives ratio min(0.25, 0.5) = 0.25 and a 150 by 75
            ' thumbnail drawn at y (150 - 75) \ 2 = 37. A 50 by 30 bitmap gives ratio 3, so small
            ' segments are enlarged to 150 by 90.
            Dim ratio As Double = System.Math.Min(widthMaximum / widthOriginal, heightMaximum / heightOrignal)
            Dim widthNew As Integer = CInt(ratio * widthOriginal)
            Dim heightNew As Integer = CInt(ratio * heightOrignal)
            Try
                bmpThumbnail = bmp.GetThumbnailImage(widthNew, heightNew, cb, IntPtr.Zero)
            Catch exAccess As AccessViolationException
                Return GetBlankThumbnail()
            End Try

            'Draw thumbnail vertically centered on new bitmap with 150 x 150 pixels
            imageSource = New Bitmap(150, 150)
            ' The bitmap-sized Graphics is disposed before gr is reused for the result bitmap, so
            ' Finally disposes only the second one.
            gr.Dispose()
            gr = Graphics.FromImage(imageSource)
            gr.Clear(Color.White)
            Dim yDestination As Integer = 0
            If bmpThumbnail.Height < 150 Then
                yDestination = (150 - bmpThumbnail.Height) \ 2
            End If
            gr.DrawImage(bmpThumbnail, 0, yDestination, bmpThumbnail.Width, bmpThumbnail.Height)

        Finally

            If Not gr Is Nothing Then gr.Dispose()
            If Not objStringFormat Is Nothing Then objStringFormat.Dispose()
            If Not bmp Is Nothing Then bmp.Dispose()
            If Not bmpThumbnail Is Nothing Then bmpThumbnail.Dispose()
        End Try

        'Return thumbnail
        Return imageSource

    End Function
    ''' <summary>
    ''' Draws the whole page at zoom 1 into a page-sized bitmap and scales it to fit 120 by 150
    ''' while keeping its aspect ratio. It centers the result both ways on a white 120 by 150 bitmap
    ''' and frames the scaled image with a one-pixel dark gray rectangle. It throws
    ''' ArgumentNullException for a missing page and returns the blank thumbnail if
    ''' GetThumbnailImage raises AccessViolationException.
    ''' </summary>
    Public Function GetDocumentThumbnail(ByVal documentPage As MyDocument.Page) As Image
        If documentPage Is Nothing Then Throw New ArgumentNullException("documentPage")

        '-----------
        'Function:  GetDocumentThumbnail
        'Purpose:   Returns a thumbnail image for the current document
        '-----------

        Dim result As Image

        'Create new bitmap
        Dim bmp As Bitmap = Nothing
        Dim gr As Graphics = Nothing
        Dim objPen As Pen = Nothing
        Dim objStringFormat As StringFormat = Nothing
        Dim bmpThumbnail As Bitmap = Nothing
        Dim imageSource As Image = Nothing

        Try

            'Determine size and center of bitmap
            Dim bmpWidth As Integer = documentPage.Width
            Dim bmpHeight As Integer = documentPage.Height

            'Create and initialize Bitmap and Graphics
            bmp = New Bitmap(bmpWidth, bmpHeight)
            gr = Graphics.FromImage(bmp)

            'Clear drawing surface
            gr.Clear(Color.White)

            'Initialize graphic settings
            objStringFormat = StringFormat.GenericDefault
            objStringFormat.FormatFlags = StringFormatFlags.NoClip
            gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            gr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            'Draw picture
            Dim x As Integer = 0
            ' Both origin values are 0, so the page is drawn from the bitmap's top-left corner.
            Dim y As Integer = 0

            'Draw Document Page
            documentPage.Draw(gr, y, x, Decimal.One, False, False)

            'Resize original bitmap to create thumbnail of up to 120 x 150 pixels
            Dim cb As New System.Drawing.Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback)
            Dim widthOriginal As Integer = bmp.Width
            Dim heightOrignal As Integer = bmp.Height
            Const widthMaximum As Integer = 120
            Const heightMaximum As Integer = 150
            ' Example: an 850 by 1100 page gives ratios of about 0.141 and 0.136, and the smaller
            ' one wins. The thumbnail is then 116 by 150, placed at x (120 - 116) \ 2 = 2 and y 0.
            Dim ratio As Double = System.Math.Min(widthMaximum / widthOriginal, heightMaximum / heightOrignal)
            Dim widthNew As Integer = CInt(ratio * widthOriginal)
            Dim heightNew As Integer = CInt(ratio * heightOrignal)
            Try
                bmpThumbnail = bmp.GetThumbnailImage(widthNew, heightNew, cb, IntPtr.Zero)
            Catch exAccess As AccessViolationException
                Return GetBlankThumbnail()
            End Try

            'Draw thumbnail centered on new bitmap with 120 x 150 pixels
            result = New Bitmap(120, 150)
            gr.Dispose()
            gr = Graphics.FromImage(result)
            gr.Clear(Color.White)
            Dim yDestination As Integer = 0
            If bmpThumbnail.Height < 150 Then
                yDestination = (150 - bmpThumbnail.Height) \ 2
            End If
            Dim xDestination As Integer = 0
            If bmpThumbnail.Width < 120 Then
                xDestination = (120 - bmpThumbnail.Width) \ 2
            End If
            gr.DrawImage(bmpThumbnail, xDestination, yDestination, bmpThumbnail.Width, bmpThumbnail.Height)
            objPen = New Pen(Color.DarkGray, 1)
            ' Width and height are reduced by one because DrawRectangle covers width + 1 pixels,
            ' which keeps the frame on the image's last column and row.
            gr.DrawRectangle(objPen, xDestination, yDestination, bmpThumbnail.Width - 1, bmpThumbnail.Height - 1)


            ' Returning from inside Try still runs Finally, which disposes everything except
            ' result.
            Return result

        Finally

            If Not objPen Is Nothing Then objPen.Dispose()
            If Not gr Is Nothing Then gr.Dispose()
            If Not objStringFormat Is Nothing Then objStringFormat.Dispose()
            If Not bmp Is Nothing Then bmp.Dispose()
            If Not bmpThumbnail Is Nothing Then bmpThumbnail.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns a new white 120 by 150 bitmap with a one-pixel dark gray frame, the same size as a
    ''' document thumbnail. The thumbnail functions return it when GetThumbnailImage fails. Only the
    ''' pen and Graphics are disposed here; the bitmap belongs to the caller.
    ''' </summary>
    Public Function GetBlankThumbnail() As Image
        Dim result As Image
        Dim gr As Graphics = Nothing
        Dim objPen As Pen = Nothing
        Dim drawingArea As Image = Nothing

        Try

            'Create drawing surface
            drawingArea = New Bitmap(120, 150)
            gr = Graphics.FromImage(drawingArea)

            'Clear drawing surface
            gr.Clear(Color.White)

            'Draw border 
            objPen = New Pen(Color.DarkGray, 1)
            ' Uses 119 and 149 because DrawRectangle covers width + 1 pixels, so the frame lands
            ' on the bitmap's last column and row.
            gr.DrawRectangle(objPen, 0, 0, 119, 149)

            'Return drawing area
            result = drawingArea
        Finally
            If Not objPen Is Nothing Then objPen.Dispose()
            If Not gr Is Nothing Then gr.Dispose()
        End Try
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Creates an object of the named type from the executing assembly through its public
    ''' parameterless constructor. className must be the full type name, including namespace, and is
    ''' matched case-sensitively. Assembly.CreateInstance returns Nothing when no such type exists,
    ''' so callers must check the result.
    ''' </summary>
    Public Function CreateInstance(ByVal className As String) As Object
        Dim result As Object
        Dim jobClassAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Try
            result = jobClassAssembly.CreateInstance(className)
        Finally
            If Not jobClassAssembly Is Nothing Then jobClassAssembly = Nothing
        End Try
        Return result
    End Function

End Module
End Namespace
