' Keeps the text editor's ribbon in step with the TX Text Control and the document's run mode.
' EnableGUI switches the field, header/footer, print and page-setting commands by whether data
' fields are allowed, refreshes the symbol gallery and ends by calling UpdateGUI, which copies
' view mode, control characters and zoom onto toggle buttons. The _UpdateGUI flag is held True
' while UpdateGUI, InitFontControl and UpdateGUIState write control state, and is reset
' afterwards. The rest opens help web pages through a COM helper, shows a version dialog, moves
' into headers and footers, changes letter case character by character, and draws the preview
' bitmaps used by the symbol and style galleries.
Imports System.Drawing
Imports System.Reflection
Imports System.Diagnostics
Imports TXTextControl

Partial Class FormTextEditor
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Only reads editor state and writes it onto ribbon controls. _UpdateGUI is reset only on the
    ''' last line, after the zoom buttons are done.
    ''' </summary>
    Public Sub UpdateGUI()
        _UpdateGUI = True

        ' An empty receiver name disables the button and any other name enables it, so this line
        ' decides the button's final state even after EnableGUI has run.
        If _ReceiverName <> "" Then
            RibbonButtonTakeExit.Enabled = True
        Else
            RibbonButtonTakeExit.Enabled = False
        End If

        ' Only PageView presses the page toggle. Every other view mode presses the draft toggle,
        ' so exactly one of the two is pressed.
        Dim vm As ViewMode = _TextControl.ViewMode
        If vm = TXTextControl.ViewMode.PageView Then
            RibbonTogglePageView.Pressed = True
            RibbonToggleDraftView.Pressed = False
        Else
            RibbonTogglePageView.Pressed = False
            RibbonToggleDraftView.Pressed = True
        End If

        RibbonControlCharacters.Pressed = _TextControl.ControlChars

        UpdateZoomCheckBoxes()
        _UpdateGUI = False
    End Sub


    ''' <summary>
    ''' Copies the last used symbols from the document's default settings into the first eight
    ''' gallery items. Example: with 10 symbols, items 0 to 7 get symbols 1 to 8 and the last two
    ''' are counted but skipped. With fewer than eight, the remaining items keep their earlier image
    ''' and tag.
    ''' </summary>
    Public Sub UpdateSymbolGallery()
        Dim i As Integer = 0
        For Each S As ClassSymbol In _Document.DocumentInfo.DefaultSettings.LastSymbols.Symbols
            If i < 8 Then
                ' The old image is kept until the new one is assigned and is disposed afterwards,
                ' because PaintSymbol creates a new bitmap on every call.
                Dim oldImage As System.Drawing.Image = RibbonGallerySymbols.Items(i).LargeImage
                RibbonGallerySymbols.Items(i).LargeImage = PaintSymbol(S.Character, S.FontName)
                If oldImage IsNot Nothing Then oldImage.Dispose()
                ' Clearing the text leaves only the image visible. The Tag keeps the ClassSymbol
                ' object so the item can be traced back to its symbol.
                RibbonGallerySymbols.Items(i).Text = ""
                RibbonGallerySymbols.Items(i).Tag = S
            End If
            i += 1
        Next
        RibbonGallerySymbols.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' EnableGUI runs first, so the run-mode rules and UpdateGUI are applied before the first tab
    ''' is selected, the serial-letter state is switched off and the spelling toggle is taken from
    ''' the default settings.
    ''' </summary>
    Public Sub ResetGUI()

        Me.EnableGUI()
        Me.RibbonTab1.Selected = True
        Me.SetSerienbriefState(False)

        ' Rechtschreibung
        Me.RibbonSpelling.Pressed = _Document.DocumentInfo.DefaultSettings.Spelling

        Me.HandleDictionary()

    End Sub

    Public Sub EnableGUI()

        _Document.Runmode.IsTextfeldOnly()

        ' Datenfeld eingeschaltet, dann Datum, Bieter, Seite anschalten
        If _Document.Runmode.IsDatafieldAllowed = True Then
            ' When data fields are allowed, the mailing tab is shown and the field, header/footer,
            ' print, form and page-setting commands are enabled.
            RibbonTabSendungen.Visible = True

            Me.RibbonInsertDatenFeld.Enabled = True
            Me.RibbonInsertDatum.Enabled = True
            Me.RibbonInsertAdresse.Enabled = True
            Me.RibbonInsertPage.Enabled = False   ' That is allways disabled

            ' Both branches set page view, so the editor is always in page view after EnableGUI.
            ' The UpdateGUI call at the end then presses the page view toggle.
            _TextControl.ViewMode = TXTextControl.ViewMode.PageView

            ' Show HeaderFooter Options
            Me.RibbonHeader.Enabled = True
            Me.RibbonFooter.Enabled = True

            ' Druckfunktionen einschalten
            Me.RibbonPrintSerienbrief.Enabled = True
            Me.RibbonPrintMenuFilled.Enabled = True
            Me.RibbonPrintMenuFilledForce.Enabled = True
            ' The scratch print entry is made visible in both branches, so it does not depend on
            ' the run mode.
            Me.RibbonPrintMenuScratch.Visible = True

            Me.RibbonFormularKopf.Enabled = True
            Me.RibbonFormularFuss.Enabled = True

            Me.RibbonPageSettings.Enabled = True


        Else

            ' Without data fields the same set of controls is hidden or disabled. The page insert
            ' button stays disabled, as in the other branch.
            RibbonTabSendungen.Visible = False

            Me.RibbonInsertDatenFeld.Enabled = False
            Me.RibbonInsertDatum.Enabled = False
            Me.RibbonInsertAdresse.Enabled = False
            Me.RibbonInsertPage.Enabled = False   ' That is allways disabled

            _TextControl.ViewMode = TXTextControl.ViewMode.PageView

            ' Show HeaderFooter Options
            Me.RibbonHeader.Enabled = False
            Me.RibbonFooter.Enabled = False

            ' Druckfunktionen ausschalten
            Me.RibbonPrintSerienbrief.Enabled = False
            Me.RibbonPrintMenuFilled.Enabled = False
            Me.RibbonPrintMenuFilledForce.Enabled = False
            Me.RibbonPrintMenuScratch.Visible = True

            Me.RibbonFormularKopf.Enabled = False
            Me.RibbonFormularFuss.Enabled = False

            Me.RibbonPageSettings.Enabled = False

        End If

        ' Textbausteine speichern
        If _Document.Runmode.IsBrief Then
            ' The menu for saving text blocks is shown only in letter mode.
            RibbonMenuSaveTexte.Visible = True
        Else
            RibbonMenuSaveTexte.Visible = False
        End If

        ' This only ever enables the button. UpdateGUI, called below, sets it from _ReceiverName
        ' in both directions.
        If ReceiverName <> "" Then
            Me.RibbonButtonTakeExit.Enabled = True
        End If


        ' The bidder field follows its own run-mode check and does not depend on whether data
        ' fields are allowed.
        Me.RibbonInsertBieterFeld.Enabled = _Document.Runmode.IsBieterFeldAllowed()

        ' update symbols mit document einstellung
        UpdateSymbolGallery()


        ' Called last so the toggles reflect the view mode forced above and the current zoom.
        Me.UpdateGUI()

    End Sub

    ''' <summary>
    ''' All seven zoom buttons are cleared first, then the one matching ZoomFactor is pressed. Any
    ''' other factor, such as 120, leaves all of them unpressed.
    ''' </summary>
    Private Sub UpdateZoomCheckBoxes()

        Me.RibbonZoom25.Pressed = False
        Me.RibbonZoom50.Pressed = False
        Me.RibbonZoom75.Pressed = False
        Me.RibbonZoom100.Pressed = False
        Me.RibbonZoom150.Pressed = False
        Me.RibbonZoom200.Pressed = False
        Me.RibbonZoom400.Pressed = False

        Select Case _TextControl.ZoomFactor
            Case 25 : Me.RibbonZoom25.Pressed = True
            Case 50 : Me.RibbonZoom50.Pressed = True
            Case 75 : Me.RibbonZoom75.Pressed = True
            Case 100 : Me.RibbonZoom100.Pressed = True
            Case 150 : Me.RibbonZoom150.Pressed = True
            Case 200 : Me.RibbonZoom200.Pressed = True
            Case 400 : Me.RibbonZoom400.Pressed = True
        End Select

    End Sub

    ''' <summary>
    ''' Creates the COM helper, opens the software service contact page, then releases the COM
    ''' reference right away instead of waiting for garbage collection.
    ''' </summary>
    Private Sub RibbonButtonSoftwareServiceHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonSoftwareServiceHelp.Click
        ' goto bin (qualevia information network)
        Dim bp As bp_Runtime.bp_Misc = New bp_Runtime.bp_MiscClass
        bp.GoToWeb(bp_Runtime.enumWWW_Contact.WWW_CONTACT_SOFTWARESERVICE, Nothing)
        If bp IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp)
        bp = Nothing
    End Sub

    ''' <summary>
    ''' Same create, open and release pattern, for the product information page.
    ''' </summary>
    Private Sub RibbonButtonProduktInformationHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonProduktInformationHelp.Click
        ' goto bin (qualevia information network)
        Dim bp As bp_Runtime.bp_Misc = New bp_Runtime.bp_MiscClass
        bp.GoToWeb(bp_Runtime.enumWWW_Contact.WWW_CONTACT_PRODUKTINFO, Nothing)
        If bp IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp)
        bp = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern, for the contacts page.
    ''' </summary>
    Private Sub RibbonButtonKontakteHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonKontakteHelp.Click
        ' goto bin (qualevia information network)
        Dim bp As bp_Runtime.bp_Misc = New bp_Runtime.bp_MiscClass
        bp.GoToWeb(bp_Runtime.enumWWW_Contact.WWW_CONTACT_KONTAKTE, Nothing)
        If bp IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp)
        bp = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern, for the training centre page.
    ''' </summary>
    Private Sub RibbonButtonSchulungHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchulungHelp.Click
        ' goto bin (qualevia information network)
        Dim bp As bp_Runtime.bp_Misc = New bp_Runtime.bp_MiscClass
        bp.GoToWeb(bp_Runtime.enumWWW_Contact.WWW_CONTACT_SCHULUNGSZENTRUM, Nothing)
        If bp IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp)
        bp = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern, for the online ordering page.
    ''' </summary>
    Private Sub RibbonButtonOnlineBestellungHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonOnlineBestellungHelp.Click
        ' goto bin (qualevia information network)
        Dim bp As bp_Runtime.bp_Misc = New bp_Runtime.bp_MiscClass
        bp.GoToWeb(bp_Runtime.enumWWW_Contact.WWW_CONTACT_ONLINEBESTELLUNG, Nothing)
        If bp IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp)
        bp = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern, for the homepage.
    ''' </summary>
    Private Sub RibbonButtonQualeviaHomepageHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonQualeviaHomepageHelp.Click
        ' goto bin (qualevia information network)
        Dim bp As bp_Runtime.bp_Misc = New bp_Runtime.bp_MiscClass
        bp.GoToWeb(bp_Runtime.enumWWW_Contact.WWW_CONTACT_HOMEPAGE, Nothing)
        If bp IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp)
        bp = Nothing
    End Sub

    ''' <summary>
    ''' Builds a version dialog from the file version of the program file, the assembly version of
    ''' the running application, the version entry read by Bechwin_Eintrag, and a list of loaded
    ''' assemblies.
    ''' </summary>
    Private Sub RibbonButtonInfoTextEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonInfoTextEditor.Click
        Dim fn As String = ""
        ' Looks for a .dll named after the assembly in the application folder first, then an .exe.
        ' If neither exists, or the check throws, fn stays empty and the fallback dialog is shown.
        Try

            ' Assembly ist die Dll
            If FileIO.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".dll") = True Then
                fn = My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".dll"
            ElseIf FileIO.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe") = True Then
                fn = My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe"
            End If

        Catch ex As Exception
            ' not official f.i. shipped
            fn = ""
        End Try

        If fn <> "" Then


            Dim FVI As FileVersionInfo

            ' The file version comes from the version resource of the file found. s2 is built from
            ' the application's assembly version, so the two lines can differ.
            FVI = FileVersionInfo.GetVersionInfo(fn)

            Dim s As String

            s = "{0}"
            s = String.Format(s, FVI.FileVersion)

            Dim s2 As String
            s2 = "{0}.{1}.{2}.{3}"
            s2 = String.Format(s2, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)

            Dim AvaVersion As String
            Dim SubKey As String
            SubKey = "Version"
            ' The version is read under the "Programm Version" section and the "Version" key, with
            ' an empty string as the default.
            AvaVersion = Qualevia.Allgemein.Base.ModBpIniNET.Bechwin_Eintrag("Programm Version", SubKey, "")

            Dim s3 As String = ""
            ' Each loaded assembly adds one line: its full name, a GAC marker and its file
            ' version.
            For Each a As Assembly In My.Application.Info.LoadedAssemblies
                Dim FileVer As String
                Try
                    ' An assembly without an AssemblyFileVersionAttribute gives an empty array, so
                    ' indexing (0) throws and the version is shown as empty.
                    FileVer = CType(a.GetCustomAttributes(GetType(AssemblyFileVersionAttribute), False)(0), AssemblyFileVersionAttribute).Version
                Catch ex As Exception
                    FileVer = ""
                End Try
                ' IIf returns Object, so ToString turns the marker back into a String before it is
                ' joined.
                s3 = s3 & a.FullName & IIf(a.GlobalAssemblyCache, " aus GAC", "").ToString & " Fileversion: " & FileVer & vbNewLine
            Next
            ' SystemModal keeps the box above other windows. Each label goes through Trt, while
            ' the product name stays fixed.
            MsgBox("Qualevia TextEditor" & vbNewLine &
                   Allgemein.Base.ModAllgTranNet.Trt("Dateiversion") & ": " & s & vbNewLine &
                   Allgemein.Base.ModAllgTranNet.Trt("Assemblyversion") & ": " & s2 & vbNewLine &
                   Allgemein.Base.ModAllgTranNet.Trt("QUALEVIA AVA - Version") & ": " & AvaVersion & vbNewLine &
                   vbNewLine &
                   Allgemein.Base.ModAllgTranNet.Trt("Geladene Assemblies") & ": " & vbNewLine & s3,
                   MsgBoxStyle.SystemModal + MsgBoxStyle.Information,
                   Allgemein.Base.ModAllgTranNet.Trt("Info zum Qualevia TextEditor"))
        Else
            ' Shown when neither program file was found. Every value is replaced by "???".
            MsgBox("Qualevia TextEditor ASSEMBLY NOT FOUND" & vbNewLine &
                   Allgemein.Base.ModAllgTranNet.Trt("Dateiversion") & ": " & "???" & vbNewLine &
                   Allgemein.Base.ModAllgTranNet.Trt("Assemblyversion") & ": " & "???" & vbNewLine &
                   Allgemein.Base.ModAllgTranNet.Trt("QUALEVIA AVA - Version") & ": " & "???" & vbNewLine &
                   Allgemein.Base.ModAllgTranNet.Trt("Geladene Assemblies") & ": " & "???" & vbNewLine,
                   MsgBoxStyle.SystemModal + MsgBoxStyle.Information,
                   Allgemein.Base.ModAllgTranNet.Trt("Info zum Qualevia TextEditor"))

        End If

    End Sub

#Region "Kopf /Fusszeile"
    ''' <summary>
    ''' Works on the section returned by Sections.GetItem. It creates the requested header or footer
    ''' when the section has none, then activates it for editing. Any exception is swallowed, so on
    ''' failure the input simply stays where it was.
    ''' </summary>
    Private Sub GoToHF(ByVal hfType As TXTextControl.HeaderFooterType)
        Try
            If _TextControl.Sections.GetItem.HeadersAndFooters.GetItem(hfType) Is Nothing Then
                _TextControl.Sections.GetItem.HeadersAndFooters.Add(hfType)
            End If
            _TextControl.Sections.GetItem.HeadersAndFooters.GetItem(hfType).Activate()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only Header or Footer and throws for any other type. If the input position is on the
    ''' section's first page and a first-page variant exists, that variant is activated. Otherwise
    ''' the call falls through to GoToHF with the regular type, which creates it if needed. Example:
    ''' a section starts on page 3; with the cursor on page 3 the first-page header opens, and on
    ''' page 4 the regular header opens.
    ''' </summary>
    Private Sub EditHF(ByVal hfType As TXTextControl.HeaderFooterType)
        Dim firstPageType As TXTextControl.HeaderFooterType
        Select Case hfType
            Case TXTextControl.HeaderFooterType.Header
                firstPageType = TXTextControl.HeaderFooterType.FirstPageHeader
            Case TXTextControl.HeaderFooterType.Footer
                firstPageType = TXTextControl.HeaderFooterType.FirstPageFooter
            Case Else
                Throw New Exception("Use only TXTextControl.HeaderFooterType.Header or TXTextControl.HeaderFooterType.Footer.")
        End Select

        Try
            ' Compares the section's starting page with the page of the current input position.
            If _TextControl.Sections.GetItem.Start = _TextControl.InputPosition.Page = True Then
                If _TextControl.Sections.GetItem.HeadersAndFooters.GetItem(firstPageType) IsNot Nothing Then
                    _TextControl.Sections.GetItem.HeadersAndFooters.GetItem(firstPageType).Activate()
                    Return
                End If
            End If
        Catch ex As Exception
            ' Errors are shown in a message box and the method returns without calling GoToHF.
            MessageBox.Show(ex.Message, Me.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End Try

        GoToHF(hfType)
    End Sub
#End Region

#Region "Anfang von jedem Wort Groß schreiben"

    ''' <summary>
    ''' Walks the selection one character at a time and replaces letters through ChangeText. Modes:
    ''' 1 sentence, 2 lower, 3 upper, 4 word start, 5 toggle. Any other mode still walks the
    ''' selection but changes nothing. Example for mode 4: "hello world" becomes "Hello World",
    ''' because the blank sets BlankFound and the next letter is raised. In mode 1, if the first
    ''' selected character is not a letter, every letter is lowered.
    ''' </summary>
    Private Sub Capitalize(ByVal Mode As Integer)
        Dim StartIdx As Integer = _TextControl.Selection.Start
        ' EndIdx is exclusive: it is the index just past the selection.
        Dim EndIdx As Integer = _TextControl.Selection.Length + _TextControl.Selection.Start
        Dim Ch As Char
        Dim BlankFound As Boolean

        For i As Integer = StartIdx To EndIdx - 1
            _TextControl.Select(i, 1)
            ' Exactly one character is selected here, so converting the selected text to Char
            ' takes that character.
            Ch = CType(_TextControl.Selection.Text, Char)
            If CStr(Ch) = " " Then BlankFound = True
            If [Char].IsLetter(Ch) Then
                Select Case Mode
                    Case 1 ' Sentence - Satzbau, also Großbuchstabe am Satzanfang
                        If i = StartIdx Then ChangeText([Char].ToUpper(Ch)) Else ChangeText([Char].ToLower(Ch))
                    Case 2 ' Lower - Kleinbuchstaben
                        ChangeText([Char].ToLower(Ch))
                    Case 3 ' Uppercase - Großbuchstaben
                        ChangeText([Char].ToUpper(Ch))
                    Case 4 ' Wordprocessing - Wortbau, also Großbuchstaben am Wortanfang
                        ' BlankFound stays set across digits and punctuation until the next letter
                        ' uses it and clears it.
                        If BlankFound Or i = StartIdx Then ChangeText([Char].ToUpper(Ch)) : BlankFound = False Else ChangeText([Char].ToLower(Ch))
                    Case 5 ' Toggle - invertieren
                        If [Char].IsLower(Ch) Then ChangeText([Char].ToUpper(Ch)) Else ChangeText([Char].ToLower(Ch))
                End Select
            End If
        Next

        ' Each replacement keeps the text length, so the original range can be selected again.
        _TextControl.Select(StartIdx, EndIdx - StartIdx)

    End Sub

    ''' <summary>
    ''' Inserts the new character behind the selected one, then deletes the old one, so the text
    ''' length and later positions stay unchanged for the loop in Capitalize. Trace: the old
    ''' character is at i. The caret moves to i+1 and the new character is inserted there. Selecting
    ''' from Start-2 picks the old character at i, which is then cleared. The -2 relies on the caret
    ''' standing just after the inserted character.
    ''' </summary>
    Private Sub ChangeText(ByVal Text As String)
        _TextControl.Selection.Start = _TextControl.Selection.Start + 1
        _TextControl.Selection.Length = 0
        _TextControl.Selection.Text = Text
        _TextControl.Select(_TextControl.Selection.Start - 2, 1)
        _TextControl.Selection.Text = ""
    End Sub
#End Region

#Region "GUI"


    Private Sub UpdateCopyPaste()
        ' Cut uses the same condition as Copy, because both need a non-empty selection.
        Me.RibbonCut.Enabled = _TextControl.CanCopy
        Me.RibbonCopy.Enabled = _TextControl.CanCopy
        Me.RibbonPaste.Enabled = _TextControl.CanPaste
    End Sub

    Private Sub UpdateUndoRedo()
        Me.RibbonUndo.Enabled = _TextControl.CanUndo
        Me.RibbonRedo.Enabled = _TextControl.CanRedo
    End Sub

    Private Sub InitInputFormatDependentControls()
        InitFontControl()
    End Sub

    ''' <summary>
    ''' InputFormat.FontSize is in twips, so dividing by 20 gives points. CType rounds to even: 240
    ''' shows 12, 230 (11.5) shows 12 and 210 (10.5) shows 10.
    ''' </summary>
    Public Sub InitFontControl()
        '00000019 
        _UpdateGUI = True
        Me.RibbonFontFace.Text = _TextControl.InputFormat.FontFamily
        Me.RibbonFontSize.Text = CType(_TextControl.InputFormat.FontSize / 20, Integer).ToString
        _UpdateGUI = False
    End Sub

    ''' <summary>
    ''' The value is a semicolon-separated list of item names, as in the example below. Any
    ''' exception from the assignment is swallowed, so the caller gets no error for a bad list.
    ''' </summary>
    Public Sub InitQat(ByVal QatItems As String)
        Try
            ' "8;RibbonFontSizeDec;RibbonFontSizeInc;RibbonNewDefault;RibbonSpelling;RibbonFont"
            C1Ribbon1.QatItemNames = QatItems
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only undo and redo are refreshed here, with the _UpdateGUI flag held during the update.
    ''' </summary>
    Protected Sub UpdateGUIState()
        _UpdateGUI = True
        UpdateUndoRedo()
        _UpdateGUI = False
    End Sub

