Public Class FormFontFormat

    ''' <summary>
    ''' Set while Load fills the combo boxes, because filling them raises SelectedIndexChanged
    ''' before every list is ready.
    ''' </summary>
    Private m_blockOnFormLoad As Boolean
    Private m_arrayCheckBoxes As CheckBox()
    Private _newFont As Font

    ''' <summary>
    ''' An OK result is kept only while the size passes FontSizeOk, so an out-of-range or
    ''' non-numeric size keeps the dialog open.
    ''' </summary>
    Private Sub FormFontFormat_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Me.FontSizeOk = False Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub FormFontFormat_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim sSansSerifStyleFont As String

        m_blockOnFormLoad = True
        ' Seven boxes, upper bound 6. CheckBoxAll is left out so its handler never changes itself.
        Me.m_arrayCheckBoxes = New CheckBox(6) {Me.CheckBoxAnswerBanks, Me.CheckBoxExercises, Me.CheckBoxNumbering, Me.CheckBoxInstructions, _
                                      Me.CheckBoxTextBlocks, Me.CheckBoxTitles, Me.CheckBoxQuotes}
        ' The order matters: styles depend on the chosen font name, and ShowSample needs the size
        ' that GetFontSizes sets.
        sSansSerifStyleFont = Utilities.GetFullStyleSansSerifFontName()
        GetFontNames(sSansSerifStyleFont)
        GetFontStyles(sSansSerifStyleFont)
        GetFontSizes()
        ShowSample()
        m_blockOnFormLoad = False

    End Sub

    Private Sub GetFontNames(ByVal fontName As String)

        ' Populate the combo box with the font names.

        Dim installedFontCollection As New System.Drawing.Text. _
           InstalledFontCollection()
        Dim fontFamily() As FontFamily

        ' Get the array of FontFamily objects.
        fontFamily = installedFontCollection.Families

        ' Add the names of each family to Combo box
        Dim count As Integer = 0
        For count = 0 To fontFamily.Length - 1
            Me.ComboBoxFonts.Items.Add(fontFamily(count).Name)
        Next count
        ComboBoxFonts.Text = fontName

    End Sub

    Private Sub GetFontStyles(ByVal fontName As String)

        ' Repopulate the combo box with the available font style names.
        ' This procedure assumes that the new font name is already in the
        ' new font text box (not necessily the current font name).

        ' First get the current font style name.
        Dim i As Integer
        Dim sCurrentFontStyle As String = ComboBoxStyle.Text
        Dim lNewFontAvailable As Boolean
        ' The name must be an installed family, or the FontFamily constructor throws
        ' ArgumentException.
        Dim fontFamily As New FontFamily(fontName)

        ComboBoxStyle.Items.Clear()
        If fontFamily.IsStyleAvailable(FontStyle.Regular) Then _
          ComboBoxStyle.Items.Add(FontStyle.Regular.ToString())
        If fontFamily.IsStyleAvailable(FontStyle.Italic) Then _
          ComboBoxStyle.Items.Add(FontStyle.Italic.ToString())
        If fontFamily.IsStyleAvailable(FontStyle.Bold) Then _
          ComboBoxStyle.Items.Add(FontStyle.Bold.ToString())
        If (fontFamily.IsStyleAvailable(FontStyle.Italic) And _
            fontFamily.IsStyleAvailable(FontStyle.Bold)) Then _
          ComboBoxStyle.Items.Add(FontStyle.Bold.ToString() & _
          ", " & FontStyle.Italic.ToString())
        fontFamily.Dispose()

        ' Try to retain the old font style text.
        ' So, loop through the items in the font style combo box
        ' and if the CurrentFontStyle is in the 
        ' item collection, make it the Text property
        ' value of the combo box.

        For i = 0 To ComboBoxStyle.Items.Count - 1
            If ComboBoxStyle.Items(i).ToString() = sCurrentFontStyle Then
                ComboBoxStyle.Text = sCurrentFontStyle
                lNewFontAvailable = True
            End If
        Next

        If Not lNewFontAvailable Then
            ' The old font style if not available -- so make the
            ' first one in the list the new Text property value.
            ' It is possible that the combo box doesn't have
            ' any items -- that's why this If Then
            ' is necessary.
            If ComboBoxStyle.Items.Count > 0 Then
                ' This raises ComboBoxStyle_SelectedIndexChanged, which refreshes the sample once
                ' loading is done.
                ComboBoxStyle.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub GetFontSizes()

        ' Hard code some FontSize values in the combo box.
        ComboBoxSizes.Items.Add(8)
        ComboBoxSizes.Items.Add(9)
        ComboBoxSizes.Items.Add(10)
        ComboBoxSizes.Items.Add(11)
        ComboBoxSizes.Items.Add(12)
        ComboBoxSizes.Items.Add(14)
        ComboBoxSizes.Items.Add(16)
        ComboBoxSizes.Items.Add(18)
        ComboBoxSizes.Items.Add(20)
        ComboBoxSizes.Items.Add(22)
        ComboBoxSizes.Items.Add(24)
        ComboBoxSizes.Items.Add(26)
        ComboBoxSizes.Items.Add(28)
        ComboBoxSizes.Items.Add(36)
        ComboBoxSizes.Items.Add(48)
        ComboBoxSizes.Items.Add(72)

        ' And make sure that some value is selected up front.
        ComboBoxSizes.Text = 12

    End Sub

    Private Sub ShowSample()

        Dim iStyle As FontStyle
        Dim fontSize As Single
        Dim sFontName As String
        ' The new font.
        Dim sampleFont As Font

        ' When the size fails, NewFont keeps its last value and the sample is not redrawn.
        If Not Me.FontSizeOk Then
            Exit Sub
        End If

        ' Handle the underline and set the rest of the font style --
        iStyle = GetFontStyleFromString(Me.ComboBoxStyle.Text)
        If Me.CheckBoxUnderline.Checked Then
            iStyle = iStyle Or FontStyle.Underline
        End If

        ' This is safe here because FontSizeOk has already checked that the text is numeric.
        fontSize = CSng(Me.ComboBoxSizes.Text)
        sFontName = ComboBoxFonts.Text

        ' In some cases, getNewFont can blow up if a particular style
        ' is not available with the font.  So, setting it to
        ' nothing now uses the default font which is ok.
        sampleFont = Nothing

        ' In some cases, the font style is not available with a particular
        ' font.  In that case use the full style sans serif font instead.
        Try
            sampleFont = New Font(sFontName, fontSize, iStyle)
        Catch ex As System.ArgumentException
            ' Used when the family rejects the chosen style combination. The requested size is
            ' kept.
            sampleFont = Utilities.GetFullStyleSansSerifFont(fontSize)
        End Try
        Me.LabelSampleText.Font = sampleFont
        ' Callers read this after the dialog closes with OK.
        Me.NewFont = sampleFont
    End Sub

    Private Shared Function GetFontStyleFromString(ByVal styleName As String) As FontStyle

        ' Given a font style name, return a font style.
        ' By default we will return the regular font.
        Select Case styleName
            Case "Regular"
                Return FontStyle.Regular
            Case "Bold"
                Return FontStyle.Bold
            Case "Italic"
                Return FontStyle.Italic
            Case "Bold, Italic"
                Return (FontStyle.Bold Or FontStyle.Italic)
            ' Any unrecognised text, including an empty string, falls back to Regular.
            Case Else
                Return FontStyle.Regular
        End Select

    End Function

    Private Sub ComboBoxFonts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFonts.SelectedIndexChanged

        If m_blockOnFormLoad = True Then
            Exit Sub
        End If

        ' When the selection changes to a different font --- the available
        ' styles will change.  So, the new font styles should be obtained.
        Me.GetFontStyles(ComboBoxFonts.Text)

    End Sub

    Private Sub ComboBoxStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxStyle.SelectedIndexChanged

        If m_blockOnFormLoad = True Then
            Exit Sub
        End If
        ShowSample()

    End Sub

    Private Sub ComboBoxSizes_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxSizes.KeyPress

        ' Only allow numbers to be typed into the font size box.

        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    Private Sub ComboBoxSizes_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSizes.Leave

        ' Typed text does not change SelectedIndex, so a typed size is previewed only when focus
        ' leaves the box.
        If m_blockOnFormLoad = True Then
            Exit Sub
        End If

        ' If the font size is changed -- show the new font.
        ShowSample()

    End Sub

    Private Sub ComboBoxSizes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSizes.SelectedIndexChanged

        If m_blockOnFormLoad = True Then
            Exit Sub
        End If
        ShowSample()

    End Sub

    ''' <summary>
    ''' Returns True only for numeric text from 4 to 144 inclusive. For example, 4 and 144 pass,
    ''' while 3 and 150 warn and return focus to the box. Non-numeric or empty text returns False
    ''' with no warning.
    ''' </summary>
    Private Function FontSizeOk() As Boolean

        Dim d As Single

        If IsNumeric(Me.ComboBoxSizes.Text) Then
            d = CSng(Me.ComboBoxSizes.Text)
            If (d < 4.0 Or d > 144.0) Then
                Utilities.ShowWarningMessage(My.Resources.MessageFontSizeMsg)
                Me.ComboBoxSizes.Focus()
            Else
                Return True
            End If
        End If

    End Function

    Private Sub CheckBoxAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAll.CheckedChanged

        Dim i As Int32

        If Me.CheckBoxAll.Checked = True Then
            For i = 0 To (Me.m_arrayCheckBoxes.Length - 1)
                m_arrayCheckBoxes(i).Checked = True
                m_arrayCheckBoxes(i).Enabled = False
            Next
        Else
            ' Unchecking All re-enables the boxes but leaves them checked.
            For i = 0 To (Me.m_arrayCheckBoxes.Length - 1)
                m_arrayCheckBoxes(i).Enabled = True
            Next
        End If

    End Sub

    Private Sub CheckBoxUnderline_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxUnderline.CheckedChanged

        Me.ShowSample()

    End Sub


    Public Property NewFont() As Font
        Get
            Return Me._newFont
        End Get
        Set(ByVal value As Font)
            Me._newFont = value
        End Set
    End Property

End Class
