Partial Class FormTextEditor
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTextEditor))
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonExitBottom = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonMenuOpen = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator6 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonMenuDruck = New C1.Win.C1Ribbon.RibbonMenu()
        Me.RibbonPrintMenuScratch = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonPrintMenuFilled = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonPrintMenuFilledForce = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonMenuSave = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonMenuSaveAsFormat = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonMenuSaveTexte = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator7 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonMenuExit = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.rmnuRibbonMenuHelp = New C1.Win.C1Ribbon.RibbonMenu()
        Me.RibbonButtonHelpContents = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparatorHelp1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonButtonSoftwareServiceHelp = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonMenuQualeviaImInternet = New C1.Win.C1Ribbon.RibbonMenu()
        Me.RibbonButtonProduktInformationHelp = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator10 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonButtonKontakteHelp = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonSchulungHelp = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonOnlineBestellungHelp = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator11 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonButtonQualeviaHomepageHelp = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparatorHelp2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonButtonInfoTextEditor = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.RibbonExit = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonUndo = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonRedo = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroupUebernehmen = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonTakeExit = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupClipboard = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonPaste = New C1.Win.C1Ribbon.RibbonSplitButton()
        Me.RibbonPasteNormal = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonPasteAsText = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonCut = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonCopy = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupFont = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonToolBar1 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.RibbonFontFace = New C1.Win.C1Ribbon.RibbonFontComboBox()
        Me.RibbonFontSize = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.RibbonButton256 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton257 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton258 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton259 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton260 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton261 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton262 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton263 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton264 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton265 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton266 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton267 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton268 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton269 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton270 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButton271 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonIncreaseFontSize = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonDecreaseFontSize = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonClearFormatting = New C1.Win.C1Ribbon.RibbonSplitButton()
        Me.RibbonClearFormattingTables = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonToolBar2 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.RibbonBold = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonItalic = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonUnderline = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonStrikethrough = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonSubscript = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonSuperscript = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ChangeCase = New C1.Win.C1Ribbon.RibbonMenu()
        Me.RibbonSenctenceCase = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonLowerCase = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonUpperCase = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonCapitalizeCase = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonToggleCase = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonHighlightColor = New C1.Win.C1Ribbon.RibbonColorPicker()
        Me.RibbonFontColor = New C1.Win.C1Ribbon.RibbonColorPicker()
        Me.RibbonGroupParagraph = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonToolBar3 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.RibbonToggleGroup1 = New C1.Win.C1Ribbon.RibbonToggleGroup()
        Me.RibbonBullets = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonNumbering = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonOutlineNumbering = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonDecreaseIndent = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonIncreaseIndent = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonTabPositions = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonControlCharacters = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonToolBar4 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.RibbonToggleGroup2 = New C1.Win.C1Ribbon.RibbonToggleGroup()
        Me.RibbonAlignLeft = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonAlignCenter = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonAlignRight = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonAlignJustify = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonLineSpacing = New C1.Win.C1Ribbon.RibbonMenu()
        Me.RibbonLinespacing100 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonLinespacing115 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonLinespacing150 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonLinespacing200 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonLinespacing250 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonLinespacing300 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator12 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonZeilenendeDelete = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupStyles = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonStyles = New C1.Win.C1Ribbon.RibbonSplitButton()
        Me.RibbonSeparatorStyles = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonChangeStyles = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGalleryStyles = New C1.Win.C1Ribbon.RibbonGallery()
        Me.RibbonGalleryChangeStyles = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupEditing = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonSeparator8 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonFind = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonReplace = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSelectAll = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonDummy1 = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator9 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonToolBar5 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.RibbonNextInputField = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTab2 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroupPage = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonInsertPage = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonInsertPageBreak = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonImage = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonFormularKopf = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonFormularFuss = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup5 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonTable = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup7 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonTextBausteine = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonDatum = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonAddress = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupFelder = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonInsertFeld = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonInsertBieterFeld = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonInsertDatenFeld = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonInsertDatum = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonInsertAdresse = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupSymbol = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonGallerySymbols = New C1.Win.C1Ribbon.RibbonGallery()
        Me.RibbonGalleryItem1 = New C1.Win.C1Ribbon.RibbonGalleryItem()
        Me.RibbonGalleryItem2 = New C1.Win.C1Ribbon.RibbonGalleryItem()
        Me.RibbonGalleryItem3 = New C1.Win.C1Ribbon.RibbonGalleryItem()
        Me.RibbonGalleryItem4 = New C1.Win.C1Ribbon.RibbonGalleryItem()
        Me.RibbonGalleryItem5 = New C1.Win.C1Ribbon.RibbonGalleryItem()
        Me.RibbonGalleryItem6 = New C1.Win.C1Ribbon.RibbonGalleryItem()
        Me.RibbonGalleryItem7 = New C1.Win.C1Ribbon.RibbonGalleryItem()
        Me.RibbonGalleryItem8 = New C1.Win.C1Ribbon.RibbonGalleryItem()
        Me.RibbonSetSymbolGallery = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSymbol = New C1.Win.C1Ribbon.RibbonSplitButton()
        Me.RibbonSetSymbol = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupHeader = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonHeader = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonFooter = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTabSendungen = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroupErsterDS = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonSerienbriefVorschau = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonFirstDS = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonPreviousDS = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonNextDS = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonLastDS = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonVerweise = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonStartAdress = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup10 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonPrintSerienbrief = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTab3 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonPageSettings = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonSpelling = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonLanguage = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupOptions = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonSettings = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSettingsSet = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroupOptionStyles = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonImportStyles = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonExportStyles = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTab4 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup11 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonTogglePageView = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonToggleDraftView = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonGroup6 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonZoom = New C1.Win.C1Ribbon.RibbonMenu()
        Me.RibbonZoom25 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonZoom50 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonZoom75 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonZoom100 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonZoom150 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonZoom200 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonZoom400 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.RibbonButtonBeenden = New C1.Win.C1Ribbon.RibbonButton()
        Me._pnlMain = New System.Windows.Forms.Panel()
        Me._TextControl = New TXTextControl.TextControl()
        Me._rulerBarHor = New TXTextControl.RulerBar()
        Me._StatusBar = New TXTextControl.StatusBar()
        Me._rulerBarVert = New TXTextControl.RulerBar()
        Me.TxSpellChecker1 = New TXTextControl.Proofing.TXSpellChecker()
        Me.ServerTextControlTemplate = New TXTextControl.ServerTextControl()
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pnlMain.SuspendLayout()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Ribbon1
        '
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.C1Ribbon1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1Ribbon1.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.C1Ribbon1.Size = New System.Drawing.Size(1294, 143)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab1)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab2)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTabSendungen)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab3)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab4)
        Me.C1ThemeController1.SetTheme(Me.C1Ribbon1, "(default)")
        Me.C1Ribbon1.ToolTipSettings.MaximumWidth = 240
        Me.C1Ribbon1.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.BottomPaneItems.Add(Me.RibbonExitBottom)
        Me.RibbonApplicationMenu1.DropDownWidth = 370
        Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonMenuOpen)
        Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonSeparator6)
        Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonMenuDruck)
        Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonMenuSave)
        Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonMenuSaveAsFormat)
        Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonMenuSaveTexte)
        Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonSeparator7)
        Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonMenuExit)
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        Me.RibbonApplicationMenu1.Text = "Datei"
        Me.RibbonApplicationMenu1.Win7Look = True
        '
        'RibbonExitBottom
        '
        Me.RibbonExitBottom.LargeImage = CType(resources.GetObject("RibbonExitBottom.LargeImage"), System.Drawing.Image)
        Me.RibbonExitBottom.Name = "RibbonExitBottom"
        Me.RibbonExitBottom.SmallImage = CType(resources.GetObject("RibbonExitBottom.SmallImage"), System.Drawing.Image)
        Me.RibbonExitBottom.Text = "Beenden"
        '
        'RibbonMenuOpen
        '
        Me.RibbonMenuOpen.LargeImage = CType(resources.GetObject("RibbonMenuOpen.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuOpen.Name = "RibbonMenuOpen"
        Me.RibbonMenuOpen.Text = "Öffnen"
        '
        'RibbonSeparator6
        '
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        '
        'RibbonMenuDruck
        '
        Me.RibbonMenuDruck.Items.Add(Me.RibbonPrintMenuScratch)
        Me.RibbonMenuDruck.Items.Add(Me.RibbonPrintMenuFilled)
        Me.RibbonMenuDruck.Items.Add(Me.RibbonPrintMenuFilledForce)
        Me.RibbonMenuDruck.LargeImage = CType(resources.GetObject("RibbonMenuDruck.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuDruck.Name = "RibbonMenuDruck"
        Me.RibbonMenuDruck.SmallImage = CType(resources.GetObject("RibbonMenuDruck.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuDruck.Text = "Drucken"
        '
        'RibbonPrintMenuScratch
        '
        Me.RibbonPrintMenuScratch.LargeImage = CType(resources.GetObject("RibbonPrintMenuScratch.LargeImage"), System.Drawing.Image)
        Me.RibbonPrintMenuScratch.Name = "RibbonPrintMenuScratch"
        Me.RibbonPrintMenuScratch.Text = "Entwurf drucken"
        '
        'RibbonPrintMenuFilled
        '
        Me.RibbonPrintMenuFilled.Description = "mit gefüllten Datenfeldern"
        Me.RibbonPrintMenuFilled.LargeImage = CType(resources.GetObject("RibbonPrintMenuFilled.LargeImage"), System.Drawing.Image)
        Me.RibbonPrintMenuFilled.Name = "RibbonPrintMenuFilled"
        Me.RibbonPrintMenuFilled.Text = "Druck"
        '
        'RibbonPrintMenuFilledForce
        '
        Me.RibbonPrintMenuFilledForce.Description = "mit Adressauswahl"
        Me.RibbonPrintMenuFilledForce.LargeImage = CType(resources.GetObject("RibbonPrintMenuFilledForce.LargeImage"), System.Drawing.Image)
        Me.RibbonPrintMenuFilledForce.Name = "RibbonPrintMenuFilledForce"
        Me.RibbonPrintMenuFilledForce.Text = "Druck"
        '
        'RibbonMenuSave
        '
        Me.RibbonMenuSave.LargeImage = CType(resources.GetObject("RibbonMenuSave.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuSave.Name = "RibbonMenuSave"
        Me.RibbonMenuSave.Text = "Speichern"
        '
        'RibbonMenuSaveAsFormat
        '
        Me.RibbonMenuSaveAsFormat.LargeImage = CType(resources.GetObject("RibbonMenuSaveAsFormat.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuSaveAsFormat.Name = "RibbonMenuSaveAsFormat"
        Me.RibbonMenuSaveAsFormat.Text = "Speichern unter Format"
        '
        'RibbonMenuSaveTexte
        '
        Me.RibbonMenuSaveTexte.LargeImage = CType(resources.GetObject("RibbonMenuSaveTexte.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuSaveTexte.Name = "RibbonMenuSaveTexte"
        Me.RibbonMenuSaveTexte.SmallImage = CType(resources.GetObject("RibbonMenuSaveTexte.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuSaveTexte.Text = "Speichern unter"
        '
        'RibbonSeparator7
        '
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        '
        'RibbonMenuExit
        '
        Me.RibbonMenuExit.LargeImage = CType(resources.GetObject("RibbonMenuExit.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuExit.Name = "RibbonMenuExit"
        Me.RibbonMenuExit.SmallImage = CType(resources.GetObject("RibbonMenuExit.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuExit.Text = "Beenden"
        '
        'RibbonBottomToolBar1
        '
        Me.RibbonBottomToolBar1.Name = "RibbonBottomToolBar1"
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Items.Add(Me.rmnuRibbonMenuHelp)
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        '
        'rmnuRibbonMenuHelp
        '
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonButtonHelpContents)
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonSeparatorHelp1)
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonButtonSoftwareServiceHelp)
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonMenuQualeviaImInternet)
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonSeparatorHelp2)
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonButtonInfoTextEditor)
        Me.rmnuRibbonMenuHelp.Name = "rmnuRibbonMenuHelp"
        Me.rmnuRibbonMenuHelp.SmallImage = CType(resources.GetObject("rmnuRibbonMenuHelp.SmallImage"), System.Drawing.Image)
        '
        'RibbonButtonHelpContents
        '
        Me.RibbonButtonHelpContents.Name = "RibbonButtonHelpContents"
        Me.RibbonButtonHelpContents.ShortcutKeyDisplayString = "F1"
        Me.RibbonButtonHelpContents.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.RibbonButtonHelpContents.SmallImage = CType(resources.GetObject("RibbonButtonHelpContents.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonHelpContents.Text = "Hilfe ..."
        '
        'RibbonSeparatorHelp1
        '
        Me.RibbonSeparatorHelp1.Name = "RibbonSeparatorHelp1"
        '
        'RibbonButtonSoftwareServiceHelp
        '
        Me.RibbonButtonSoftwareServiceHelp.Name = "RibbonButtonSoftwareServiceHelp"
        Me.RibbonButtonSoftwareServiceHelp.Text = "Software Service ..."
        '
        'RibbonMenuQualeviaImInternet
        '
        Me.RibbonMenuQualeviaImInternet.Items.Add(Me.RibbonButtonProduktInformationHelp)
        Me.RibbonMenuQualeviaImInternet.Items.Add(Me.RibbonSeparator10)
        Me.RibbonMenuQualeviaImInternet.Items.Add(Me.RibbonButtonKontakteHelp)
        Me.RibbonMenuQualeviaImInternet.Items.Add(Me.RibbonButtonSchulungHelp)
        Me.RibbonMenuQualeviaImInternet.Items.Add(Me.RibbonButtonOnlineBestellungHelp)
        Me.RibbonMenuQualeviaImInternet.Items.Add(Me.RibbonSeparator11)
        Me.RibbonMenuQualeviaImInternet.Items.Add(Me.RibbonButtonQualeviaHomepageHelp)
        Me.RibbonMenuQualeviaImInternet.Name = "RibbonMenuQualeviaImInternet"
        Me.RibbonMenuQualeviaImInternet.Text = "Qualevia im Internet"
        '
        'RibbonButtonProduktInformationHelp
        '
        Me.RibbonButtonProduktInformationHelp.Name = "RibbonButtonProduktInformationHelp"
        Me.RibbonButtonProduktInformationHelp.Text = "Produkt Information ..."
        '
        'RibbonSeparator10
        '
        Me.RibbonSeparator10.Name = "RibbonSeparator10"
        '
        'RibbonButtonKontakteHelp
        '
        Me.RibbonButtonKontakteHelp.Name = "RibbonButtonKontakteHelp"
        Me.RibbonButtonKontakteHelp.Text = "Kontakte ..."
        '
        'RibbonButtonSchulungHelp
        '
        Me.RibbonButtonSchulungHelp.Name = "RibbonButtonSchulungHelp"
        Me.RibbonButtonSchulungHelp.Text = "Schulung ..."
        '
        'RibbonButtonOnlineBestellungHelp
        '
        Me.RibbonButtonOnlineBestellungHelp.Name = "RibbonButtonOnlineBestellungHelp"
        Me.RibbonButtonOnlineBestellungHelp.Text = "Online-Bestellung ..."
        '
        'RibbonSeparator11
        '
        Me.RibbonSeparator11.Name = "RibbonSeparator11"
        '
        'RibbonButtonQualeviaHomepageHelp
        '
        Me.RibbonButtonQualeviaHomepageHelp.Name = "RibbonButtonQualeviaHomepageHelp"
        Me.RibbonButtonQualeviaHomepageHelp.Text = "Qualevia Homepage ..."
        '
        'RibbonSeparatorHelp2
        '
        Me.RibbonSeparatorHelp2.Name = "RibbonSeparatorHelp2"
        '
        'RibbonButtonInfoTextEditor
        '
        Me.RibbonButtonInfoTextEditor.LargeImage = CType(resources.GetObject("RibbonButtonInfoTextEditor.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonInfoTextEditor.Name = "RibbonButtonInfoTextEditor"
        Me.RibbonButtonInfoTextEditor.SmallImage = CType(resources.GetObject("RibbonButtonInfoTextEditor.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonInfoTextEditor.Text = "Info zum TextEditor ..."
        '
        'RibbonQat1
        '
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonExit)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonMenuSave)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonMenuDruck)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonUndo)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonRedo)
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        'RibbonExit
        '
        Me.RibbonExit.LargeImage = CType(resources.GetObject("RibbonExit.LargeImage"), System.Drawing.Image)
        Me.RibbonExit.Name = "RibbonExit"
        Me.RibbonExit.SmallImage = CType(resources.GetObject("RibbonExit.SmallImage"), System.Drawing.Image)
        Me.RibbonExit.Text = "Beenden"
        '
        'RibbonUndo
        '
        Me.RibbonUndo.LargeImage = CType(resources.GetObject("RibbonUndo.LargeImage"), System.Drawing.Image)
        Me.RibbonUndo.Name = "RibbonUndo"
        Me.RibbonUndo.SmallImage = CType(resources.GetObject("RibbonUndo.SmallImage"), System.Drawing.Image)
        Me.RibbonUndo.Text = "Rückgängig"
        '
        'RibbonRedo
        '
        Me.RibbonRedo.LargeImage = CType(resources.GetObject("RibbonRedo.LargeImage"), System.Drawing.Image)
        Me.RibbonRedo.Name = "RibbonRedo"
        Me.RibbonRedo.SmallImage = CType(resources.GetObject("RibbonRedo.SmallImage"), System.Drawing.Image)
        Me.RibbonRedo.Text = "Wiederholen"
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Groups.Add(Me.RibbonGroupUebernehmen)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroupClipboard)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroupFont)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroupParagraph)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroupStyles)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroupEditing)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "Text Editor"
        '
        'RibbonGroupUebernehmen
        '
        Me.RibbonGroupUebernehmen.Items.Add(Me.RibbonButtonTakeExit)
        Me.RibbonGroupUebernehmen.Items.Add(Me.RibbonExit)
        Me.RibbonGroupUebernehmen.Name = "RibbonGroupUebernehmen"
        Me.RibbonGroupUebernehmen.Text = "Übernehmen"
        '
        'RibbonButtonTakeExit
        '
        Me.RibbonButtonTakeExit.Enabled = False
        Me.RibbonButtonTakeExit.LargeImage = CType(resources.GetObject("RibbonButtonTakeExit.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonTakeExit.Name = "RibbonButtonTakeExit"
        Me.RibbonButtonTakeExit.SmallImage = CType(resources.GetObject("RibbonButtonTakeExit.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonTakeExit.Text = "Übernehmen und beenden"
        '
        'RibbonGroupClipboard
        '
        Me.RibbonGroupClipboard.Items.Add(Me.RibbonPaste)
        Me.RibbonGroupClipboard.Items.Add(Me.RibbonCut)
        Me.RibbonGroupClipboard.Items.Add(Me.RibbonCopy)
        Me.RibbonGroupClipboard.Name = "RibbonGroupClipboard"
        Me.RibbonGroupClipboard.Text = "Zwischenablage"
        '
        'RibbonPaste
        '
        Me.RibbonPaste.Items.Add(Me.RibbonPasteNormal)
        Me.RibbonPaste.Items.Add(Me.RibbonPasteAsText)
        Me.RibbonPaste.LargeImage = CType(resources.GetObject("RibbonPaste.LargeImage"), System.Drawing.Image)
        Me.RibbonPaste.Name = "RibbonPaste"
        Me.RibbonPaste.Text = "Einfügen"
        '
        'RibbonPasteNormal
        '
        Me.RibbonPasteNormal.LargeImage = CType(resources.GetObject("RibbonPasteNormal.LargeImage"), System.Drawing.Image)
        Me.RibbonPasteNormal.Name = "RibbonPasteNormal"
        Me.RibbonPasteNormal.SmallImage = CType(resources.GetObject("RibbonPasteNormal.SmallImage"), System.Drawing.Image)
        Me.RibbonPasteNormal.Text = "Einfügen"
        '
        'RibbonPasteAsText
        '
        Me.RibbonPasteAsText.LargeImage = CType(resources.GetObject("RibbonPasteAsText.LargeImage"), System.Drawing.Image)
        Me.RibbonPasteAsText.Name = "RibbonPasteAsText"
        Me.RibbonPasteAsText.SmallImage = CType(resources.GetObject("RibbonPasteAsText.SmallImage"), System.Drawing.Image)
        Me.RibbonPasteAsText.Text = "Einfügen als Text"
        '
        'RibbonCut
        '
        Me.RibbonCut.Name = "RibbonCut"
        Me.RibbonCut.SmallImage = CType(resources.GetObject("RibbonCut.SmallImage"), System.Drawing.Image)
        Me.RibbonCut.Text = "Ausschneiden"
        Me.RibbonCut.ToolTip = "Ausschneiden (Ctrl-X)"
        '
        'RibbonCopy
        '
        Me.RibbonCopy.Name = "RibbonCopy"
        Me.RibbonCopy.SmallImage = CType(resources.GetObject("RibbonCopy.SmallImage"), System.Drawing.Image)
        Me.RibbonCopy.Text = "Kopieren"
        Me.RibbonCopy.ToolTip = "Kopieren (Ctrl-C)"
        '
        'RibbonGroupFont
        '
        Me.RibbonGroupFont.HasLauncherButton = True
        Me.RibbonGroupFont.Items.Add(Me.RibbonToolBar1)
        Me.RibbonGroupFont.Items.Add(Me.RibbonToolBar2)
        Me.RibbonGroupFont.Name = "RibbonGroupFont"
        Me.RibbonGroupFont.Text = "Schrift"
        '
        'RibbonToolBar1
        '
        Me.RibbonToolBar1.Items.Add(Me.RibbonFontFace)
        Me.RibbonToolBar1.Items.Add(Me.RibbonFontSize)
        Me.RibbonToolBar1.Items.Add(Me.RibbonSeparator1)
        Me.RibbonToolBar1.Items.Add(Me.RibbonIncreaseFontSize)
        Me.RibbonToolBar1.Items.Add(Me.RibbonDecreaseFontSize)
        Me.RibbonToolBar1.Items.Add(Me.RibbonSeparator2)
        Me.RibbonToolBar1.Items.Add(Me.RibbonClearFormatting)
        Me.RibbonToolBar1.Name = "RibbonToolBar1"
        '
        'RibbonFontFace
        '
        Me.RibbonFontFace.Name = "RibbonFontFace"
        '
        'RibbonFontSize
        '
        Me.RibbonFontSize.Items.Add(Me.RibbonButton256)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton257)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton258)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton259)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton260)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton261)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton262)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton263)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton264)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton265)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton266)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton267)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton268)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton269)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton270)
        Me.RibbonFontSize.Items.Add(Me.RibbonButton271)
        Me.RibbonFontSize.Name = "RibbonFontSize"
        Me.RibbonFontSize.TextAreaWidth = 30
        Me.RibbonFontSize.ToolTip = "<b>Schriftgrad (Ctrl+Shift +P)</b><br/><div style='margin-left:12'>Den Schriftgr" &
    "ad ändern.</div>"
        '
        'RibbonButton256
        '
        Me.RibbonButton256.Name = "RibbonButton256"
        Me.RibbonButton256.Text = "8"
        '
        'RibbonButton257
        '
        Me.RibbonButton257.Name = "RibbonButton257"
        Me.RibbonButton257.Text = "9"
        '
        'RibbonButton258
        '
        Me.RibbonButton258.Name = "RibbonButton258"
        Me.RibbonButton258.Text = "10"
        '
        'RibbonButton259
        '
        Me.RibbonButton259.Name = "RibbonButton259"
        Me.RibbonButton259.Text = "11"
        '
        'RibbonButton260
        '
        Me.RibbonButton260.Name = "RibbonButton260"
        Me.RibbonButton260.Text = "12"
        '
        'RibbonButton261
        '
        Me.RibbonButton261.Name = "RibbonButton261"
        Me.RibbonButton261.Text = "14"
        '
        'RibbonButton262
        '
        Me.RibbonButton262.Name = "RibbonButton262"
        Me.RibbonButton262.Text = "16"
        '
        'RibbonButton263
        '
        Me.RibbonButton263.Name = "RibbonButton263"
        Me.RibbonButton263.Text = "18"
        '
        'RibbonButton264
        '
        Me.RibbonButton264.Name = "RibbonButton264"
        Me.RibbonButton264.Text = "20"
        '
        'RibbonButton265
        '
        Me.RibbonButton265.Name = "RibbonButton265"
        Me.RibbonButton265.Text = "22"
        '
        'RibbonButton266
        '
        Me.RibbonButton266.Name = "RibbonButton266"
        Me.RibbonButton266.Text = "24"
        '
        'RibbonButton267
        '
        Me.RibbonButton267.Name = "RibbonButton267"
        Me.RibbonButton267.Text = "26"
        '
        'RibbonButton268
        '
        Me.RibbonButton268.Name = "RibbonButton268"
        Me.RibbonButton268.Text = "28"
        '
        'RibbonButton269
        '
        Me.RibbonButton269.Name = "RibbonButton269"
        Me.RibbonButton269.Text = "36"
        '
        'RibbonButton270
        '
        Me.RibbonButton270.Name = "RibbonButton270"
        Me.RibbonButton270.Text = "48"
        '
        'RibbonButton271
        '
        Me.RibbonButton271.Name = "RibbonButton271"
        Me.RibbonButton271.Text = "72"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'RibbonIncreaseFontSize
        '
        Me.RibbonIncreaseFontSize.Name = "RibbonIncreaseFontSize"
        Me.RibbonIncreaseFontSize.SmallImage = CType(resources.GetObject("RibbonIncreaseFontSize.SmallImage"), System.Drawing.Image)
        Me.RibbonIncreaseFontSize.ToolTip = "<b>Schriftart vergrößern</b><br/><div style='margin-left:12'>Den Schriftgrad ver" &
    "größern.</div>"
        '
        'RibbonDecreaseFontSize
        '
        Me.RibbonDecreaseFontSize.Name = "RibbonDecreaseFontSize"
        Me.RibbonDecreaseFontSize.SmallImage = CType(resources.GetObject("RibbonDecreaseFontSize.SmallImage"), System.Drawing.Image)
        Me.RibbonDecreaseFontSize.ToolTip = "<b>Schriftart verkleinern</b><br/><div style='margin-left:12'>Den Schriftgrad ve" &
    "rkleinern.</div>"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'RibbonClearFormatting
        '
        Me.RibbonClearFormatting.Items.Add(Me.RibbonClearFormattingTables)
        Me.RibbonClearFormatting.Name = "RibbonClearFormatting"
        Me.RibbonClearFormatting.SmallImage = CType(resources.GetObject("RibbonClearFormatting.SmallImage"), System.Drawing.Image)
        Me.RibbonClearFormatting.ToolTip = "<b>Formatierung löschen</b><br/><div style='margin-left:12'>Die gesamte Formatier" &
    "ung der Auswahl löschen, sodass nur der Text übrigbleibt.</div>"
        '
        'RibbonClearFormattingTables
        '
        Me.RibbonClearFormattingTables.Name = "RibbonClearFormattingTables"
        Me.RibbonClearFormattingTables.SmallImage = CType(resources.GetObject("RibbonClearFormattingTables.SmallImage"), System.Drawing.Image)
        Me.RibbonClearFormattingTables.Text = "Alle Formatierungen löschen (inkl. Tabellen etc.)"
        '
        'RibbonToolBar2
        '
        Me.RibbonToolBar2.Items.Add(Me.RibbonBold)
        Me.RibbonToolBar2.Items.Add(Me.RibbonItalic)
        Me.RibbonToolBar2.Items.Add(Me.RibbonUnderline)
        Me.RibbonToolBar2.Items.Add(Me.RibbonStrikethrough)
        Me.RibbonToolBar2.Items.Add(Me.RibbonSubscript)
        Me.RibbonToolBar2.Items.Add(Me.RibbonSuperscript)
        Me.RibbonToolBar2.Items.Add(Me.ChangeCase)
        Me.RibbonToolBar2.Items.Add(Me.RibbonSeparator3)
        Me.RibbonToolBar2.Items.Add(Me.RibbonHighlightColor)
        Me.RibbonToolBar2.Items.Add(Me.RibbonFontColor)
        Me.RibbonToolBar2.Name = "RibbonToolBar2"
        '
        'RibbonBold
        '
        Me.RibbonBold.Name = "RibbonBold"
        Me.RibbonBold.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.RibbonBold.SmallImage = CType(resources.GetObject("RibbonBold.SmallImage"), System.Drawing.Image)
        Me.RibbonBold.ToolTip = "<b>Fett (Ctrl + B)</b><br/><div style='margin-left:12'>Den markierten Text fett fo" &
    "rmatieren.</div>"
        '
        'RibbonItalic
        '
        Me.RibbonItalic.Name = "RibbonItalic"
        Me.RibbonItalic.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.RibbonItalic.SmallImage = CType(resources.GetObject("RibbonItalic.SmallImage"), System.Drawing.Image)
        Me.RibbonItalic.ToolTip = "<b>Italic (Ctrl + I)</b><br/><div style='margin-left:12'>Den markierten Text kursi" &
    "v formatieren.</div>"
        '
        'RibbonUnderline
        '
        Me.RibbonUnderline.Name = "RibbonUnderline"
        Me.RibbonUnderline.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.RibbonUnderline.SmallImage = CType(resources.GetObject("RibbonUnderline.SmallImage"), System.Drawing.Image)
        Me.RibbonUnderline.ToolTip = "<b>Unterstreichen (Ctrl + U)</b><br/><div style='margin-left:12'>Den markierten T" &
    "ext unterstreichen.</div>"
        '
        'RibbonStrikethrough
        '
        Me.RibbonStrikethrough.Name = "RibbonStrikethrough"
        Me.RibbonStrikethrough.SmallImage = CType(resources.GetObject("RibbonStrikethrough.SmallImage"), System.Drawing.Image)
        Me.RibbonStrikethrough.ToolTip = "<b>Durchgestrichen</b><br/><div style='margin-left:12'>Eine Linie mitten durch d" &
    "en markierten Text ziehen.</div>"
        '
        'RibbonSubscript
        '
        Me.RibbonSubscript.Name = "RibbonSubscript"
        Me.RibbonSubscript.SmallImage = CType(resources.GetObject("RibbonSubscript.SmallImage"), System.Drawing.Image)
        Me.RibbonSubscript.ToolTip = "<b>Tiefgestellt (Ctrl + =)</b><br/><div style='margin-left:12'>Kleine Buchstaben" &
    " unterhalb der Textbasislinie erstellen.</div>"
        '
        'RibbonSuperscript
        '
        Me.RibbonSuperscript.Name = "RibbonSuperscript"
        Me.RibbonSuperscript.SmallImage = CType(resources.GetObject("RibbonSuperscript.SmallImage"), System.Drawing.Image)
        Me.RibbonSuperscript.ToolTip = "<b>Hochgestellt (Ctrl + Shift + +)</b><br/><div style='margin-left:12'>Kleine Bu" &
    "chstaben über der Textzeile erstellen.</div>"
        '
        'ChangeCase
        '
        Me.ChangeCase.Items.Add(Me.RibbonSenctenceCase)
        Me.ChangeCase.Items.Add(Me.RibbonLowerCase)
        Me.ChangeCase.Items.Add(Me.RibbonUpperCase)
        Me.ChangeCase.Items.Add(Me.RibbonCapitalizeCase)
        Me.ChangeCase.Items.Add(Me.RibbonToggleCase)
        Me.ChangeCase.Name = "ChangeCase"
        Me.ChangeCase.SmallImage = CType(resources.GetObject("ChangeCase.SmallImage"), System.Drawing.Image)
        Me.ChangeCase.ToolTip = "<b>Groß-/Kleinschreibung</b><br/><div style='margin-left:12'>Den gesamten markier" &
    "ten Text in GROSSBUCHSTABEN, Kleinbuchstaben oder sonstige gängige Großschreibun" &
    "gen ändern.</div>"
        '
        'RibbonSenctenceCase
        '
        Me.RibbonSenctenceCase.Name = "RibbonSenctenceCase"
        Me.RibbonSenctenceCase.Text = "Ersten Buchstaben im Satz großschreiben."
        '
        'RibbonLowerCase
        '
        Me.RibbonLowerCase.Name = "RibbonLowerCase"
        Me.RibbonLowerCase.Text = "kleinbuchstaben"
        '
        'RibbonUpperCase
        '
        Me.RibbonUpperCase.Name = "RibbonUpperCase"
        Me.RibbonUpperCase.Text = "GROSSBUCHSTABEN"
        '
        'RibbonCapitalizeCase
        '
        Me.RibbonCapitalizeCase.Name = "RibbonCapitalizeCase"
        Me.RibbonCapitalizeCase.Text = "Ersten Buchstaben Im Wort Großschreiben"
        '
        'RibbonToggleCase
        '
        Me.RibbonToggleCase.Name = "RibbonToggleCase"
        Me.RibbonToggleCase.Text = "gROSS-/kLEINSCHREIBUNG umkehren"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'RibbonHighlightColor
        '
        Me.RibbonHighlightColor.Color = System.Drawing.Color.Yellow
        Me.RibbonHighlightColor.Name = "RibbonHighlightColor"
        Me.RibbonHighlightColor.SmallImage = CType(resources.GetObject("RibbonHighlightColor.SmallImage"), System.Drawing.Image)
        Me.RibbonHighlightColor.ToolTip = "<b>Texthervorhebungsfarbe</b><br/><div style='margin-left:12'>Text so darstellen," &
    " als sei er mit einem Textmarker markiert worden.</div>"
        '
        'RibbonFontColor
        '
        Me.RibbonFontColor.Color = System.Drawing.Color.Red
        Me.RibbonFontColor.Name = "RibbonFontColor"
        Me.RibbonFontColor.SmallImage = CType(resources.GetObject("RibbonFontColor.SmallImage"), System.Drawing.Image)
        Me.RibbonFontColor.ToolTip = "<b>Schriftfarbe</b><br/><div style='margin-left:12'>Die Textfarbe ändern.</div>"
        '
        'RibbonGroupParagraph
        '
        Me.RibbonGroupParagraph.HasLauncherButton = True
        Me.RibbonGroupParagraph.Items.Add(Me.RibbonToolBar3)
        Me.RibbonGroupParagraph.Items.Add(Me.RibbonToolBar4)
        Me.RibbonGroupParagraph.Name = "RibbonGroupParagraph"
        Me.RibbonGroupParagraph.Text = "Absatz"
        '
        'RibbonToolBar3
        '
        Me.RibbonToolBar3.Items.Add(Me.RibbonToggleGroup1)
        Me.RibbonToolBar3.Items.Add(Me.RibbonSeparator4)
        Me.RibbonToolBar3.Items.Add(Me.RibbonDecreaseIndent)
        Me.RibbonToolBar3.Items.Add(Me.RibbonIncreaseIndent)
        Me.RibbonToolBar3.Items.Add(Me.RibbonSeparator5)
        Me.RibbonToolBar3.Items.Add(Me.RibbonTabPositions)
        Me.RibbonToolBar3.Items.Add(Me.RibbonControlCharacters)
        Me.RibbonToolBar3.Name = "RibbonToolBar3"
        '
        'RibbonToggleGroup1
        '
        Me.RibbonToggleGroup1.Items.Add(Me.RibbonBullets)
        Me.RibbonToggleGroup1.Items.Add(Me.RibbonNumbering)
        Me.RibbonToggleGroup1.Items.Add(Me.RibbonOutlineNumbering)
        Me.RibbonToggleGroup1.Name = "RibbonToggleGroup1"
        '
        'RibbonBullets
        '
        Me.RibbonBullets.Name = "RibbonBullets"
        Me.RibbonBullets.SmallImage = CType(resources.GetObject("RibbonBullets.SmallImage"), System.Drawing.Image)
        Me.RibbonBullets.ToolTip = "<b>Aufzählungszeichen</b><br/><div style='margin-left:12'>Eine Aufzählung starten" &
    ".</div>"
        '
        'RibbonNumbering
        '
        Me.RibbonNumbering.Name = "RibbonNumbering"
        Me.RibbonNumbering.SmallImage = CType(resources.GetObject("RibbonNumbering.SmallImage"), System.Drawing.Image)
        Me.RibbonNumbering.ToolTip = "<b>Nummerierung</b><br/><div style='margin-left:12'>Eine nummerierte Liste starte" &
    "n.</div>"
        '
        'RibbonOutlineNumbering
        '
        Me.RibbonOutlineNumbering.Name = "RibbonOutlineNumbering"
        Me.RibbonOutlineNumbering.SmallImage = CType(resources.GetObject("RibbonOutlineNumbering.SmallImage"), System.Drawing.Image)
        Me.RibbonOutlineNumbering.ToolTip = "<b>Liste mit mehreren Ebenen</b><br/><div style='margin-left:12'>Eine Liste mit m" &
    "ehreren Ebenen starten.</div>"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'RibbonDecreaseIndent
        '
        Me.RibbonDecreaseIndent.Name = "RibbonDecreaseIndent"
        Me.RibbonDecreaseIndent.SmallImage = CType(resources.GetObject("RibbonDecreaseIndent.SmallImage"), System.Drawing.Image)
        Me.RibbonDecreaseIndent.ToolTip = "<b>Einzug verkleinern</b><br/><div style='margin-left:12'>Die Einzugsebene des Ab" &
    "satzes verkleinern.</div>"
        '
        'RibbonIncreaseIndent
        '
        Me.RibbonIncreaseIndent.Name = "RibbonIncreaseIndent"
        Me.RibbonIncreaseIndent.SmallImage = CType(resources.GetObject("RibbonIncreaseIndent.SmallImage"), System.Drawing.Image)
        Me.RibbonIncreaseIndent.ToolTip = "<b>Einzug vergrößern</b><br/><div style='margin-left:12'>Die Einzugsebene des Abs" &
    "atzes vergrößern.</div>"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'RibbonTabPositions
        '
        Me.RibbonTabPositions.Name = "RibbonTabPositions"
        Me.RibbonTabPositions.SmallImage = CType(resources.GetObject("RibbonTabPositions.SmallImage"), System.Drawing.Image)
        Me.RibbonTabPositions.ToolTip = "<b>Tabulatoren festlegen</b><br/><div style='margin-left:12'>Legt die Tabulatoren" &
    " fest.</div>"
        '
        'RibbonControlCharacters
        '
        Me.RibbonControlCharacters.Name = "RibbonControlCharacters"
        Me.RibbonControlCharacters.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) Or System.Windows.Forms.Keys.Oemplus), System.Windows.Forms.Keys)
        Me.RibbonControlCharacters.SmallImage = CType(resources.GetObject("RibbonControlCharacters.SmallImage"), System.Drawing.Image)
        Me.RibbonControlCharacters.ToolTip = "<b>Formatierungssymbole anzeigen</b><br/><div style='margin-left:12'>Absatzmarken" &
    " und sonstige Formatierungssymbole anzeigen.</div>"
        '
        'RibbonToolBar4
        '
        Me.RibbonToolBar4.Items.Add(Me.RibbonToggleGroup2)
        Me.RibbonToolBar4.Items.Add(Me.RibbonLineSpacing)
        Me.RibbonToolBar4.Items.Add(Me.RibbonSeparator12)
        Me.RibbonToolBar4.Items.Add(Me.RibbonZeilenendeDelete)
        Me.RibbonToolBar4.Name = "RibbonToolBar4"
        '
        'RibbonToggleGroup2
        '
        Me.RibbonToggleGroup2.Items.Add(Me.RibbonAlignLeft)
        Me.RibbonToggleGroup2.Items.Add(Me.RibbonAlignCenter)
        Me.RibbonToggleGroup2.Items.Add(Me.RibbonAlignRight)
        Me.RibbonToggleGroup2.Items.Add(Me.RibbonAlignJustify)
        Me.RibbonToggleGroup2.Name = "RibbonToggleGroup2"
        '
        'RibbonAlignLeft
        '
        Me.RibbonAlignLeft.Name = "RibbonAlignLeft"
        Me.RibbonAlignLeft.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.RibbonAlignLeft.SmallImage = CType(resources.GetObject("RibbonAlignLeft.SmallImage"), System.Drawing.Image)
        Me.RibbonAlignLeft.ToolTip = "<b>Text linksbündig ausrichten (Ctrl + L)</b><br/><div style='margin-left:12'>Den" &
    " Text links ausrichten.</div>"
        '
        'RibbonAlignCenter
        '
        Me.RibbonAlignCenter.Name = "RibbonAlignCenter"
        Me.RibbonAlignCenter.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.RibbonAlignCenter.SmallImage = CType(resources.GetObject("RibbonAlignCenter.SmallImage"), System.Drawing.Image)
        Me.RibbonAlignCenter.ToolTip = "<b>Zentrieren (Ctrl + E)</b><br/><div style='margin-left:12'>Den Text zentrieren.<" &
    "/div>"
        '
        'RibbonAlignRight
        '
        Me.RibbonAlignRight.Name = "RibbonAlignRight"
        Me.RibbonAlignRight.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.RibbonAlignRight.SmallImage = CType(resources.GetObject("RibbonAlignRight.SmallImage"), System.Drawing.Image)
        Me.RibbonAlignRight.ToolTip = "<b>Text rechtsbündig ausrichten (Ctrl + R)</b><br/><div style='margin-left:12'>De" &
    "n Text rechts ausrichten.</div>"
        '
        'RibbonAlignJustify
        '
        Me.RibbonAlignJustify.Name = "RibbonAlignJustify"
        Me.RibbonAlignJustify.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.J), System.Windows.Forms.Keys)
        Me.RibbonAlignJustify.SmallImage = CType(resources.GetObject("RibbonAlignJustify.SmallImage"), System.Drawing.Image)
        Me.RibbonAlignJustify.ToolTip = "<b>Blocksatz (Ctrl + J)</b><br/><div style='margin-left:12'>Text am linken und re" &
    "chten Rand ausrichten.</div>"
        '
        'RibbonLineSpacing
        '
        Me.RibbonLineSpacing.Items.Add(Me.RibbonLinespacing100)
        Me.RibbonLineSpacing.Items.Add(Me.RibbonLinespacing115)
        Me.RibbonLineSpacing.Items.Add(Me.RibbonLinespacing150)
        Me.RibbonLineSpacing.Items.Add(Me.RibbonLinespacing200)
        Me.RibbonLineSpacing.Items.Add(Me.RibbonLinespacing250)
        Me.RibbonLineSpacing.Items.Add(Me.RibbonLinespacing300)
        Me.RibbonLineSpacing.Name = "RibbonLineSpacing"
        Me.RibbonLineSpacing.SmallImage = CType(resources.GetObject("RibbonLineSpacing.SmallImage"), System.Drawing.Image)
        Me.RibbonLineSpacing.ToolTip = "<b>Zeilenabstand</b><br/><div style='margin-left:12'>Den Abstand zwischen den Text" &
    "zeilen ändern.</div>"
        '
        'RibbonLinespacing100
        '
        Me.RibbonLinespacing100.Name = "RibbonLinespacing100"
        Me.RibbonLinespacing100.Text = "1.0"
        '
        'RibbonLinespacing115
        '
        Me.RibbonLinespacing115.Name = "RibbonLinespacing115"
        Me.RibbonLinespacing115.Text = "1.15"
        '
        'RibbonLinespacing150
        '
        Me.RibbonLinespacing150.Name = "RibbonLinespacing150"
        Me.RibbonLinespacing150.Text = "1.5"
        '
        'RibbonLinespacing200
        '
        Me.RibbonLinespacing200.Name = "RibbonLinespacing200"
        Me.RibbonLinespacing200.Text = "2.0"
        '
        'RibbonLinespacing250
        '
        Me.RibbonLinespacing250.Name = "RibbonLinespacing250"
        Me.RibbonLinespacing250.Text = "2.5"
        '
        'RibbonLinespacing300
        '
        Me.RibbonLinespacing300.Name = "RibbonLinespacing300"
        Me.RibbonLinespacing300.Text = "3.0"
        '
        'RibbonSeparator12
        '
        Me.RibbonSeparator12.Name = "RibbonSeparator12"
        '
        'RibbonZeilenendeDelete
        '
        Me.RibbonZeilenendeDelete.Name = "RibbonZeilenendeDelete"
        Me.RibbonZeilenendeDelete.SmallImage = CType(resources.GetObject("RibbonZeilenendeDelete.SmallImage"), System.Drawing.Image)
        Me.RibbonZeilenendeDelete.Tag = ""
        Me.RibbonZeilenendeDelete.ToolTip = "<b>Zeilenende Formatierung löschen</b><br/><div style='margin-left:12'>Löscht die" &
    " Zeilenumbrüche aus dem Text.</div>"
        '
        'RibbonGroupStyles
        '
        Me.RibbonGroupStyles.HasLauncherButton = True
        Me.RibbonGroupStyles.Image = CType(resources.GetObject("RibbonGroupStyles.Image"), System.Drawing.Image)
        Me.RibbonGroupStyles.Items.Add(Me.RibbonStyles)
        Me.RibbonGroupStyles.Items.Add(Me.RibbonGalleryStyles)
        Me.RibbonGroupStyles.Name = "RibbonGroupStyles"
        Me.RibbonGroupStyles.Text = "Formatvorlagen"
        '
        'RibbonStyles
        '
        Me.RibbonStyles.Items.Add(Me.RibbonSeparatorStyles)
        Me.RibbonStyles.Items.Add(Me.RibbonChangeStyles)
        Me.RibbonStyles.LargeImage = CType(resources.GetObject("RibbonStyles.LargeImage"), System.Drawing.Image)
        Me.RibbonStyles.Name = "RibbonStyles"
        Me.RibbonStyles.SmallImage = CType(resources.GetObject("RibbonStyles.SmallImage"), System.Drawing.Image)
        Me.RibbonStyles.Text = "Format- vorlagen"
        Me.RibbonStyles.Visible = False
        '
        'RibbonSeparatorStyles
        '
        Me.RibbonSeparatorStyles.Name = "RibbonSeparatorStyles"
        '
        'RibbonChangeStyles
        '
        Me.RibbonChangeStyles.Name = "RibbonChangeStyles"
        Me.RibbonChangeStyles.SmallImage = CType(resources.GetObject("RibbonChangeStyles.SmallImage"), System.Drawing.Image)
        Me.RibbonChangeStyles.Text = "Formatvorlagen ändern"
        '
        'RibbonGalleryStyles
        '
        Me.RibbonGalleryStyles.MenuItems.Add(Me.RibbonGalleryChangeStyles)
        Me.RibbonGalleryStyles.Name = "RibbonGalleryStyles"
        Me.RibbonGalleryStyles.SmallImage = CType(resources.GetObject("RibbonGalleryStyles.SmallImage"), System.Drawing.Image)
        Me.RibbonGalleryStyles.Text = "Gallery"
        '
        'RibbonGalleryChangeStyles
        '
        Me.RibbonGalleryChangeStyles.Name = "RibbonGalleryChangeStyles"
        Me.RibbonGalleryChangeStyles.SmallImage = CType(resources.GetObject("RibbonGalleryChangeStyles.SmallImage"), System.Drawing.Image)
        Me.RibbonGalleryChangeStyles.Text = "Formatvorlagen ändern"
        '
        'RibbonGroupEditing
        '
        Me.RibbonGroupEditing.Items.Add(Me.RibbonSeparator8)
        Me.RibbonGroupEditing.Items.Add(Me.RibbonFind)
        Me.RibbonGroupEditing.Items.Add(Me.RibbonReplace)
        Me.RibbonGroupEditing.Items.Add(Me.RibbonSelectAll)
        Me.RibbonGroupEditing.Items.Add(Me.RibbonRedo)
        Me.RibbonGroupEditing.Items.Add(Me.RibbonUndo)
        Me.RibbonGroupEditing.Items.Add(Me.RibbonDummy1)
        Me.RibbonGroupEditing.Items.Add(Me.RibbonSeparator9)
        Me.RibbonGroupEditing.Items.Add(Me.RibbonToolBar5)
        Me.RibbonGroupEditing.Items.Add(Me.RibbonNextInputField)
        Me.RibbonGroupEditing.Name = "RibbonGroupEditing"
        Me.RibbonGroupEditing.Text = "Bearbeiten"
        '
        'RibbonSeparator8
        '
        Me.RibbonSeparator8.Name = "RibbonSeparator8"
        Me.RibbonSeparator8.Visible = False
        '
        'RibbonFind
        '
        Me.RibbonFind.Name = "RibbonFind"
        Me.RibbonFind.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.RibbonFind.SmallImage = CType(resources.GetObject("RibbonFind.SmallImage"), System.Drawing.Image)
        Me.RibbonFind.Text = "Suchen"
        Me.RibbonFind.ToolTip = "<b>Suchen (F3)</b><br/><div style='margin-left:12'>Nach Text im Dokument suchen.</" &
    "div>"
        '
        'RibbonReplace
        '
        Me.RibbonReplace.Name = "RibbonReplace"
        Me.RibbonReplace.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.RibbonReplace.SmallImage = CType(resources.GetObject("RibbonReplace.SmallImage"), System.Drawing.Image)
        Me.RibbonReplace.Text = "Ersetzen"
        Me.RibbonReplace.ToolTip = "<b>Ersetzen (Ctrl + H)</b><br/><div style='margin-left:12'>Text ersetzen.</div>"
        '
        'RibbonSelectAll
        '
        Me.RibbonSelectAll.Name = "RibbonSelectAll"
        Me.RibbonSelectAll.SmallImage = CType(resources.GetObject("RibbonSelectAll.SmallImage"), System.Drawing.Image)
        Me.RibbonSelectAll.Text = "Alles markieren"
        '
        'RibbonDummy1
        '
        Me.RibbonDummy1.Enabled = False
        Me.RibbonDummy1.Name = "RibbonDummy1"
        '
        'RibbonSeparator9
        '
        Me.RibbonSeparator9.Name = "RibbonSeparator9"
        '
        'RibbonToolBar5
        '
        Me.RibbonToolBar5.Name = "RibbonToolBar5"
        '
        'RibbonNextInputField
        '
        Me.RibbonNextInputField.LargeImage = CType(resources.GetObject("RibbonNextInputField.LargeImage"), System.Drawing.Image)
        Me.RibbonNextInputField.Name = "RibbonNextInputField"
        Me.RibbonNextInputField.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.RibbonNextInputField.SmallImage = CType(resources.GetObject("RibbonNextInputField.SmallImage"), System.Drawing.Image)
        Me.RibbonNextInputField.Text = "Gehe zu Einfügefeld"
        Me.RibbonNextInputField.ToolTip = "Zum nächsten Einfügefeld wechseln. (Ctrl+G)"
        '
        'RibbonTab2
        '
        Me.RibbonTab2.Groups.Add(Me.RibbonGroupPage)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup3)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup5)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup7)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroupFelder)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroupSymbol)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroupHeader)
        Me.RibbonTab2.Name = "RibbonTab2"
        Me.RibbonTab2.Text = "Einfügen"
        '
        'RibbonGroupPage
        '
        Me.RibbonGroupPage.Items.Add(Me.RibbonInsertPage)
        Me.RibbonGroupPage.Items.Add(Me.RibbonInsertPageBreak)
        Me.RibbonGroupPage.Name = "RibbonGroupPage"
        Me.RibbonGroupPage.Text = "Seiten"
        '
        'RibbonInsertPage
        '
        Me.RibbonInsertPage.LargeImage = CType(resources.GetObject("RibbonInsertPage.LargeImage"), System.Drawing.Image)
        Me.RibbonInsertPage.Name = "RibbonInsertPage"
        Me.RibbonInsertPage.SmallImage = CType(resources.GetObject("RibbonInsertPage.SmallImage"), System.Drawing.Image)
        Me.RibbonInsertPage.Text = "Leere Seite"
        '
        'RibbonInsertPageBreak
        '
        Me.RibbonInsertPageBreak.LargeImage = CType(resources.GetObject("RibbonInsertPageBreak.LargeImage"), System.Drawing.Image)
        Me.RibbonInsertPageBreak.Name = "RibbonInsertPageBreak"
        Me.RibbonInsertPageBreak.SmallImage = CType(resources.GetObject("RibbonInsertPageBreak.SmallImage"), System.Drawing.Image)
        Me.RibbonInsertPageBreak.Text = "Seiten- Umbruch"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Items.Add(Me.RibbonImage)
        Me.RibbonGroup3.Items.Add(Me.RibbonFormularKopf)
        Me.RibbonGroup3.Items.Add(Me.RibbonFormularFuss)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "Illustrationen"
        '
        'RibbonImage
        '
        Me.RibbonImage.LargeImage = CType(resources.GetObject("RibbonImage.LargeImage"), System.Drawing.Image)
        Me.RibbonImage.Name = "RibbonImage"
        Me.RibbonImage.SmallImage = CType(resources.GetObject("RibbonImage.SmallImage"), System.Drawing.Image)
        Me.RibbonImage.Text = "Grafik"
        '
        'RibbonFormularKopf
        '
        Me.RibbonFormularKopf.Name = "RibbonFormularKopf"
        Me.RibbonFormularKopf.SmallImage = CType(resources.GetObject("RibbonFormularKopf.SmallImage"), System.Drawing.Image)
        Me.RibbonFormularKopf.Text = "Formularkopf"
        '
        'RibbonFormularFuss
        '
        Me.RibbonFormularFuss.Name = "RibbonFormularFuss"
        Me.RibbonFormularFuss.SmallImage = CType(resources.GetObject("RibbonFormularFuss.SmallImage"), System.Drawing.Image)
        Me.RibbonFormularFuss.Text = "Formularfuß"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Items.Add(Me.RibbonTable)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Text = "Tabellen"
        '
        'RibbonTable
        '
        Me.RibbonTable.LargeImage = CType(resources.GetObject("RibbonTable.LargeImage"), System.Drawing.Image)
        Me.RibbonTable.Name = "RibbonTable"
        Me.RibbonTable.SmallImage = CType(resources.GetObject("RibbonTable.SmallImage"), System.Drawing.Image)
        Me.RibbonTable.Text = "Tabelle"
        '
        'RibbonGroup7
        '
        Me.RibbonGroup7.Items.Add(Me.RibbonTextBausteine)
        Me.RibbonGroup7.Items.Add(Me.RibbonDatum)
        Me.RibbonGroup7.Items.Add(Me.RibbonAddress)
        Me.RibbonGroup7.Name = "RibbonGroup7"
        Me.RibbonGroup7.Text = "Text"
        '
        'RibbonTextBausteine
        '
        Me.RibbonTextBausteine.LargeImage = CType(resources.GetObject("RibbonTextBausteine.LargeImage"), System.Drawing.Image)
        Me.RibbonTextBausteine.Name = "RibbonTextBausteine"
        Me.RibbonTextBausteine.Text = "Textbaustein"
        '
        'RibbonDatum
        '
        Me.RibbonDatum.Name = "RibbonDatum"
        Me.RibbonDatum.SmallImage = CType(resources.GetObject("RibbonDatum.SmallImage"), System.Drawing.Image)
        Me.RibbonDatum.Text = "Datum"
        '
        'RibbonAddress
        '
        Me.RibbonAddress.Name = "RibbonAddress"
        Me.RibbonAddress.SmallImage = CType(resources.GetObject("RibbonAddress.SmallImage"), System.Drawing.Image)
        Me.RibbonAddress.Text = "Adresse"
        '
        'RibbonGroupFelder
        '
        Me.RibbonGroupFelder.Items.Add(Me.RibbonInsertFeld)
        Me.RibbonGroupFelder.Items.Add(Me.RibbonInsertBieterFeld)
        Me.RibbonGroupFelder.Items.Add(Me.RibbonInsertDatenFeld)
        Me.RibbonGroupFelder.Items.Add(Me.RibbonInsertDatum)
        Me.RibbonGroupFelder.Items.Add(Me.RibbonInsertAdresse)
        Me.RibbonGroupFelder.Name = "RibbonGroupFelder"
        Me.RibbonGroupFelder.Text = "Felder"
        '
        'RibbonInsertFeld
        '
        Me.RibbonInsertFeld.Name = "RibbonInsertFeld"
        Me.RibbonInsertFeld.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.RibbonInsertFeld.SmallImage = CType(resources.GetObject("RibbonInsertFeld.SmallImage"), System.Drawing.Image)
        Me.RibbonInsertFeld.Text = "Einfügefeld"
        '
        'RibbonInsertBieterFeld
        '
        Me.RibbonInsertBieterFeld.Name = "RibbonInsertBieterFeld"
        Me.RibbonInsertBieterFeld.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.RibbonInsertBieterFeld.SmallImage = CType(resources.GetObject("RibbonInsertBieterFeld.SmallImage"), System.Drawing.Image)
        Me.RibbonInsertBieterFeld.Text = "Bietertextergänzung"
        Me.RibbonInsertBieterFeld.ToolTip = "Bietertextergänzungsfeld einfügen. (Ctrl+T)"
        '
        'RibbonInsertDatenFeld
        '
        Me.RibbonInsertDatenFeld.Name = "RibbonInsertDatenFeld"
        Me.RibbonInsertDatenFeld.SmallImage = CType(resources.GetObject("RibbonInsertDatenFeld.SmallImage"), System.Drawing.Image)
        Me.RibbonInsertDatenFeld.Text = "Datenfeld"
        '
        'RibbonInsertDatum
        '
        Me.RibbonInsertDatum.Name = "RibbonInsertDatum"
        Me.RibbonInsertDatum.SmallImage = CType(resources.GetObject("RibbonInsertDatum.SmallImage"), System.Drawing.Image)
        Me.RibbonInsertDatum.Text = "Datumsfeld"
        '
        'RibbonInsertAdresse
        '
        Me.RibbonInsertAdresse.Name = "RibbonInsertAdresse"
        Me.RibbonInsertAdresse.SmallImage = CType(resources.GetObject("RibbonInsertAdresse.SmallImage"), System.Drawing.Image)
        Me.RibbonInsertAdresse.Text = "Adressfelder"
        '
        'RibbonGroupSymbol
        '
        Me.RibbonGroupSymbol.HasLauncherButton = True
        Me.RibbonGroupSymbol.Items.Add(Me.RibbonGallerySymbols)
        Me.RibbonGroupSymbol.Items.Add(Me.RibbonSymbol)
        Me.RibbonGroupSymbol.Name = "RibbonGroupSymbol"
        Me.RibbonGroupSymbol.Text = "Symbole"
        '
        'RibbonGallerySymbols
        '
        Me.RibbonGallerySymbols.Items.Add(Me.RibbonGalleryItem1)
        Me.RibbonGallerySymbols.Items.Add(Me.RibbonGalleryItem2)
        Me.RibbonGallerySymbols.Items.Add(Me.RibbonGalleryItem3)
        Me.RibbonGallerySymbols.Items.Add(Me.RibbonGalleryItem4)
        Me.RibbonGallerySymbols.Items.Add(Me.RibbonGalleryItem5)
        Me.RibbonGallerySymbols.Items.Add(Me.RibbonGalleryItem6)
        Me.RibbonGallerySymbols.Items.Add(Me.RibbonGalleryItem7)
        Me.RibbonGallerySymbols.Items.Add(Me.RibbonGalleryItem8)
        Me.RibbonGallerySymbols.ItemSize = New System.Drawing.Size(30, 30)
        Me.RibbonGallerySymbols.LargeImage = CType(resources.GetObject("RibbonGallerySymbols.LargeImage"), System.Drawing.Image)
        Me.RibbonGallerySymbols.MenuItems.Add(Me.RibbonSetSymbolGallery)
        Me.RibbonGallerySymbols.Name = "RibbonGallerySymbols"
        Me.RibbonGallerySymbols.Text = "Symbol"
        Me.RibbonGallerySymbols.VisibleItems = 4
        '
        'RibbonGalleryItem1
        '
        Me.RibbonGalleryItem1.Name = "RibbonGalleryItem1"
        Me.RibbonGalleryItem1.Text = "1"
        '
        'RibbonGalleryItem2
        '
        Me.RibbonGalleryItem2.Name = "RibbonGalleryItem2"
        Me.RibbonGalleryItem2.Text = "2"
        '
        'RibbonGalleryItem3
        '
        Me.RibbonGalleryItem3.Name = "RibbonGalleryItem3"
        Me.RibbonGalleryItem3.Text = "3"
        '
        'RibbonGalleryItem4
        '
        Me.RibbonGalleryItem4.Name = "RibbonGalleryItem4"
        Me.RibbonGalleryItem4.Text = "4"
        '
        'RibbonGalleryItem5
        '
        Me.RibbonGalleryItem5.Name = "RibbonGalleryItem5"
        Me.RibbonGalleryItem5.Text = "5"
        '
        'RibbonGalleryItem6
        '
        Me.RibbonGalleryItem6.Name = "RibbonGalleryItem6"
        Me.RibbonGalleryItem6.Text = "6"
        '
        'RibbonGalleryItem7
        '
        Me.RibbonGalleryItem7.Name = "RibbonGalleryItem7"
        Me.RibbonGalleryItem7.Text = "7"
        '
        'RibbonGalleryItem8
        '
        Me.RibbonGalleryItem8.Name = "RibbonGalleryItem8"
        Me.RibbonGalleryItem8.Text = "8"
        '
        'RibbonSetSymbolGallery
        '
        Me.RibbonSetSymbolGallery.Name = "RibbonSetSymbolGallery"
        Me.RibbonSetSymbolGallery.SmallImage = CType(resources.GetObject("RibbonSetSymbolGallery.SmallImage"), System.Drawing.Image)
        Me.RibbonSetSymbolGallery.Text = "weitere Symbole"
        '
        'RibbonSymbol
        '
        Me.RibbonSymbol.Items.Add(Me.RibbonSetSymbol)
        Me.RibbonSymbol.LargeImage = CType(resources.GetObject("RibbonSymbol.LargeImage"), System.Drawing.Image)
        Me.RibbonSymbol.Name = "RibbonSymbol"
        Me.RibbonSymbol.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.RibbonSymbol.Text = "Symbol"
        Me.RibbonSymbol.Visible = False
        '
        'RibbonSetSymbol
        '
        Me.RibbonSetSymbol.Name = "RibbonSetSymbol"
        Me.RibbonSetSymbol.SmallImage = CType(resources.GetObject("RibbonSetSymbol.SmallImage"), System.Drawing.Image)
        Me.RibbonSetSymbol.Text = "Symbol einstellen"
        '
        'RibbonGroupHeader
        '
        Me.RibbonGroupHeader.Items.Add(Me.RibbonHeader)
        Me.RibbonGroupHeader.Items.Add(Me.RibbonFooter)
        Me.RibbonGroupHeader.Name = "RibbonGroupHeader"
        Me.RibbonGroupHeader.Text = "Kopf- und Fußzeile"
        '
        'RibbonHeader
        '
        Me.RibbonHeader.LargeImage = CType(resources.GetObject("RibbonHeader.LargeImage"), System.Drawing.Image)
        Me.RibbonHeader.Name = "RibbonHeader"
        Me.RibbonHeader.SmallImage = CType(resources.GetObject("RibbonHeader.SmallImage"), System.Drawing.Image)
        Me.RibbonHeader.Text = "Kopfzeile"
        '
        'RibbonFooter
        '
        Me.RibbonFooter.LargeImage = CType(resources.GetObject("RibbonFooter.LargeImage"), System.Drawing.Image)
        Me.RibbonFooter.Name = "RibbonFooter"
        Me.RibbonFooter.SmallImage = CType(resources.GetObject("RibbonFooter.SmallImage"), System.Drawing.Image)
        Me.RibbonFooter.Text = "Fußzeile"
        '
        'RibbonTabSendungen
        '
        Me.RibbonTabSendungen.Groups.Add(Me.RibbonGroupErsterDS)
        Me.RibbonTabSendungen.Groups.Add(Me.RibbonGroup1)
        Me.RibbonTabSendungen.Groups.Add(Me.RibbonGroup10)
        Me.RibbonTabSendungen.Name = "RibbonTabSendungen"
        Me.RibbonTabSendungen.Text = "Sendungen"
        '
        'RibbonGroupErsterDS
        '
        Me.RibbonGroupErsterDS.Items.Add(Me.RibbonSerienbriefVorschau)
        Me.RibbonGroupErsterDS.Items.Add(Me.RibbonFirstDS)
        Me.RibbonGroupErsterDS.Items.Add(Me.RibbonPreviousDS)
        Me.RibbonGroupErsterDS.Items.Add(Me.RibbonNextDS)
        Me.RibbonGroupErsterDS.Items.Add(Me.RibbonLastDS)
        Me.RibbonGroupErsterDS.Name = "RibbonGroupErsterDS"
        Me.RibbonGroupErsterDS.Text = "Vorschau Ergebnisse"
        '
        'RibbonSerienbriefVorschau
        '
        Me.RibbonSerienbriefVorschau.LargeImage = CType(resources.GetObject("RibbonSerienbriefVorschau.LargeImage"), System.Drawing.Image)
        Me.RibbonSerienbriefVorschau.LargePressedImage = CType(resources.GetObject("RibbonSerienbriefVorschau.LargePressedImage"), System.Drawing.Image)
        Me.RibbonSerienbriefVorschau.Name = "RibbonSerienbriefVorschau"
        Me.RibbonSerienbriefVorschau.SmallImage = CType(resources.GetObject("RibbonSerienbriefVorschau.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonSerienbriefVorschau, C1.Win.C1Ribbon.RibbonButton).Text = "Vorschau Ergebnisse"
        '
        'RibbonFirstDS
        '
        Me.RibbonFirstDS.Enabled = False
        Me.RibbonFirstDS.LargeImage = CType(resources.GetObject("RibbonFirstDS.LargeImage"), System.Drawing.Image)
        Me.RibbonFirstDS.Name = "RibbonFirstDS"
        Me.RibbonFirstDS.SmallImage = CType(resources.GetObject("RibbonFirstDS.SmallImage"), System.Drawing.Image)
        Me.RibbonFirstDS.Text = "Erster Datensatz"
        '
        'RibbonPreviousDS
        '
        Me.RibbonPreviousDS.Enabled = False
        Me.RibbonPreviousDS.LargeImage = CType(resources.GetObject("RibbonPreviousDS.LargeImage"), System.Drawing.Image)
        Me.RibbonPreviousDS.Name = "RibbonPreviousDS"
        Me.RibbonPreviousDS.SmallImage = CType(resources.GetObject("RibbonPreviousDS.SmallImage"), System.Drawing.Image)
        Me.RibbonPreviousDS.Text = "Vorheriger Datensatz"
        '
        'RibbonNextDS
        '
        Me.RibbonNextDS.Enabled = False
        Me.RibbonNextDS.LargeImage = CType(resources.GetObject("RibbonNextDS.LargeImage"), System.Drawing.Image)
        Me.RibbonNextDS.Name = "RibbonNextDS"
        Me.RibbonNextDS.SmallImage = CType(resources.GetObject("RibbonNextDS.SmallImage"), System.Drawing.Image)
        Me.RibbonNextDS.Text = "Nächster Datensatz"
        '
        'RibbonLastDS
        '
        Me.RibbonLastDS.Enabled = False
        Me.RibbonLastDS.LargeImage = CType(resources.GetObject("RibbonLastDS.LargeImage"), System.Drawing.Image)
        Me.RibbonLastDS.Name = "RibbonLastDS"
        Me.RibbonLastDS.SmallImage = CType(resources.GetObject("RibbonLastDS.SmallImage"), System.Drawing.Image)
        Me.RibbonLastDS.Text = "Letzter Datensatz"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.RibbonVerweise)
        Me.RibbonGroup1.Items.Add(Me.RibbonStartAdress)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "Daten-Verweise"
        '
        'RibbonVerweise
        '
        Me.RibbonVerweise.LargeImage = CType(resources.GetObject("RibbonVerweise.LargeImage"), System.Drawing.Image)
        Me.RibbonVerweise.Name = "RibbonVerweise"
        Me.RibbonVerweise.SmallImage = CType(resources.GetObject("RibbonVerweise.SmallImage"), System.Drawing.Image)
        Me.RibbonVerweise.Text = "Datenfeld-Verweise einstellen"
        '
        'RibbonStartAdress
        '
        Me.RibbonStartAdress.LargeImage = CType(resources.GetObject("RibbonStartAdress.LargeImage"), System.Drawing.Image)
        Me.RibbonStartAdress.Name = "RibbonStartAdress"
        Me.RibbonStartAdress.Text = "Adressauswahl Seriendruck"
        '
        'RibbonGroup10
        '
        Me.RibbonGroup10.Items.Add(Me.RibbonPrintSerienbrief)
        Me.RibbonGroup10.Name = "RibbonGroup10"
        Me.RibbonGroup10.Text = "Druck"
        '
        'RibbonPrintSerienbrief
        '
        Me.RibbonPrintSerienbrief.LargeImage = CType(resources.GetObject("RibbonPrintSerienbrief.LargeImage"), System.Drawing.Image)
        Me.RibbonPrintSerienbrief.Name = "RibbonPrintSerienbrief"
        Me.RibbonPrintSerienbrief.SmallImage = CType(resources.GetObject("RibbonPrintSerienbrief.SmallImage"), System.Drawing.Image)
        Me.RibbonPrintSerienbrief.Text = "Seriendruck starten"
        '
        'RibbonTab3
        '
        Me.RibbonTab3.Groups.Add(Me.RibbonGroup2)
        Me.RibbonTab3.Groups.Add(Me.RibbonGroup4)
        Me.RibbonTab3.Groups.Add(Me.RibbonGroupOptions)
        Me.RibbonTab3.Groups.Add(Me.RibbonGroupOptionStyles)
        Me.RibbonTab3.Name = "RibbonTab3"
        Me.RibbonTab3.Text = "Optionen"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.RibbonPageSettings)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "Seite"
        '
        'RibbonPageSettings
        '
        Me.RibbonPageSettings.LargeImage = CType(resources.GetObject("RibbonPageSettings.LargeImage"), System.Drawing.Image)
        Me.RibbonPageSettings.Name = "RibbonPageSettings"
        Me.RibbonPageSettings.SmallImage = CType(resources.GetObject("RibbonPageSettings.SmallImage"), System.Drawing.Image)
        Me.RibbonPageSettings.Text = "Seite einrichten"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.RibbonSpelling)
        Me.RibbonGroup4.Items.Add(Me.RibbonLanguage)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "Dokumentprüfung"
        '
        'RibbonSpelling
        '
        Me.RibbonSpelling.LargeImage = CType(resources.GetObject("RibbonSpelling.LargeImage"), System.Drawing.Image)
        Me.RibbonSpelling.Name = "RibbonSpelling"
        CType(Me.RibbonSpelling, C1.Win.C1Ribbon.RibbonButton).ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.RibbonSpelling.SmallImage = CType(resources.GetObject("RibbonSpelling.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonSpelling, C1.Win.C1Ribbon.RibbonButton).Text = "Rechtschreibung prüfen"
        '
        'RibbonLanguage
        '
        Me.RibbonLanguage.LargeImage = CType(resources.GetObject("RibbonLanguage.LargeImage"), System.Drawing.Image)
        Me.RibbonLanguage.Name = "RibbonLanguage"
        Me.RibbonLanguage.Text = "Sprache Einstellen"
        '
        'RibbonGroupOptions
        '
        Me.RibbonGroupOptions.Items.Add(Me.RibbonSettings)
        Me.RibbonGroupOptions.Items.Add(Me.RibbonSettingsSet)
        Me.RibbonGroupOptions.Name = "RibbonGroupOptions"
        Me.RibbonGroupOptions.Text = "Optionen"
        '
        'RibbonSettings
        '
        Me.RibbonSettings.LargeImage = CType(resources.GetObject("RibbonSettings.LargeImage"), System.Drawing.Image)
        Me.RibbonSettings.Name = "RibbonSettings"
        Me.RibbonSettings.SmallImage = CType(resources.GetObject("RibbonSettings.SmallImage"), System.Drawing.Image)
        Me.RibbonSettings.Text = "Optionen / Textbreite festlegen"
        '
        'RibbonSettingsSet
        '
        Me.RibbonSettingsSet.LargeImage = CType(resources.GetObject("RibbonSettingsSet.LargeImage"), System.Drawing.Image)
        Me.RibbonSettingsSet.Name = "RibbonSettingsSet"
        Me.RibbonSettingsSet.SmallImage = CType(resources.GetObject("RibbonSettingsSet.SmallImage"), System.Drawing.Image)
        Me.RibbonSettingsSet.Text = "Einstellungen als Standard speichern"
        '
        'RibbonGroupOptionStyles
        '
        Me.RibbonGroupOptionStyles.Items.Add(Me.RibbonButtonImportStyles)
        Me.RibbonGroupOptionStyles.Items.Add(Me.RibbonButtonExportStyles)
        Me.RibbonGroupOptionStyles.Name = "RibbonGroupOptionStyles"
        Me.RibbonGroupOptionStyles.Text = "Formatvorlagen"
        '
        'RibbonButtonImportStyles
        '
        Me.RibbonButtonImportStyles.LargeImage = CType(resources.GetObject("RibbonButtonImportStyles.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonImportStyles.Name = "RibbonButtonImportStyles"
        Me.RibbonButtonImportStyles.Text = "Aus Katalog übernehmen"
        Me.RibbonButtonImportStyles.ToolTip = "<b>Formatvorlagen aus Vorlage übernehmen</b><br/><div style='margin-left:12'>Form" &
    "atvorlagen aus der Vorlage in das <br/> Dokument übernehmen.</div>"
        '
        'RibbonButtonExportStyles
        '
        Me.RibbonButtonExportStyles.LargeImage = CType(resources.GetObject("RibbonButtonExportStyles.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExportStyles.Name = "RibbonButtonExportStyles"
        Me.RibbonButtonExportStyles.Text = "In Katalog ändern"
        Me.RibbonButtonExportStyles.ToolTip = "<b>Formatvorlagen in Vorlage ändern</b><br/><div style='margin-left:12'>Formatvor" &
    "lagen in der Vorlage hinzufügen <br/> oder entfernen.</div>"
        '
        'RibbonTab4
        '
        Me.RibbonTab4.Groups.Add(Me.RibbonGroup11)
        Me.RibbonTab4.Groups.Add(Me.RibbonGroup6)
        Me.RibbonTab4.Name = "RibbonTab4"
        Me.RibbonTab4.Text = "Ansicht"
        '
        'RibbonGroup11
        '
        Me.RibbonGroup11.Items.Add(Me.RibbonTogglePageView)
        Me.RibbonGroup11.Items.Add(Me.RibbonToggleDraftView)
        Me.RibbonGroup11.Name = "RibbonGroup11"
        Me.RibbonGroup11.Text = "Dokumentansichten"
        '
        'RibbonTogglePageView
        '
        Me.RibbonTogglePageView.LargeImage = CType(resources.GetObject("RibbonTogglePageView.LargeImage"), System.Drawing.Image)
        Me.RibbonTogglePageView.Name = "RibbonTogglePageView"
        Me.RibbonTogglePageView.SmallImage = CType(resources.GetObject("RibbonTogglePageView.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonTogglePageView, C1.Win.C1Ribbon.RibbonButton).Text = "Seiten- layout"
        '
        'RibbonToggleDraftView
        '
        Me.RibbonToggleDraftView.LargeImage = CType(resources.GetObject("RibbonToggleDraftView.LargeImage"), System.Drawing.Image)
        Me.RibbonToggleDraftView.Name = "RibbonToggleDraftView"
        Me.RibbonToggleDraftView.SmallImage = CType(resources.GetObject("RibbonToggleDraftView.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonToggleDraftView, C1.Win.C1Ribbon.RibbonButton).Text = "Entwurf"
        '
        'RibbonGroup6
        '
        Me.RibbonGroup6.Items.Add(Me.RibbonZoom)
        Me.RibbonGroup6.Name = "RibbonGroup6"
        Me.RibbonGroup6.Text = "Zoom"
        '
        'RibbonZoom
        '
        Me.RibbonZoom.Items.Add(Me.RibbonZoom25)
        Me.RibbonZoom.Items.Add(Me.RibbonZoom50)
        Me.RibbonZoom.Items.Add(Me.RibbonZoom75)
        Me.RibbonZoom.Items.Add(Me.RibbonZoom100)
        Me.RibbonZoom.Items.Add(Me.RibbonZoom150)
        Me.RibbonZoom.Items.Add(Me.RibbonZoom200)
        Me.RibbonZoom.Items.Add(Me.RibbonZoom400)
        Me.RibbonZoom.LargeImage = CType(resources.GetObject("RibbonZoom.LargeImage"), System.Drawing.Image)
        Me.RibbonZoom.Name = "RibbonZoom"
        Me.RibbonZoom.SmallImage = CType(resources.GetObject("RibbonZoom.SmallImage"), System.Drawing.Image)
        Me.RibbonZoom.Text = "Zoom"
        '
        'RibbonZoom25
        '
        Me.RibbonZoom25.Name = "RibbonZoom25"
        Me.RibbonZoom25.SmallImage = CType(resources.GetObject("RibbonZoom25.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonZoom25, C1.Win.C1Ribbon.RibbonButton).Text = "25%"
        '
        'RibbonZoom50
        '
        Me.RibbonZoom50.Name = "RibbonZoom50"
        Me.RibbonZoom50.SmallImage = CType(resources.GetObject("RibbonZoom50.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonZoom50, C1.Win.C1Ribbon.RibbonButton).Text = "50%"
        '
        'RibbonZoom75
        '
        Me.RibbonZoom75.Name = "RibbonZoom75"
        Me.RibbonZoom75.SmallImage = CType(resources.GetObject("RibbonZoom75.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonZoom75, C1.Win.C1Ribbon.RibbonButton).Text = "75%"
        '
        'RibbonZoom100
        '
        Me.RibbonZoom100.Name = "RibbonZoom100"
        Me.RibbonZoom100.SmallImage = CType(resources.GetObject("RibbonZoom100.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonZoom100, C1.Win.C1Ribbon.RibbonButton).Text = "100%"
        '
        'RibbonZoom150
        '
        Me.RibbonZoom150.Name = "RibbonZoom150"
        Me.RibbonZoom150.SmallImage = CType(resources.GetObject("RibbonZoom150.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonZoom150, C1.Win.C1Ribbon.RibbonButton).Text = "150%"
        '
        'RibbonZoom200
        '
        Me.RibbonZoom200.Name = "RibbonZoom200"
        Me.RibbonZoom200.SmallImage = CType(resources.GetObject("RibbonZoom200.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonZoom200, C1.Win.C1Ribbon.RibbonButton).Text = "200%"
        '
        'RibbonZoom400
        '
        Me.RibbonZoom400.Name = "RibbonZoom400"
        Me.RibbonZoom400.SmallImage = CType(resources.GetObject("RibbonZoom400.SmallImage"), System.Drawing.Image)
        CType(Me.RibbonZoom400, C1.Win.C1Ribbon.RibbonButton).Text = "400%"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'RibbonButtonBeenden
        '
        Me.RibbonButtonBeenden.LargeImage = CType(resources.GetObject("RibbonButtonBeenden.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonBeenden.Name = "RibbonButtonBeenden"
        Me.RibbonButtonBeenden.Text = "Beenden"
        '
        '_pnlMain
        '
        Me._pnlMain.Controls.Add(Me._TextControl)
        Me._pnlMain.Controls.Add(Me._rulerBarHor)
        Me._pnlMain.Controls.Add(Me._rulerBarVert)
        Me._pnlMain.Controls.Add(Me._StatusBar)
        Me._pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pnlMain.Location = New System.Drawing.Point(0, 143)
        Me._pnlMain.Name = "_pnlMain"
        Me._pnlMain.Size = New System.Drawing.Size(1294, 522)
        Me._pnlMain.TabIndex = 17
        Me.C1ThemeController1.SetTheme(Me._pnlMain, "(default)")
        '
        '_TextControl
        '
        Me._TextControl.AllowDrag = True
        Me._TextControl.AllowDrop = True
        Me._TextControl.DisplayColors.DesktopColor = System.Drawing.SystemColors.Menu
        Me._TextControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._TextControl.DocumentTargetMarkers = True
        Me._TextControl.Font = New System.Drawing.Font("Arial", 10.0!)
        Me._TextControl.HideSelection = False
        Me._TextControl.Location = New System.Drawing.Point(25, 25)
        Me._TextControl.Name = "_TextControl"
        Me._TextControl.RulerBar = Me._rulerBarVert
        Me._TextControl.Size = New System.Drawing.Size(1269, 475)
        Me._TextControl.StatusBar = Me._StatusBar
        Me._TextControl.TabIndex = 0
        Me._TextControl.VerticalRulerBar = Me._rulerBarHor
        '
        '_rulerBarHor
        '
        Me._rulerBarHor.Alignment = TXTextControl.RulerBarAlignment.Left
        Me._rulerBarHor.BackColor = System.Drawing.SystemColors.Menu
        Me._rulerBarHor.Dock = System.Windows.Forms.DockStyle.Left
        Me._rulerBarHor.Location = New System.Drawing.Point(0, 25)
        Me._rulerBarHor.Name = "_rulerBarHor"
        Me._rulerBarHor.Size = New System.Drawing.Size(25, 475)
        Me._rulerBarHor.TabIndex = 3
        Me._rulerBarHor.Text = "rulerBar2"
        '
        '_StatusBar
        '
        Me._StatusBar.BackColor = System.Drawing.SystemColors.Control
        Me._StatusBar.BorderStyle = TXTextControl.StatusBarBorderStyle.None
        Me._StatusBar.ColumnText = "Spalte: "
        Me._StatusBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._StatusBar.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me._StatusBar.LineText = "Zeile: "
        Me._StatusBar.Location = New System.Drawing.Point(0, 500)
        Me._StatusBar.Name = "_StatusBar"
        Me._StatusBar.PageText = "Seite: "
        Me._StatusBar.SectionText = "Abschnitt: "
        Me._StatusBar.Size = New System.Drawing.Size(1294, 22)
        Me._StatusBar.TabIndex = 0
        '
        '_rulerBarVert
        '
        Me._rulerBarVert.BackColor = System.Drawing.SystemColors.Menu
        Me._rulerBarVert.Dock = System.Windows.Forms.DockStyle.Top
        Me._rulerBarVert.Location = New System.Drawing.Point(0, 0)
        Me._rulerBarVert.Name = "_rulerBarVert"
        Me._rulerBarVert.Size = New System.Drawing.Size(1294, 25)
        Me._rulerBarVert.TabIndex = 1
        Me._rulerBarVert.Text = "rulerBar1"
        '
        'TxSpellChecker1
        '
        Me.TxSpellChecker1.DetectableLanguageScopes = New System.Globalization.CultureInfo() {New System.Globalization.CultureInfo("ar"), New System.Globalization.CultureInfo("de"), New System.Globalization.CultureInfo("en"), New System.Globalization.CultureInfo("es"), New System.Globalization.CultureInfo("fr"), New System.Globalization.CultureInfo("pt"), New System.Globalization.CultureInfo("ru")}
        '
        'ServerTextControlTemplate
        '
        Me.ServerTextControlTemplate.SpellChecker = Nothing
        '
        'FormTextEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1294, 665)
        Me.Controls.Add(Me._pnlMain)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormTextEditor"
        Me.Text = "TextEditor"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Custom
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pnlMain.ResumeLayout(False)
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