#End Region

#Region "Symbole"


    ''' <summary>
    ''' Draws the symbol in the given font at size 12, centred in a 22x22 box on a white 24x24
    ''' bitmap. The caller owns the returned bitmap, and UpdateSymbolGallery disposes the one it
    ''' replaces.
    ''' </summary>
    Private Function PaintSymbol(ByVal Text As String, ByVal FontName As String) As Bitmap
        ' some resource graph objects
        Dim bmp As New Bitmap(24, 24)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.Clear(Color.White)
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality

        Dim FontGrund As New Font(FontName, 12)
        Dim BrushGrund As New SolidBrush(Color.Black)
        Dim rect As New RectangleF(New PointF(0, 0), New SizeF(22, 22))
        Dim sf As New StringFormat
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        g.DrawString(Text, FontGrund, BrushGrund, rect, sf)
        sf.Dispose()
        BrushGrund.Dispose()
        FontGrund.Dispose()
        g.Dispose()

        Return bmp

    End Function

    ''' <summary>
    ''' Renders a 72x60 preview: the sample text in the style's font, size, weight and colour, with
    ''' the style name in grey below it. A type above 2 gets a light grey background, and any other
    ''' type gets white.
    ''' </summary>
    Private Function PaintStyle(ByVal FormatStyle As TXTextControl.FormattingStyle, ByVal type As Integer) As Bitmap

        ' build font style from formatstyle
        Dim fSty As FontStyle = FontStyle.Regular
        If FormatStyle.Bold Then fSty = fSty Or FontStyle.Bold
        If FormatStyle.Italic Then fSty = fSty Or FontStyle.Italic
        If FormatStyle.Strikeout Then fSty = fSty Or FontStyle.Strikeout
        ' Every underline style other than None is shown as a plain underline.
        If FormatStyle.Underline <> TXTextControl.FontUnderlineStyle.None Then fSty = fSty Or FontStyle.Underline

        Dim bmp As New Bitmap(24 * 3, 20 * 3)
        Dim g As Graphics = Graphics.FromImage(bmp)
        If type > 2 Then
            g.Clear(Color.FromArgb(235, 235, 235))
        Else
            g.Clear(Color.White)
        End If
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
        If type > 0 Then
            Dim FontDibo As New Font("Arial", 2 * 3)
            Dim BrushDibo As New SolidBrush(Color.Red)
            Dim rectdibo As New RectangleF(New PointF(0, 1), New SizeF(72, 15))
            Dim sfdibo As New StringFormat
            sfdibo.Alignment = StringAlignment.Near
            sfdibo.Dispose()
            BrushDibo.Dispose()
            FontDibo.Dispose()

        End If

        ' get font size, make 0 to 10
        Dim FontSize As Integer = CType(FormatStyle.FontSize / 20, Integer)
        ' A style font size of 0 is shown at 10 pt. For example, 200 twips gives 10 and 280 gives
        ' 14.
        If FontSize = 0 Then FontSize = 10

        Dim FontGrund As New Font(FormatStyle.FontName, FontSize, fSty)
        ' The layout box is 300 wide, much wider than the 72-pixel bitmap, so the sample text is
        ' cut off at the bitmap's right edge instead of being trimmed.
        Dim rectgrund As New RectangleF(New PointF(0, 0), New SizeF(75 * 2 * 2, 12 * 3))
        Dim BrushGrund As New SolidBrush(FormatStyle.ForeColor)
        Dim sfgrund As New StringFormat
        sfgrund.Alignment = StringAlignment.Near
        sfgrund.LineAlignment = StringAlignment.Center
        sfgrund.Trimming = StringTrimming.Character


        g.DrawString("AbBbCcDdEeFf", FontGrund, BrushGrund, rectgrund, sfgrund)
        Dim FontName As New Font("Arial", 8)
        Dim BrushName As New SolidBrush(Color.Gray)
        ' The name strip starts at y=37, below the sample line, and long names are shortened with
        ' an ellipsis.
        Dim rectname As New RectangleF(New PointF(0, 37), New SizeF(72, 15))
        Dim sfname As New StringFormat
        sfname.Trimming = StringTrimming.EllipsisCharacter
        sfname.Alignment = StringAlignment.Center
        g.DrawString(FormatStyle.Name, FontName, BrushName, rectname, sfname)
        sfname.Dispose()
        BrushName.Dispose()
        FontName.Dispose()
        sfgrund.Dispose()
        BrushGrund.Dispose()
        FontGrund.Dispose()
        g.Dispose()
        Return bmp

    End Function

    ''' <summary>
    ''' Takes the separator and the change-styles button out before ClearAndDisposeItems so that
    ''' they survive it. It then adds one toggle per style name, named by index (RibbonStyle_0,
    ''' RibbonStyle_1, ...), puts the two kept items back at the end, and repaints the gallery.
    ''' </summary>
    Friend Sub FormattingStyleListChanged()
        ' 00000010 formattingstylelistchanged event bbisher UpdateStyleFormats vor der schleife 
        ' das isoliert das Problem mit den Styes und dem Change Formatstyles aus der Rebbiongallery
        ' eher reingefummelt als was verstaden

        ' get formatstyle list
        ' clear ribbongallery

        RibbonStyles.Items.Remove(RibbonChangeStyles)
        RibbonStyles.Items.Remove(RibbonSeparatorStyles)
        RibbonStyles.Items.ClearAndDisposeItems()

        Dim i As Integer = 0
        For Each s As String In _TextControl.InputFormat.StyleNames
            Dim fi As New C1.Win.C1Ribbon.RibbonToggleButton
            fi.Text = s
            fi.Name = "RibbonStyle_" & i.ToString
            RibbonStyles.Items.Add(fi)
            i += 1
        Next
        RibbonStyles.Items.Add(RibbonSeparatorStyles)
        RibbonStyles.Items.Add(RibbonChangeStyles)

        PaintStylesGallery()

        ' .. and UpdateStyleFormats
        If _StylesWindow IsNot Nothing Then
            If _StylesWindow.IsDisposed = False Then
                ' The styles window is refreshed only while it exists and is not disposed. Any
                ' exception from it is ignored.
                Try
                    _StylesWindow.UpdateStyleFromats()
                Catch
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a gallery item with a PaintStyle image and the style's name as its text and tooltip.
    ''' The Tag records the type; for example, type 3 gives "RibbonGalleryStyle_3" on a grey
    ''' preview.
    ''' </summary>
    Private Function CreateStyleItem(ByVal FS As TXTextControl.FormattingStyle, ByVal type As Integer) As C1.Win.C1Ribbon.RibbonGalleryItem
        Dim res As New C1.Win.C1Ribbon.RibbonGalleryItem
        res.LargeImage = CType(PaintStyle(FS, type), System.Drawing.Image)
        res.Text = FS.Name
        res.ToolTip = FS.Name
        ' the name of the style gets used by function mainseltab to change the style
        res.Name = FS.Name
        res.Tag = "RibbonGalleryStyle_" & type.ToString
        Return res
    End Function

#End Region

End Class
