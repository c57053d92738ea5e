Partial Class frmPreview
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPreview))
        Me.rbnMain = New C1.Win.C1Ribbon.C1Ribbon()
        Me.ramMain = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.rbtnPrint2 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbtnPDF2 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbtnRTF2 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbtnHTML2 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbtnClose = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.ribbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonMenuHelp = New C1.Win.C1Ribbon.RibbonMenu()
        Me.RibbonButtonInfoDruckNET = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.RibbonButtonExit = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbtnPrint = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonPDF = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtPreview = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rgPrint = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rgZoom = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbtnZoom = New C1.Win.C1Ribbon.RibbonMenu()
        Me.rbtnZoomFitToWindow = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonSeparator10 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbtnZoom10 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoom25 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoom50 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoom75 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoom100 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoom150 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoom200 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoom500 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoom1000 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoomOnePage = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoomTwoPages = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoomMorePages = New C1.Win.C1Ribbon.RibbonMenu()
        Me.rbtnZoomFourPages = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoomEightPages = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnZoomTwelvePages = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rgNavigation = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonToolBar1 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.rbtnFirstPage = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbtnPreviousPage = New C1.Win.C1Ribbon.RibbonButton()
        Me.rebPageNo = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.rlblPageCount = New C1.Win.C1Ribbon.RibbonLabel()
        Me.rbtnNextPage = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbtnLastPage = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonToolBar2 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.rgTools = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbtnHandTool = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnTextSelectTool = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbtnPages = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnOutline = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnSearch = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonRand = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonCheckBoxVDialog = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me.RibbonCheckBoxAbstand = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me.RibbonCheckBoxRestartDruck = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me.RibbonTabExport = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonButtonRTF = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonButtonHTML = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.C1Preview = New C1.Win.C1Preview.C1PrintPreviewControl()
        Me.C1Doc = New C1.C1Preview.C1PrintDocument()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.DateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpeichernAlsPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpeichernAlsHTMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpeichernAlsRTFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DruckenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellenUntererRandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.VorschauOhneDialogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.AcrobatReaderNachPDFStartenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XLSDateiNachAusgabeAnzeigenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Axbp_HE = New AxbpHE.Axbp_HE()
        Me.sbMain = New C1.Win.C1Ribbon.C1StatusBar()
        Me.rlblStatusBarText = New C1.Win.C1Ribbon.RibbonLabel()
        Me.ribbonToggleGroup1 = New C1.Win.C1Ribbon.RibbonToggleGroup()
        Me.rbtnViewSinglePage = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnViewContinuous = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnViewPagesFacing = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbtnViewPagesFacingContinuous = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonSeparator9 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rlblZoom = New C1.Win.C1Ribbon.RibbonLabel()
        Me.rtbZoom = New C1.Win.C1Ribbon.RibbonTrackBar()
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        CType(Me.rbnMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Preview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Preview.PreviewPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Preview.SuspendLayout()
        CType(Me.C1Doc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuMain.SuspendLayout()
        CType(Me.Axbp_HE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rbnMain
        '
        Me.rbnMain.ApplicationMenuHolder = Me.ramMain
        Me.rbnMain.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.rbnMain.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.rbnMain.ConfigToolBarHolder = Me.ribbonConfigToolBar1
        Me.rbnMain.Location = New System.Drawing.Point(0, 0)
        Me.rbnMain.Name = "rbnMain"
        Me.rbnMain.QatHolder = Me.ribbonQat1
        Me.rbnMain.Size = New System.Drawing.Size(1003, 143)
        Me.rbnMain.Tabs.Add(Me.rtPreview)
        Me.rbnMain.Tabs.Add(Me.RibbonTabExport)
        Me.C1ThemeController1.SetTheme(Me.rbnMain, "(default)")
        Me.rbnMain.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        'ramMain
        '
        Me.ramMain.DropDownWidth = 200
        Me.ramMain.LeftPaneItems.Add(Me.rbtnPrint2)
        Me.ramMain.LeftPaneItems.Add(Me.rbtnPDF2)
        Me.ramMain.LeftPaneItems.Add(Me.rbtnRTF2)
        Me.ramMain.LeftPaneItems.Add(Me.rbtnHTML2)
        Me.ramMain.LeftPaneItems.Add(Me.rbtnClose)
        Me.ramMain.Name = "ramMain"
        Me.ramMain.Text = "Datei"
        Me.ramMain.Win7Look = True
        '
        'rbtnPrint2
        '
        Me.rbtnPrint2.LargeImage = CType(resources.GetObject("rbtnPrint2.LargeImage"), System.Drawing.Image)
        Me.rbtnPrint2.Name = "rbtnPrint2"
        Me.rbtnPrint2.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.rbtnPrint2.Text = "Drucken"
        Me.rbtnPrint2.ToolTip = "Drucken"
        '
        'rbtnPDF2
        '
        Me.rbtnPDF2.LargeImage = CType(resources.GetObject("rbtnPDF2.LargeImage"), System.Drawing.Image)
        Me.rbtnPDF2.Name = "rbtnPDF2"
        Me.rbtnPDF2.Text = "als PDF speichern"
        '
        'rbtnRTF2
        '
        Me.rbtnRTF2.LargeImage = CType(resources.GetObject("rbtnRTF2.LargeImage"), System.Drawing.Image)
        Me.rbtnRTF2.Name = "rbtnRTF2"
        Me.rbtnRTF2.Text = "als RTF speichern"
        '
        'rbtnHTML2
        '
        Me.rbtnHTML2.LargeImage = CType(resources.GetObject("rbtnHTML2.LargeImage"), System.Drawing.Image)
        Me.rbtnHTML2.Name = "rbtnHTML2"
        Me.rbtnHTML2.Text = "als HTML speichern"
        Me.rbtnHTML2.Visible = False
        '
        'rbtnClose
        '
        Me.rbtnClose.LargeImage = CType(resources.GetObject("rbtnClose.LargeImage"), System.Drawing.Image)
        Me.rbtnClose.Name = "rbtnClose"
        Me.rbtnClose.SmallImage = CType(resources.GetObject("rbtnClose.SmallImage"), System.Drawing.Image)
        Me.rbtnClose.Text = "Beenden"
        Me.rbtnClose.ToolTip = "Beenden"
        '
        'RibbonBottomToolBar1
        '
        Me.RibbonBottomToolBar1.Name = "RibbonBottomToolBar1"
        '
        'ribbonConfigToolBar1
        '
        Me.ribbonConfigToolBar1.Items.Add(Me.RibbonMenuHelp)
        Me.ribbonConfigToolBar1.Name = "ribbonConfigToolBar1"
        '
        'RibbonMenuHelp
        '
        Me.RibbonMenuHelp.Items.Add(Me.RibbonButtonInfoDruckNET)
        Me.RibbonMenuHelp.LargeImage = CType(resources.GetObject("RibbonMenuHelp.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuHelp.Name = "RibbonMenuHelp"
        Me.RibbonMenuHelp.SmallImage = CType(resources.GetObject("RibbonMenuHelp.SmallImage"), System.Drawing.Image)
        '
        'RibbonButtonInfoDruckNET
        '
        Me.RibbonButtonInfoDruckNET.LargeImage = CType(resources.GetObject("RibbonButtonInfoDruckNET.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonInfoDruckNET.Name = "RibbonButtonInfoDruckNET"
        Me.RibbonButtonInfoDruckNET.SmallImage = CType(resources.GetObject("RibbonButtonInfoDruckNET.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonInfoDruckNET.Text = "Info zum Druck ..."
        '
        'ribbonQat1
        '
        Me.ribbonQat1.HotItemLinks.Add(Me.RibbonButtonExit)
        Me.ribbonQat1.ItemLinks.Add(Me.RibbonButtonExit)
        Me.ribbonQat1.ItemLinks.Add(Me.rbtnPrint)
        Me.ribbonQat1.ItemLinks.Add(Me.RibbonButtonPDF)
        Me.ribbonQat1.Name = "ribbonQat1"
        '
        'RibbonButtonExit
        '
        Me.RibbonButtonExit.LargeImage = CType(resources.GetObject("RibbonButtonExit.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonExit.Name = "RibbonButtonExit"
        Me.RibbonButtonExit.SmallImage = CType(resources.GetObject("RibbonButtonExit.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExit.Text = "Beenden"
        Me.RibbonButtonExit.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'rbtnPrint
        '
        Me.rbtnPrint.LargeImage = CType(resources.GetObject("rbtnPrint.LargeImage"), System.Drawing.Image)
        Me.rbtnPrint.Name = "rbtnPrint"
        Me.rbtnPrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.rbtnPrint.Text = "Drucken"
        Me.rbtnPrint.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        Me.rbtnPrint.ToolTip = "Print (Ctrl+P)"
        '
        'RibbonButtonPDF
        '
        Me.RibbonButtonPDF.LargeImage = CType(resources.GetObject("RibbonButtonPDF.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonPDF.Name = "RibbonButtonPDF"
        Me.RibbonButtonPDF.SmallImage = CType(resources.GetObject("RibbonButtonPDF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPDF.Text = "Als PDF speichern"
        '
        'rtPreview
        '
        Me.rtPreview.Groups.Add(Me.RibbonGroup1)
        Me.rtPreview.Groups.Add(Me.rgPrint)
        Me.rtPreview.Groups.Add(Me.rgZoom)
        Me.rtPreview.Groups.Add(Me.rgNavigation)
        Me.rtPreview.Groups.Add(Me.rgTools)
        Me.rtPreview.Groups.Add(Me.RibbonGroup3)
        Me.rtPreview.Name = "rtPreview"
        Me.rtPreview.Text = "Druckvorschau"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.RibbonButtonExit)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "Beenden"
        '
        'rgPrint
        '
        Me.rgPrint.Items.Add(Me.rbtnPrint)
        Me.rgPrint.Name = "rgPrint"
        Me.rgPrint.Text = "Druck"
        '
        'rgZoom
        '
        Me.rgZoom.Items.Add(Me.rbtnZoom)
        Me.rgZoom.Items.Add(Me.rbtnZoomOnePage)
        Me.rgZoom.Items.Add(Me.rbtnZoomTwoPages)
        Me.rgZoom.Items.Add(Me.rbtnZoomMorePages)
        Me.rgZoom.Name = "rgZoom"
        Me.rgZoom.Text = "Ansicht"
        '
        'rbtnZoom
        '
        Me.rbtnZoom.Items.Add(Me.rbtnZoomFitToWindow)
        Me.rbtnZoom.Items.Add(Me.ribbonSeparator10)
        Me.rbtnZoom.Items.Add(Me.rbtnZoom10)
        Me.rbtnZoom.Items.Add(Me.rbtnZoom25)
        Me.rbtnZoom.Items.Add(Me.rbtnZoom50)
        Me.rbtnZoom.Items.Add(Me.rbtnZoom75)
        Me.rbtnZoom.Items.Add(Me.rbtnZoom100)
        Me.rbtnZoom.Items.Add(Me.rbtnZoom150)
        Me.rbtnZoom.Items.Add(Me.rbtnZoom200)
        Me.rbtnZoom.Items.Add(Me.rbtnZoom500)
        Me.rbtnZoom.Items.Add(Me.rbtnZoom1000)
        Me.rbtnZoom.LargeImage = CType(resources.GetObject("rbtnZoom.LargeImage"), System.Drawing.Image)
        Me.rbtnZoom.Name = "rbtnZoom"
        Me.rbtnZoom.Text = "Zoom"
        '
        'rbtnZoomFitToWindow
        '
        Me.rbtnZoomFitToWindow.Name = "rbtnZoomFitToWindow"
        Me.rbtnZoomFitToWindow.SmallImage = CType(resources.GetObject("rbtnZoomFitToWindow.SmallImage"), System.Drawing.Image)
        Me.rbtnZoomFitToWindow.Text = "An Fenster anpassen"
        Me.rbtnZoomFitToWindow.ToolTip = "An Fenster anpassen"
        '
        'ribbonSeparator10
        '
        Me.ribbonSeparator10.Name = "ribbonSeparator10"
        '
        'rbtnZoom10
        '
        Me.rbtnZoom10.Name = "rbtnZoom10"
        Me.rbtnZoom10.Tag = "10"
        Me.rbtnZoom10.Text = "10%"
        '
        'rbtnZoom25
        '
        Me.rbtnZoom25.Name = "rbtnZoom25"
        Me.rbtnZoom25.Tag = "25"
        Me.rbtnZoom25.Text = "25%"
        '
        'rbtnZoom50
        '
        Me.rbtnZoom50.Name = "rbtnZoom50"
        Me.rbtnZoom50.Tag = "50"
        Me.rbtnZoom50.Text = "50%"
        '
        'rbtnZoom75
        '
        Me.rbtnZoom75.Name = "rbtnZoom75"
        Me.rbtnZoom75.Tag = "75"
        Me.rbtnZoom75.Text = "75%"
        '
        'rbtnZoom100
        '
        Me.rbtnZoom100.Name = "rbtnZoom100"
        Me.rbtnZoom100.SmallImage = CType(resources.GetObject("rbtnZoom100.SmallImage"), System.Drawing.Image)
        Me.rbtnZoom100.Tag = "100"
        Me.rbtnZoom100.Text = "Zoom 100%"
        '
        'rbtnZoom150
        '
        Me.rbtnZoom150.Name = "rbtnZoom150"
        Me.rbtnZoom150.Tag = "150"
        Me.rbtnZoom150.Text = "150%"
        '
        'rbtnZoom200
        '
        Me.rbtnZoom200.Name = "rbtnZoom200"
        Me.rbtnZoom200.Tag = "200"
        Me.rbtnZoom200.Text = "200%"
        '
        'rbtnZoom500
        '
        Me.rbtnZoom500.Name = "rbtnZoom500"
        Me.rbtnZoom500.Tag = "500"
        Me.rbtnZoom500.Text = "500%"
        '
        'rbtnZoom1000
        '
        Me.rbtnZoom1000.Name = "rbtnZoom1000"
        Me.rbtnZoom1000.Tag = "1000"
        Me.rbtnZoom1000.Text = "Maximum 1000%"
        '
        'rbtnZoomOnePage
        '
        Me.rbtnZoomOnePage.Name = "rbtnZoomOnePage"
        Me.rbtnZoomOnePage.SmallImage = CType(resources.GetObject("rbtnZoomOnePage.SmallImage"), System.Drawing.Image)
        Me.rbtnZoomOnePage.Tag = "1,1"
        Me.rbtnZoomOnePage.Text = "Eine Seite"
        Me.rbtnZoomOnePage.ToolTip = "Eine Seite"
        '
        'rbtnZoomTwoPages
        '
        Me.rbtnZoomTwoPages.Name = "rbtnZoomTwoPages"
        Me.rbtnZoomTwoPages.SmallImage = CType(resources.GetObject("rbtnZoomTwoPages.SmallImage"), System.Drawing.Image)
        Me.rbtnZoomTwoPages.Tag = "1,2"
        Me.rbtnZoomTwoPages.Text = "Zwei Seiten"
        Me.rbtnZoomTwoPages.ToolTip = "Zwei Seiten"
        '
        'rbtnZoomMorePages
        '
        Me.rbtnZoomMorePages.Items.Add(Me.rbtnZoomFourPages)
        Me.rbtnZoomMorePages.Items.Add(Me.rbtnZoomEightPages)
        Me.rbtnZoomMorePages.Items.Add(Me.rbtnZoomTwelvePages)
        Me.rbtnZoomMorePages.Name = "rbtnZoomMorePages"
        Me.rbtnZoomMorePages.SmallImage = CType(resources.GetObject("rbtnZoomMorePages.SmallImage"), System.Drawing.Image)
        Me.rbtnZoomMorePages.Text = "Mehrere Seiten"
        Me.rbtnZoomMorePages.ToolTip = "Mehrere Seiten"
        '
        'rbtnZoomFourPages
        '
        Me.rbtnZoomFourPages.Name = "rbtnZoomFourPages"
        Me.rbtnZoomFourPages.Tag = "2,2"
        Me.rbtnZoomFourPages.Text = "Vier Seiten"
        '
        'rbtnZoomEightPages
        '
        Me.rbtnZoomEightPages.Name = "rbtnZoomEightPages"
        Me.rbtnZoomEightPages.Tag = "2,4"
        Me.rbtnZoomEightPages.Text = "Acht Seiten"
        '
        'rbtnZoomTwelvePages
        '
        Me.rbtnZoomTwelvePages.Name = "rbtnZoomTwelvePages"
        Me.rbtnZoomTwelvePages.Tag = "3,4"
        Me.rbtnZoomTwelvePages.Text = "Zwölf Seiten"
        '
        'rgNavigation
        '
        Me.rgNavigation.Items.Add(Me.ribbonToolBar1)
        Me.rgNavigation.Items.Add(Me.ribbonToolBar2)
        Me.rgNavigation.Name = "rgNavigation"
        Me.rgNavigation.Text = "Navigation"
        '
        'ribbonToolBar1
        '
        Me.ribbonToolBar1.Items.Add(Me.rbtnFirstPage)
        Me.ribbonToolBar1.Items.Add(Me.rbtnPreviousPage)
        Me.ribbonToolBar1.Items.Add(Me.rebPageNo)
        Me.ribbonToolBar1.Items.Add(Me.rlblPageCount)
        Me.ribbonToolBar1.Items.Add(Me.rbtnNextPage)
        Me.ribbonToolBar1.Items.Add(Me.rbtnLastPage)
        Me.ribbonToolBar1.Name = "ribbonToolBar1"
        '
        'rbtnFirstPage
        '
        Me.rbtnFirstPage.Name = "rbtnFirstPage"
        Me.rbtnFirstPage.SmallImage = CType(resources.GetObject("rbtnFirstPage.SmallImage"), System.Drawing.Image)
        Me.rbtnFirstPage.ToolTip = "Erste Seite"
        '
        'rbtnPreviousPage
        '
        Me.rbtnPreviousPage.Name = "rbtnPreviousPage"
        Me.rbtnPreviousPage.SmallImage = CType(resources.GetObject("rbtnPreviousPage.SmallImage"), System.Drawing.Image)
        Me.rbtnPreviousPage.ToolTip = "Vorherige Seite"
        '
        'rebPageNo
        '
        Me.rebPageNo.Label = "Blatt"
        Me.rebPageNo.Name = "rebPageNo"
        Me.rebPageNo.TextAreaWidth = 40
        '
        'rlblPageCount
        '
        Me.rlblPageCount.Name = "rlblPageCount"
        Me.rlblPageCount.Text = "of 100000"
        '
        'rbtnNextPage
        '
        Me.rbtnNextPage.Name = "rbtnNextPage"
        Me.rbtnNextPage.SmallImage = CType(resources.GetObject("rbtnNextPage.SmallImage"), System.Drawing.Image)
        Me.rbtnNextPage.ToolTip = "Nächste Seite"
        '
        'rbtnLastPage
        '
        Me.rbtnLastPage.Name = "rbtnLastPage"
        Me.rbtnLastPage.SmallImage = CType(resources.GetObject("rbtnLastPage.SmallImage"), System.Drawing.Image)
        Me.rbtnLastPage.ToolTip = "Letzte Seite"
        '
        'ribbonToolBar2
        '
        Me.ribbonToolBar2.Name = "ribbonToolBar2"
        '
        'rgTools
        '
        Me.rgTools.Items.Add(Me.rbtnHandTool)
        Me.rgTools.Items.Add(Me.rbtnTextSelectTool)
        Me.rgTools.Items.Add(Me.ribbonSeparator1)
        Me.rgTools.Items.Add(Me.rbtnPages)
        Me.rgTools.Items.Add(Me.rbtnOutline)
        Me.rgTools.Items.Add(Me.rbtnSearch)
        Me.rgTools.Name = "rgTools"
        Me.rgTools.Text = "Werkzeuge"
        '
        'rbtnHandTool
        '
        Me.rbtnHandTool.Name = "rbtnHandTool"
        Me.rbtnHandTool.SmallImage = CType(resources.GetObject("rbtnHandTool.SmallImage"), System.Drawing.Image)
        Me.rbtnHandTool.Text = "Verschiebe Werkzeug"
        Me.rbtnHandTool.ToolTip = "Verschiebe Werkzeug"
        '
        'rbtnTextSelectTool
        '
        Me.rbtnTextSelectTool.Name = "rbtnTextSelectTool"
        Me.rbtnTextSelectTool.SmallImage = CType(resources.GetObject("rbtnTextSelectTool.SmallImage"), System.Drawing.Image)
        Me.rbtnTextSelectTool.Text = "Textauswahl Werkzeug"
        Me.rbtnTextSelectTool.ToolTip = "Textauswahl Werkzeug"
        '
        'ribbonSeparator1
        '
        Me.ribbonSeparator1.Name = "ribbonSeparator1"
        '
        'rbtnPages
        '
        Me.rbtnPages.Name = "rbtnPages"
        Me.rbtnPages.SmallImage = CType(resources.GetObject("rbtnPages.SmallImage"), System.Drawing.Image)
        Me.rbtnPages.Text = "Miniaturansicht"
        Me.rbtnPages.ToolTip = "Ansicht Blätter"
        '
        'rbtnOutline
        '
        Me.rbtnOutline.Name = "rbtnOutline"
        Me.rbtnOutline.SmallImage = CType(resources.GetObject("rbtnOutline.SmallImage"), System.Drawing.Image)
        Me.rbtnOutline.Text = "Positionen"
        Me.rbtnOutline.ToolTip = "Ansicht Positionen"
        '
        'rbtnSearch
        '
        Me.rbtnSearch.Name = "rbtnSearch"
        Me.rbtnSearch.SmallImage = CType(resources.GetObject("rbtnSearch.SmallImage"), System.Drawing.Image)
        Me.rbtnSearch.Text = "Suchen"
        Me.rbtnSearch.ToolTip = "Ansicht Suchen"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.HasLauncherButton = True
        Me.RibbonGroup3.Items.Add(Me.RibbonButtonRand)
        Me.RibbonGroup3.Items.Add(Me.RibbonCheckBoxVDialog)
        Me.RibbonGroup3.Items.Add(Me.RibbonCheckBoxAbstand)
        Me.RibbonGroup3.Items.Add(Me.RibbonCheckBoxRestartDruck)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "Einstellungen"
        '
        'RibbonButtonRand
        '
        Me.RibbonButtonRand.Name = "RibbonButtonRand"
        Me.RibbonButtonRand.SmallImage = CType(resources.GetObject("RibbonButtonRand.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRand.Text = "Einstellen Ränder"
        '
        'RibbonCheckBoxVDialog
        '
        Me.RibbonCheckBoxVDialog.Name = "RibbonCheckBoxVDialog"
        Me.RibbonCheckBoxVDialog.Text = "Vorschau ohne Druckerdialog"
        '
        'RibbonCheckBoxAbstand
        '
        Me.RibbonCheckBoxAbstand.Name = "RibbonCheckBoxAbstand"
        Me.RibbonCheckBoxAbstand.Text = "Langtexthöhe / Abstand verringern"
        '
        'RibbonCheckBoxRestartDruck
        '
        Me.RibbonCheckBoxRestartDruck.Name = "RibbonCheckBoxRestartDruck"
        Me.RibbonCheckBoxRestartDruck.Text = "Nach Änderung neu starten"
        Me.RibbonCheckBoxRestartDruck.Visible = False
        '
        'RibbonTabExport
        '
        Me.RibbonTabExport.Groups.Add(Me.RibbonGroup2)
        Me.RibbonTabExport.Name = "RibbonTabExport"
        Me.RibbonTabExport.Text = "Export"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.RibbonButtonPDF)
        Me.RibbonGroup2.Items.Add(Me.RibbonButtonRTF)
        Me.RibbonGroup2.Items.Add(Me.RibbonButtonHTML)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "Export"
        '
        'RibbonButtonRTF
        '
        Me.RibbonButtonRTF.LargeImage = CType(resources.GetObject("RibbonButtonRTF.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonRTF.Name = "RibbonButtonRTF"
        Me.RibbonButtonRTF.SmallImage = CType(resources.GetObject("RibbonButtonRTF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRTF.Text = "Als RTF speichern"
        '
        'RibbonButtonHTML
        '
        Me.RibbonButtonHTML.Enabled = False
        Me.RibbonButtonHTML.LargeImage = CType(resources.GetObject("RibbonButtonHTML.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonHTML.Name = "RibbonButtonHTML"
        Me.RibbonButtonHTML.SmallImage = CType(resources.GetObject("RibbonButtonHTML.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonHTML.Text = "Als HTML speichern"
        Me.RibbonButtonHTML.Visible = False
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        Me.RibbonTopToolBar1.ToolTip = "This is IT"
        '
        'C1Preview
        '
        Me.C1Preview.AvailablePreviewActions = CType(0L, C1.Win.C1Preview.C1PreviewActionFlags)
        Me.C1Preview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Preview.ImageSet = C1.Win.C1Preview.ImageSetEnum.Professional
        Me.C1Preview.Location = New System.Drawing.Point(0, 143)
        Me.C1Preview.Name = "C1Preview"
        Me.C1Preview.PreviewPane.Document = Me.C1Doc
        Me.C1Preview.PreviewPane.HideMargins = C1.Win.C1Preview.HideMarginsFlags.None
        Me.C1Preview.PreviewPane.HistoryOptions.SavedActions = C1.Win.C1Preview.HistorySavedActionsEnum.All
        Me.C1Preview.PreviewPane.IntegrateExternalTools = True
        Me.C1Preview.PreviewPane.MinZoomFactor = 0.1R
        Me.C1Preview.PreviewPane.MouseMode = C1.Win.C1Preview.MouseModeEnum.ZoomIn
        Me.C1Preview.PreviewPane.PrintOptions.CenterPage = False
        Me.C1Preview.PreviewPane.PrintOptions.PageScaling = C1.C1Preview.PageScalingEnum.None
        Me.C1Preview.PreviewPane.TabIndex = 0
        Me.C1Preview.PreviewPane.ToolTip.AutomaticDelay = 1000
        Me.C1Preview.PreviewPane.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.C1Preview.Size = New System.Drawing.Size(1003, 524)
        Me.C1Preview.TabIndex = 7
        Me.C1Preview.Text = "C1PrintPreviewControl1"
        Me.C1ThemeController1.SetTheme(Me.C1Preview, "(default)")
        '
        'C1Preview.ToolBars
        '
        Me.C1Preview.ToolBars.File.Open.Image = CType(resources.GetObject("C1Preview.ToolBars.File.Open.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.File.Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.File.Open.Name = "btnFileOpen"
        Me.C1Preview.ToolBars.File.Open.Size = New System.Drawing.Size(32, 22)
        Me.C1Preview.ToolBars.File.Open.Tag = "C1PreviewActionEnum.FileOpen"
        Me.C1Preview.ToolBars.File.Open.ToolTipText = "Open File"
        Me.C1Preview.ToolBars.File.Open.Visible = False
        Me.C1Preview.ToolBars.File.PageSetup.Image = CType(resources.GetObject("C1Preview.ToolBars.File.PageSetup.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.File.PageSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.File.PageSetup.Name = "btnPageSetup"
        Me.C1Preview.ToolBars.File.PageSetup.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.File.PageSetup.Tag = "C1PreviewActionEnum.PageSetup"
        Me.C1Preview.ToolBars.File.PageSetup.ToolTipText = "Page Setup"
        Me.C1Preview.ToolBars.File.PageSetup.Visible = False
        Me.C1Preview.ToolBars.File.Parameters.Image = CType(resources.GetObject("C1Preview.ToolBars.File.Parameters.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.File.Parameters.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.File.Parameters.Name = "btnParameters"
        Me.C1Preview.ToolBars.File.Parameters.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.File.Parameters.Tag = "C1PreviewActionEnum.Parameters"
        Me.C1Preview.ToolBars.File.Parameters.ToolTipText = "Report Parameters"
        Me.C1Preview.ToolBars.File.Parameters.Visible = False
        Me.C1Preview.ToolBars.File.Print.Image = CType(resources.GetObject("C1Preview.ToolBars.File.Print.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.File.Print.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.File.Print.Name = "btnPrint"
        Me.C1Preview.ToolBars.File.Print.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.File.Print.Tag = "C1PreviewActionEnum.Print"
        Me.C1Preview.ToolBars.File.Print.ToolTipText = "Print"
        Me.C1Preview.ToolBars.File.Print.Visible = False
        Me.C1Preview.ToolBars.File.PrintLayout.Image = CType(resources.GetObject("C1Preview.ToolBars.File.PrintLayout.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.File.PrintLayout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.File.PrintLayout.Name = "btnPrintLayout"
        Me.C1Preview.ToolBars.File.PrintLayout.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.File.PrintLayout.Tag = "C1PreviewActionEnum.PrintLayout"
        Me.C1Preview.ToolBars.File.PrintLayout.ToolTipText = "Print Layout"
        Me.C1Preview.ToolBars.File.PrintLayout.Visible = False
        Me.C1Preview.ToolBars.File.Reflow.Image = CType(resources.GetObject("C1Preview.ToolBars.File.Reflow.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.File.Reflow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.File.Reflow.Name = "btnReflow"
        Me.C1Preview.ToolBars.File.Reflow.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.File.Reflow.Tag = "C1PreviewActionEnum.Reflow"
        Me.C1Preview.ToolBars.File.Reflow.ToolTipText = "Reflow"
        Me.C1Preview.ToolBars.File.Reflow.Visible = False
        Me.C1Preview.ToolBars.File.Save.Image = CType(resources.GetObject("C1Preview.ToolBars.File.Save.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.File.Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.File.Save.Name = "btnFileSave"
        Me.C1Preview.ToolBars.File.Save.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.File.Save.Tag = "C1PreviewActionEnum.FileSave"
        Me.C1Preview.ToolBars.File.Save.ToolTipText = "Save PDF"
        Me.C1Preview.ToolBars.File.Save.Visible = False
        Me.C1Preview.ToolBars.File.Stop.Image = CType(resources.GetObject("C1Preview.ToolBars.File.Stop.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.File.Stop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.File.Stop.Name = "btnStop"
        Me.C1Preview.ToolBars.File.Stop.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.File.Stop.Tag = "C1PreviewActionEnum.Stop"
        Me.C1Preview.ToolBars.File.Stop.ToolTipText = "Stop"
        Me.C1Preview.ToolBars.File.Stop.Visible = False
        Me.C1Preview.ToolBars.Navigation.GoFirst.Image = CType(resources.GetObject("C1Preview.ToolBars.Navigation.GoFirst.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Navigation.GoFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Navigation.GoFirst.Name = "btnGoFirst"
        Me.C1Preview.ToolBars.Navigation.GoFirst.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Navigation.GoFirst.Tag = "C1PreviewActionEnum.GoFirst"
        Me.C1Preview.ToolBars.Navigation.GoFirst.ToolTipText = "Go To First Page"
        Me.C1Preview.ToolBars.Navigation.GoFirst.Visible = False
        Me.C1Preview.ToolBars.Navigation.GoLast.Image = CType(resources.GetObject("C1Preview.ToolBars.Navigation.GoLast.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Navigation.GoLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Navigation.GoLast.Name = "btnGoLast"
        Me.C1Preview.ToolBars.Navigation.GoLast.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Navigation.GoLast.Tag = "C1PreviewActionEnum.GoLast"
        Me.C1Preview.ToolBars.Navigation.GoLast.ToolTipText = "Go To Last Page"
        Me.C1Preview.ToolBars.Navigation.GoLast.Visible = False
        Me.C1Preview.ToolBars.Navigation.GoNext.Image = CType(resources.GetObject("C1Preview.ToolBars.Navigation.GoNext.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Navigation.GoNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Navigation.GoNext.Name = "btnGoNext"
        Me.C1Preview.ToolBars.Navigation.GoNext.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Navigation.GoNext.Tag = "C1PreviewActionEnum.GoNext"
        Me.C1Preview.ToolBars.Navigation.GoNext.ToolTipText = "Go To Next Page"
        Me.C1Preview.ToolBars.Navigation.GoNext.Visible = False
        Me.C1Preview.ToolBars.Navigation.GoPrev.Image = CType(resources.GetObject("C1Preview.ToolBars.Navigation.GoPrev.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Navigation.GoPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Navigation.GoPrev.Name = "btnGoPrev"
        Me.C1Preview.ToolBars.Navigation.GoPrev.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Navigation.GoPrev.Tag = "C1PreviewActionEnum.GoPrev"
        Me.C1Preview.ToolBars.Navigation.GoPrev.ToolTipText = "Go To Previous Page"
        Me.C1Preview.ToolBars.Navigation.GoPrev.Visible = False
        Me.C1Preview.ToolBars.Navigation.HistoryNext.Image = CType(resources.GetObject("C1Preview.ToolBars.Navigation.HistoryNext.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Navigation.HistoryNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Navigation.HistoryNext.Name = "btnHistoryNext"
        Me.C1Preview.ToolBars.Navigation.HistoryNext.Size = New System.Drawing.Size(32, 22)
        Me.C1Preview.ToolBars.Navigation.HistoryNext.Tag = "C1PreviewActionEnum.HistoryNext"
        Me.C1Preview.ToolBars.Navigation.HistoryNext.ToolTipText = "Next View"
        Me.C1Preview.ToolBars.Navigation.HistoryNext.Visible = False
        Me.C1Preview.ToolBars.Navigation.HistoryPrev.Image = CType(resources.GetObject("C1Preview.ToolBars.Navigation.HistoryPrev.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Navigation.HistoryPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Navigation.HistoryPrev.Name = "btnHistoryPrev"
        Me.C1Preview.ToolBars.Navigation.HistoryPrev.Size = New System.Drawing.Size(32, 22)
        Me.C1Preview.ToolBars.Navigation.HistoryPrev.Tag = "C1PreviewActionEnum.HistoryPrev"
        Me.C1Preview.ToolBars.Navigation.HistoryPrev.ToolTipText = "Previous View"
        Me.C1Preview.ToolBars.Navigation.HistoryPrev.Visible = False
        Me.C1Preview.ToolBars.Navigation.LblOfPages.Name = "lblOfPages"
        Me.C1Preview.ToolBars.Navigation.LblOfPages.Size = New System.Drawing.Size(27, 22)
        Me.C1Preview.ToolBars.Navigation.LblOfPages.Tag = "C1PreviewActionEnum.GoPageCount"
        Me.C1Preview.ToolBars.Navigation.LblOfPages.Text = "of 0"
        Me.C1Preview.ToolBars.Navigation.LblOfPages.Visible = False
        Me.C1Preview.ToolBars.Navigation.LblPage.Name = "lblPage"
        Me.C1Preview.ToolBars.Navigation.LblPage.Size = New System.Drawing.Size(33, 22)
        Me.C1Preview.ToolBars.Navigation.LblPage.Tag = "C1PreviewActionEnum.GoPageLabel"
        Me.C1Preview.ToolBars.Navigation.LblPage.Text = "Page"
        Me.C1Preview.ToolBars.Navigation.LblPage.Visible = False
        Me.C1Preview.ToolBars.Navigation.NavigationPane.Image = CType(resources.GetObject("C1Preview.ToolBars.Navigation.NavigationPane.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Navigation.NavigationPane.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Navigation.NavigationPane.Name = "btnNavigationPane"
        Me.C1Preview.ToolBars.Navigation.NavigationPane.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Navigation.NavigationPane.Tag = "C1PreviewActionEnum.NavigationPane"
        Me.C1Preview.ToolBars.Navigation.NavigationPane.ToolTipText = "Navigation Pane"
        Me.C1Preview.ToolBars.Navigation.NavigationPane.Visible = False
        Me.C1Preview.ToolBars.Navigation.PageNo.Name = "txtPageNo"
        Me.C1Preview.ToolBars.Navigation.PageNo.Size = New System.Drawing.Size(34, 25)
        Me.C1Preview.ToolBars.Navigation.PageNo.Tag = "C1PreviewActionEnum.GoPageNumber"
        Me.C1Preview.ToolBars.Navigation.PageNo.Text = "1"
        Me.C1Preview.ToolBars.Navigation.PageNo.Visible = False
        Me.C1Preview.ToolBars.Navigation.ToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.C1Preview.ToolBars.Navigation.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.C1Preview.ToolBars.Navigation.NavigationPane, Me.C1Preview.ToolBars.Navigation.GoFirst, Me.C1Preview.ToolBars.Navigation.GoPrev, Me.C1Preview.ToolBars.Navigation.LblPage, Me.C1Preview.ToolBars.Navigation.PageNo, Me.C1Preview.ToolBars.Navigation.LblOfPages, Me.C1Preview.ToolBars.Navigation.GoNext, Me.C1Preview.ToolBars.Navigation.GoLast, Me.C1Preview.ToolBars.Navigation.HistoryPrev, Me.C1Preview.ToolBars.Navigation.HistoryNext})
        Me.C1Preview.ToolBars.Navigation.ToolStrip.Location = New System.Drawing.Point(225, 0)
        Me.C1Preview.ToolBars.Navigation.ToolStrip.Name = "navigationStrip"
        Me.C1Preview.ToolBars.Navigation.ToolStrip.Size = New System.Drawing.Size(24, 25)
        Me.C1Preview.ToolBars.Navigation.ToolStrip.TabIndex = 2
        Me.C1Preview.ToolBars.Navigation.ToolStrip.Visible = False
        Me.C1Preview.ToolBars.Navigation.ToolTipPageNo = Nothing
        Me.C1Preview.ToolBars.Page.Continuous.Image = CType(resources.GetObject("C1Preview.ToolBars.Page.Continuous.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Page.Continuous.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Page.Continuous.Name = "btnPageContinuous"
        Me.C1Preview.ToolBars.Page.Continuous.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Page.Continuous.Tag = "C1PreviewActionEnum.PageContinuous"
        Me.C1Preview.ToolBars.Page.Continuous.ToolTipText = "Continuous View"
        Me.C1Preview.ToolBars.Page.Continuous.Visible = False
        Me.C1Preview.ToolBars.Page.Facing.Image = CType(resources.GetObject("C1Preview.ToolBars.Page.Facing.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Page.Facing.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Page.Facing.Name = "btnPageFacing"
        Me.C1Preview.ToolBars.Page.Facing.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Page.Facing.Tag = "C1PreviewActionEnum.PageFacing"
        Me.C1Preview.ToolBars.Page.Facing.ToolTipText = "Pages Facing View"
        Me.C1Preview.ToolBars.Page.Facing.Visible = False
        Me.C1Preview.ToolBars.Page.FacingContinuous.Image = CType(resources.GetObject("C1Preview.ToolBars.Page.FacingContinuous.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Page.FacingContinuous.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Page.FacingContinuous.Name = "btnPageFacingContinuous"
        Me.C1Preview.ToolBars.Page.FacingContinuous.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Page.FacingContinuous.Tag = "C1PreviewActionEnum.PageFacingContinuous"
        Me.C1Preview.ToolBars.Page.FacingContinuous.ToolTipText = "Pages Facing Continuous View"
        Me.C1Preview.ToolBars.Page.FacingContinuous.Visible = False
        Me.C1Preview.ToolBars.Page.Single.Image = CType(resources.GetObject("C1Preview.ToolBars.Page.Single.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Page.Single.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Page.Single.Name = "btnPageSingle"
        Me.C1Preview.ToolBars.Page.Single.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Page.Single.Tag = "C1PreviewActionEnum.PageSingle"
        Me.C1Preview.ToolBars.Page.Single.ToolTipText = "Single Page View"
        Me.C1Preview.ToolBars.Page.Single.Visible = False
        Me.C1Preview.ToolBars.Search.CloseSearch.Image = CType(resources.GetObject("C1Preview.ToolBars.Search.CloseSearch.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Search.CloseSearch.Name = "btnCloseSearch"
        Me.C1Preview.ToolBars.Search.CloseSearch.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Search.CloseSearch.Tag = "C1PreviewActionEnum.CloseSearch"
        Me.C1Preview.ToolBars.Search.CloseSearch.ToolTipText = "Close"
        Me.C1Preview.ToolBars.Search.CloseSearch.Visible = False
        Me.C1Preview.ToolBars.Search.MatchCase.Name = "btnMatchCase"
        Me.C1Preview.ToolBars.Search.MatchCase.Size = New System.Drawing.Size(73, 22)
        Me.C1Preview.ToolBars.Search.MatchCase.Tag = "C1PreviewActionEnum.MatchCase"
        Me.C1Preview.ToolBars.Search.MatchCase.Text = "Match Case"
        Me.C1Preview.ToolBars.Search.MatchCase.ToolTipText = "Search with case sensitivity"
        Me.C1Preview.ToolBars.Search.MatchCase.Visible = False
        Me.C1Preview.ToolBars.Search.MatchWholeWord.Name = "btnMatchWholeWord"
        Me.C1Preview.ToolBars.Search.MatchWholeWord.Size = New System.Drawing.Size(77, 22)
        Me.C1Preview.ToolBars.Search.MatchWholeWord.Tag = "C1PreviewActionEnum.MatchWholeWord"
        Me.C1Preview.ToolBars.Search.MatchWholeWord.Text = "Whole Word"
        Me.C1Preview.ToolBars.Search.MatchWholeWord.ToolTipText = "Match whole word only"
        Me.C1Preview.ToolBars.Search.MatchWholeWord.Visible = False
        Me.C1Preview.ToolBars.Search.SearchLabel.Name = "lblSearch"
        Me.C1Preview.ToolBars.Search.SearchLabel.Size = New System.Drawing.Size(33, 22)
        Me.C1Preview.ToolBars.Search.SearchLabel.Tag = "C1PreviewActionEnum.SearchLabel"
        Me.C1Preview.ToolBars.Search.SearchLabel.Text = "Find:"
        Me.C1Preview.ToolBars.Search.SearchLabel.Visible = False
        Me.C1Preview.ToolBars.Search.SearchNext.Image = CType(resources.GetObject("C1Preview.ToolBars.Search.SearchNext.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Search.SearchNext.Name = "btnSearchNext"
        Me.C1Preview.ToolBars.Search.SearchNext.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Search.SearchNext.Tag = "C1PreviewActionEnum.SearchNext"
        Me.C1Preview.ToolBars.Search.SearchNext.ToolTipText = "Search Next"
        Me.C1Preview.ToolBars.Search.SearchNext.Visible = False
        Me.C1Preview.ToolBars.Search.SearchPrevious.Image = CType(resources.GetObject("C1Preview.ToolBars.Search.SearchPrevious.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Search.SearchPrevious.Name = "btnSearchPrevious"
        Me.C1Preview.ToolBars.Search.SearchPrevious.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Search.SearchPrevious.Tag = "C1PreviewActionEnum.SearchPrevious"
        Me.C1Preview.ToolBars.Search.SearchPrevious.ToolTipText = "Search Previous"
        Me.C1Preview.ToolBars.Search.SearchPrevious.Visible = False
        Me.C1Preview.ToolBars.Search.SearchText.Name = "txtSearchText"
        Me.C1Preview.ToolBars.Search.SearchText.Size = New System.Drawing.Size(200, 25)
        Me.C1Preview.ToolBars.Search.SearchText.Tag = "C1PreviewActionEnum.SearchText"
        Me.C1Preview.ToolBars.Search.SearchText.Visible = False
        Me.C1Preview.ToolBars.Search.ToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.C1Preview.ToolBars.Search.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.C1Preview.ToolBars.Search.SearchLabel, Me.C1Preview.ToolBars.Search.SearchText, Me.C1Preview.ToolBars.Search.SearchNext, Me.C1Preview.ToolBars.Search.SearchPrevious, Me.C1Preview.ToolBars.Search.MatchCase, Me.C1Preview.ToolBars.Search.MatchWholeWord, Me.C1Preview.ToolBars.Search.CloseSearch})
        Me.C1Preview.ToolBars.Search.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.C1Preview.ToolBars.Search.ToolStrip.Name = "searchStrip"
        Me.C1Preview.ToolBars.Search.ToolStrip.Size = New System.Drawing.Size(444, 25)
        Me.C1Preview.ToolBars.Search.ToolStrip.TabIndex = 6
        Me.C1Preview.ToolBars.Search.ToolStrip.Tag = "C1PreviewSearchToolStrip"
        Me.C1Preview.ToolBars.Search.ToolStrip.Visible = False
        Me.C1Preview.ToolBars.Text.Find.Image = CType(resources.GetObject("C1Preview.ToolBars.Text.Find.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Text.Find.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Text.Find.Margin = New System.Windows.Forms.Padding(8, 1, 0, 2)
        Me.C1Preview.ToolBars.Text.Find.Name = "btnFind"
        Me.C1Preview.ToolBars.Text.Find.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Text.Find.Tag = "C1PreviewActionEnum.Find"
        Me.C1Preview.ToolBars.Text.Find.ToolTipText = "Find Text"
        Me.C1Preview.ToolBars.Text.Find.Visible = False
        Me.C1Preview.ToolBars.Text.Hand.Image = CType(resources.GetObject("C1Preview.ToolBars.Text.Hand.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Text.Hand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Text.Hand.Name = "btnHandTool"
        Me.C1Preview.ToolBars.Text.Hand.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Text.Hand.Tag = "C1PreviewActionEnum.HandTool"
        Me.C1Preview.ToolBars.Text.Hand.ToolTipText = "Hand Tool"
        Me.C1Preview.ToolBars.Text.Hand.Visible = False
        Me.C1Preview.ToolBars.Text.SelectText.Image = CType(resources.GetObject("C1Preview.ToolBars.Text.SelectText.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Text.SelectText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Text.SelectText.Name = "btnSelectTextTool"
        Me.C1Preview.ToolBars.Text.SelectText.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Text.SelectText.Tag = "C1PreviewActionEnum.SelectTextTool"
        Me.C1Preview.ToolBars.Text.SelectText.ToolTipText = "Text Select Tool"
        Me.C1Preview.ToolBars.Text.SelectText.Visible = False
        Me.C1Preview.ToolBars.Zoom.DropZoomFactor.Name = "dropZoomFactor"
        Me.C1Preview.ToolBars.Zoom.DropZoomFactor.Size = New System.Drawing.Size(13, 22)
        Me.C1Preview.ToolBars.Zoom.DropZoomFactor.Tag = "C1PreviewActionEnum.ZoomFactor"
        Me.C1Preview.ToolBars.Zoom.DropZoomFactor.Visible = False
        Me.C1Preview.ToolBars.Zoom.ToolTipToolZoomIn = Nothing
        Me.C1Preview.ToolBars.Zoom.ToolTipToolZoomOut = Nothing
        Me.C1Preview.ToolBars.Zoom.ToolTipZoomFactor = Nothing
        Me.C1Preview.ToolBars.Zoom.ZoomFactor.Name = "txtZoomFactor"
        Me.C1Preview.ToolBars.Zoom.ZoomFactor.Size = New System.Drawing.Size(34, 25)
        Me.C1Preview.ToolBars.Zoom.ZoomFactor.Tag = "C1PreviewActionEnum.ZoomFactor"
        Me.C1Preview.ToolBars.Zoom.ZoomFactor.Text = "100%"
        Me.C1Preview.ToolBars.Zoom.ZoomFactor.Visible = False
        Me.C1Preview.ToolBars.Zoom.ZoomIn.Image = CType(resources.GetObject("C1Preview.ToolBars.Zoom.ZoomIn.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Zoom.ZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Zoom.ZoomIn.Name = "btnZoomIn"
        Me.C1Preview.ToolBars.Zoom.ZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Zoom.ZoomIn.Tag = "C1PreviewActionEnum.ZoomIn"
        Me.C1Preview.ToolBars.Zoom.ZoomIn.ToolTipText = "Zoom In"
        Me.C1Preview.ToolBars.Zoom.ZoomIn.Visible = False
        Me.C1Preview.ToolBars.Zoom.ZoomInTool.Image = CType(resources.GetObject("C1Preview.ToolBars.Zoom.ZoomInTool.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Zoom.ZoomInTool.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Zoom.ZoomInTool.Name = "itemZoomInTool"
        Me.C1Preview.ToolBars.Zoom.ZoomInTool.Size = New System.Drawing.Size(154, 22)
        Me.C1Preview.ToolBars.Zoom.ZoomInTool.Tag = "C1PreviewActionEnum.ZoomInTool"
        Me.C1Preview.ToolBars.Zoom.ZoomInTool.Text = "Zoom In Tool"
        Me.C1Preview.ToolBars.Zoom.ZoomOut.Image = CType(resources.GetObject("C1Preview.ToolBars.Zoom.ZoomOut.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Zoom.ZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Zoom.ZoomOut.Name = "btnZoomOut"
        Me.C1Preview.ToolBars.Zoom.ZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.C1Preview.ToolBars.Zoom.ZoomOut.Tag = "C1PreviewActionEnum.ZoomOut"
        Me.C1Preview.ToolBars.Zoom.ZoomOut.ToolTipText = "Zoom Out"
        Me.C1Preview.ToolBars.Zoom.ZoomOut.Visible = False
        Me.C1Preview.ToolBars.Zoom.ZoomOutTool.Image = CType(resources.GetObject("C1Preview.ToolBars.Zoom.ZoomOutTool.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Zoom.ZoomOutTool.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Zoom.ZoomOutTool.Name = "itemZoomOutTool"
        Me.C1Preview.ToolBars.Zoom.ZoomOutTool.Size = New System.Drawing.Size(154, 22)
        Me.C1Preview.ToolBars.Zoom.ZoomOutTool.Tag = "C1PreviewActionEnum.ZoomOutTool"
        Me.C1Preview.ToolBars.Zoom.ZoomOutTool.Text = "Zoom Out Tool"
        Me.C1Preview.ToolBars.Zoom.ZoomTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.C1Preview.ToolBars.Zoom.ZoomInTool, Me.C1Preview.ToolBars.Zoom.ZoomOutTool})
        Me.C1Preview.ToolBars.Zoom.ZoomTool.Image = CType(resources.GetObject("C1Preview.ToolBars.Zoom.ZoomTool.Image"), System.Drawing.Image)
        Me.C1Preview.ToolBars.Zoom.ZoomTool.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1Preview.ToolBars.Zoom.ZoomTool.Name = "btnZoomTool"
        Me.C1Preview.ToolBars.Zoom.ZoomTool.Size = New System.Drawing.Size(32, 22)
        Me.C1Preview.ToolBars.Zoom.ZoomTool.Tag = "C1PreviewActionEnum.ZoomInTool"
        Me.C1Preview.ToolBars.Zoom.ZoomTool.ToolTipText = "Zoom In Tool"
        Me.C1Preview.ToolBars.Zoom.ZoomTool.Visible = False
        '
        'C1Doc
        '
        Me.C1Doc.DocumentInfo.Creator = "C1Reports Engine version 4.6.20111.54307"
        Me.C1Doc.EmfType = System.Drawing.Imaging.EmfType.EmfOnly
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiToolStripMenuItem, Me.OptionenToolStripMenuItem})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(1003, 24)
        Me.mnuMain.TabIndex = 10
        Me.mnuMain.Text = "MenuStrip1"
        Me.C1ThemeController1.SetTheme(Me.mnuMain, "(default)")
        Me.mnuMain.Visible = False
        '
        'DateiToolStripMenuItem
        '
        Me.DateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SpeichernAlsPDFToolStripMenuItem, Me.SpeichernAlsHTMLToolStripMenuItem, Me.SpeichernAlsRTFToolStripMenuItem, Me.ToolStripMenuItem1, Me.DruckenToolStripMenuItem, Me.ToolStripMenuItem2, Me.BeendenToolStripMenuItem})
        Me.DateiToolStripMenuItem.Name = "DateiToolStripMenuItem"
        Me.DateiToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.DateiToolStripMenuItem.Text = "&Datei"
        '
        'SpeichernAlsPDFToolStripMenuItem
        '
        Me.SpeichernAlsPDFToolStripMenuItem.Name = "SpeichernAlsPDFToolStripMenuItem"
        Me.SpeichernAlsPDFToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.SpeichernAlsPDFToolStripMenuItem.Text = "&Speichern als PDF ..."
        '
        'SpeichernAlsHTMLToolStripMenuItem
        '
        Me.SpeichernAlsHTMLToolStripMenuItem.Name = "SpeichernAlsHTMLToolStripMenuItem"
        Me.SpeichernAlsHTMLToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.SpeichernAlsHTMLToolStripMenuItem.Text = "Speichern als HTML ..."
        '
        'SpeichernAlsRTFToolStripMenuItem
        '
        Me.SpeichernAlsRTFToolStripMenuItem.Name = "SpeichernAlsRTFToolStripMenuItem"
        Me.SpeichernAlsRTFToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.SpeichernAlsRTFToolStripMenuItem.Text = "Speichern als RTF ..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(187, 6)
        '
        'DruckenToolStripMenuItem
        '
        Me.DruckenToolStripMenuItem.Name = "DruckenToolStripMenuItem"
        Me.DruckenToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.DruckenToolStripMenuItem.Text = "&Drucken"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(187, 6)
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.BeendenToolStripMenuItem.Text = "&Beenden"
        '
        'OptionenToolStripMenuItem
        '
        Me.OptionenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EinstellenUntererRandToolStripMenuItem, Me.ToolStripSeparator1, Me.VorschauOhneDialogToolStripMenuItem, Me.ToolStripMenuItem3, Me.AcrobatReaderNachPDFStartenToolStripMenuItem, Me.TextToolStripMenuItem, Me.XLSDateiNachAusgabeAnzeigenToolStripMenuItem})
        Me.OptionenToolStripMenuItem.Name = "OptionenToolStripMenuItem"
        Me.OptionenToolStripMenuItem.Size = New System.Drawing.Size(69, 20)
        Me.OptionenToolStripMenuItem.Text = "&Optionen"
        '
        'EinstellenUntererRandToolStripMenuItem
        '
        Me.EinstellenUntererRandToolStripMenuItem.Name = "EinstellenUntererRandToolStripMenuItem"
        Me.EinstellenUntererRandToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.EinstellenUntererRandToolStripMenuItem.Text = "&Einstellen unterer Rand"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(252, 6)
        '
        'VorschauOhneDialogToolStripMenuItem
        '
        Me.VorschauOhneDialogToolStripMenuItem.Name = "VorschauOhneDialogToolStripMenuItem"
        Me.VorschauOhneDialogToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.VorschauOhneDialogToolStripMenuItem.Text = "Vorschau ohne Dialog"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(252, 6)
        '
        'AcrobatReaderNachPDFStartenToolStripMenuItem
        '
        Me.AcrobatReaderNachPDFStartenToolStripMenuItem.Name = "AcrobatReaderNachPDFStartenToolStripMenuItem"
        Me.AcrobatReaderNachPDFStartenToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.AcrobatReaderNachPDFStartenToolStripMenuItem.Text = "PDF-Datei nach Ausgabe anzeigen"
        '
        'TextToolStripMenuItem
        '
        Me.TextToolStripMenuItem.Name = "TextToolStripMenuItem"
        Me.TextToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.TextToolStripMenuItem.Text = "RTF-Datei nach Ausgabe anzeigen"
        Me.TextToolStripMenuItem.Visible = False
        '
        'XLSDateiNachAusgabeAnzeigenToolStripMenuItem
        '
        Me.XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Name = "XLSDateiNachAusgabeAnzeigenToolStripMenuItem"
        Me.XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Text = "XLS-Datei nach Ausgabe anzeigen"
        Me.XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Visible = False
        '
        'Axbp_HE
        '
        Me.Axbp_HE.Enabled = True
        Me.Axbp_HE.Location = New System.Drawing.Point(878, 590)
        Me.Axbp_HE.Name = "Axbp_HE"
        Me.Axbp_HE.OcxState = CType(resources.GetObject("Axbp_HE.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Axbp_HE.Size = New System.Drawing.Size(60, 66)
        Me.Axbp_HE.TabIndex = 5
        Me.Axbp_HE.Visible = False
        '
        'sbMain
        '
        Me.sbMain.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.sbMain.LeftPaneItems.Add(Me.rlblStatusBarText)
        Me.sbMain.Location = New System.Drawing.Point(0, 645)
        Me.sbMain.Name = "sbMain"
        Me.sbMain.RightPaneItems.Add(Me.ribbonToggleGroup1)
        Me.sbMain.RightPaneItems.Add(Me.ribbonSeparator9)
        Me.sbMain.RightPaneItems.Add(Me.rlblZoom)
        Me.sbMain.RightPaneItems.Add(Me.rtbZoom)
        Me.sbMain.Size = New System.Drawing.Size(1003, 22)
        Me.C1ThemeController1.SetTheme(Me.sbMain, "(default)")
        '
        'rlblStatusBarText
        '
        Me.rlblStatusBarText.Name = "rlblStatusBarText"
        '
        'ribbonToggleGroup1
        '
        Me.ribbonToggleGroup1.Items.Add(Me.rbtnViewSinglePage)
        Me.ribbonToggleGroup1.Items.Add(Me.rbtnViewContinuous)
        Me.ribbonToggleGroup1.Items.Add(Me.rbtnViewPagesFacing)
        Me.ribbonToggleGroup1.Items.Add(Me.rbtnViewPagesFacingContinuous)
        Me.ribbonToggleGroup1.Name = "ribbonToggleGroup1"
        '
        'rbtnViewSinglePage
        '
        Me.rbtnViewSinglePage.Name = "rbtnViewSinglePage"
        Me.rbtnViewSinglePage.SmallImage = CType(resources.GetObject("rbtnViewSinglePage.SmallImage"), System.Drawing.Image)
        Me.rbtnViewSinglePage.ToolTip = "Eine Seite"
        '
        'rbtnViewContinuous
        '
        Me.rbtnViewContinuous.Name = "rbtnViewContinuous"
        Me.rbtnViewContinuous.SmallImage = CType(resources.GetObject("rbtnViewContinuous.SmallImage"), System.Drawing.Image)
        Me.rbtnViewContinuous.ToolTip = "Fortlaufend"
        '
        'rbtnViewPagesFacing
        '
        Me.rbtnViewPagesFacing.Name = "rbtnViewPagesFacing"
        Me.rbtnViewPagesFacing.SmallImage = CType(resources.GetObject("rbtnViewPagesFacing.SmallImage"), System.Drawing.Image)
        Me.rbtnViewPagesFacing.ToolTip = "Zwei Seiten"
        '
        'rbtnViewPagesFacingContinuous
        '
        Me.rbtnViewPagesFacingContinuous.Name = "rbtnViewPagesFacingContinuous"
        Me.rbtnViewPagesFacingContinuous.SmallImage = CType(resources.GetObject("rbtnViewPagesFacingContinuous.SmallImage"), System.Drawing.Image)
        Me.rbtnViewPagesFacingContinuous.ToolTip = "Zwei Seiten fortlaufend"
        '
        'ribbonSeparator9
        '
        Me.ribbonSeparator9.Name = "ribbonSeparator9"
        '
        'rlblZoom
        '
        Me.rlblZoom.Name = "rlblZoom"
        Me.rlblZoom.Text = "100%"
        '
        'rtbZoom
        '
        Me.rtbZoom.Maximum = 1000
        Me.rtbZoom.Minimum = 10
        Me.rtbZoom.Name = "rtbZoom"
        Me.rtbZoom.StepFrequency = 10
        Me.rtbZoom.ToolTip = "Zoom"
        Me.rtbZoom.Value = 10
        '
        'frmPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1003, 667)
        Me.Controls.Add(Me.sbMain)
        Me.Controls.Add(Me.C1Preview)
        Me.Controls.Add(Me.rbnMain)
        Me.Controls.Add(Me.Axbp_HE)
        Me.Controls.Add(Me.mnuMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmPreview"
        Me.Text = "Druckvorschau"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Custom
        CType(Me.rbnMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Preview.PreviewPane, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Preview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Preview.ResumeLayout(False)
        Me.C1Preview.PerformLayout()
        CType(Me.C1Doc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        CType(Me.Axbp_HE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
