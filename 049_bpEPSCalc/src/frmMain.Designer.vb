<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
  Inherits C1.Win.C1Ribbon.C1RibbonForm

  'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
      CleanUp()
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Wird vom Windows Form-Designer benötigt.
  Private components As System.ComponentModel.IContainer

  'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
  'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
  'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
    Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
    Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
    Me.RibbonExit = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonFileMenuOpen = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
    Me.RibbonFileMenuExportExcelAs = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonSplitPrint = New C1.Win.C1Ribbon.RibbonSplitButton()
    Me.RibbonFileMenuPrint = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonFileMenuPreview = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
    Me.RibbonFileMenuExit = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
    Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
    Me.rmnuRibbonMenuHelp = New C1.Win.C1Ribbon.RibbonMenu()
    Me.RibbonButtonInfoEPSCalc = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
    Me.RibbonTabApplication = New C1.Win.C1Ribbon.RibbonTab()
    Me.RibbonGroupClipboard = New C1.Win.C1Ribbon.RibbonGroup()
    Me.RibbonCut = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonCopy = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonPaste = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonGroupEdit = New C1.Win.C1Ribbon.RibbonGroup()
    Me.RibbonDelete = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonMenuSearch = New C1.Win.C1Ribbon.RibbonMenu()
    Me.RibbonSearch = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonSearchAgain = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
    Me.RibbonQuickSearch = New C1.Win.C1Ribbon.RibbonTextBox()
    Me.RibbonGroupPrint = New C1.Win.C1Ribbon.RibbonGroup()
    Me.RibbonButtonPrint = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonButtonPreview = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonExportExcelAs = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonTabData = New C1.Win.C1Ribbon.RibbonTab()
    Me.RibbonGroupCommon = New C1.Win.C1Ribbon.RibbonGroup()
    Me.RibbonCheckBoxViewBkdn = New C1.Win.C1Ribbon.RibbonCheckBox()
    Me.RibbonCheckEdit = New C1.Win.C1Ribbon.RibbonCheckBox()
    Me.RibbonGroupRow = New C1.Win.C1Ribbon.RibbonGroup()
    Me.RibbonButtonRowInsert = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonButtonRowDelete = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonGroupData = New C1.Win.C1Ribbon.RibbonGroup()
    Me.RibbonButtonEditEP = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonButtonBidderHint = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonTabView = New C1.Win.C1Ribbon.RibbonTab()
    Me.RibbonGroupColor = New C1.Win.C1Ribbon.RibbonGroup()
    Me.RibbonMenuOptions = New C1.Win.C1Ribbon.RibbonMenu()
    Me.RibbonButtonCaptions = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonButtonTableProps = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonButtonOriginalTableProps = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonButtonBackgroundCheapest = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonButtonBackgroundHighest = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonButtonBackgroundBkdn = New C1.Win.C1Ribbon.RibbonButton()
    Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.C1ComboBoxRanges = New C1.Win.C1Input.C1ComboBox()
    Me.C1LabelFormulas = New C1.Win.C1Input.C1Label()
    Me.C1TextBoxCellValue = New C1.Win.C1Input.C1TextBox()
    Me._Flex = New bp_FlexCalcGrid.FlexCalcGrid()
    Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
    Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
    CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.Panel1.SuspendLayout()
    CType(Me.C1ComboBoxRanges, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.C1LabelFormulas, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.C1TextBoxCellValue, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me._Flex, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'C1Ribbon1
    '
    Me.C1Ribbon1.AllowContextMenu = False
    Me.C1Ribbon1.AllowMinimize = False
    Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu1
    Me.C1Ribbon1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
    Me.C1Ribbon1.BottomToolBarHolder = Me.RibbonBottomToolBar1
    Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
    Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
    Me.C1Ribbon1.Name = "C1Ribbon1"
    Me.C1Ribbon1.QatHolder = Me.RibbonQat1
    Me.C1Ribbon1.Size = New System.Drawing.Size(1075, 143)
    Me.C1Ribbon1.Tabs.Add(Me.RibbonTabApplication)
    Me.C1Ribbon1.Tabs.Add(Me.RibbonTabData)
    Me.C1Ribbon1.Tabs.Add(Me.RibbonTabView)
    Me.C1ThemeController1.SetTheme(Me.C1Ribbon1, "(default)")
    Me.C1Ribbon1.TopToolBarHolder = Me.RibbonTopToolBar1
    '
    'RibbonApplicationMenu1
    '
    Me.RibbonApplicationMenu1.BottomPaneItems.Add(Me.RibbonExit)
    Me.RibbonApplicationMenu1.Description = "Datei"
    Me.RibbonApplicationMenu1.DropDownWidth = 400
    Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonFileMenuOpen)
    Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonSeparator5)
    Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonFileMenuExportExcelAs)
    Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonSplitPrint)
    Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonSeparator3)
    Me.RibbonApplicationMenu1.LeftPaneItems.Add(Me.RibbonFileMenuExit)
    Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
    Me.RibbonApplicationMenu1.Text = "Datei"
    Me.RibbonApplicationMenu1.ToolTip = "Datei"
    '
    'RibbonExit
    '
    Me.RibbonExit.Name = "RibbonExit"
    Me.RibbonExit.ShortcutKeyDisplayString = "Ctrl+X"
    Me.RibbonExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
    Me.RibbonExit.SmallImage = CType(resources.GetObject("RibbonExit.SmallImage"), System.Drawing.Image)
    Me.RibbonExit.SupportedGroupSizing = CType(1, C1.Win.C1Ribbon.SupportedGroupSizing)
    Me.RibbonExit.Text = "Schließen"
    '
    'RibbonFileMenuOpen
    '
    Me.RibbonFileMenuOpen.LargeImage = CType(resources.GetObject("RibbonFileMenuOpen.LargeImage"), System.Drawing.Image)
    Me.RibbonFileMenuOpen.Name = "RibbonFileMenuOpen"
    Me.RibbonFileMenuOpen.SmallImage = CType(resources.GetObject("RibbonFileMenuOpen.SmallImage"), System.Drawing.Image)
    Me.RibbonFileMenuOpen.Text = "Öffnen"
    Me.RibbonFileMenuOpen.Visible = False
    '
    'RibbonSeparator5
    '
    Me.RibbonSeparator5.Name = "RibbonSeparator5"
    Me.RibbonSeparator5.Visible = False
    '
    'RibbonFileMenuExportExcelAs
    '
    Me.RibbonFileMenuExportExcelAs.LargeImage = CType(resources.GetObject("RibbonFileMenuExportExcelAs.LargeImage"), System.Drawing.Image)
    Me.RibbonFileMenuExportExcelAs.Name = "RibbonFileMenuExportExcelAs"
    Me.RibbonFileMenuExportExcelAs.SmallImage = CType(resources.GetObject("RibbonFileMenuExportExcelAs.SmallImage"), System.Drawing.Image)
    Me.RibbonFileMenuExportExcelAs.Text = "Export als Excel"
    '
    'RibbonSplitPrint
    '
    Me.RibbonSplitPrint.Items.Add(Me.RibbonFileMenuPrint)
    Me.RibbonSplitPrint.Items.Add(Me.RibbonFileMenuPreview)
    Me.RibbonSplitPrint.Name = "RibbonSplitPrint"
    Me.RibbonSplitPrint.Text = "Drucken"
    Me.RibbonSplitPrint.Visible = False
    '
    'RibbonFileMenuPrint
    '
    Me.RibbonFileMenuPrint.LargeImage = CType(resources.GetObject("RibbonFileMenuPrint.LargeImage"), System.Drawing.Image)
    Me.RibbonFileMenuPrint.Name = "RibbonFileMenuPrint"
    Me.RibbonFileMenuPrint.SmallImage = CType(resources.GetObject("RibbonFileMenuPrint.SmallImage"), System.Drawing.Image)
    Me.RibbonFileMenuPrint.SupportedGroupSizing = CType(1, C1.Win.C1Ribbon.SupportedGroupSizing)
    Me.RibbonFileMenuPrint.Text = "Drucken"
    '
    'RibbonFileMenuPreview
    '
    Me.RibbonFileMenuPreview.LargeImage = CType(resources.GetObject("RibbonFileMenuPreview.LargeImage"), System.Drawing.Image)
    Me.RibbonFileMenuPreview.Name = "RibbonFileMenuPreview"
    Me.RibbonFileMenuPreview.Text = "Seitenvorschau"
    '
    'RibbonSeparator3
    '
    Me.RibbonSeparator3.Name = "RibbonSeparator3"
    '
    'RibbonFileMenuExit
    '
    Me.RibbonFileMenuExit.LargeImage = CType(resources.GetObject("RibbonFileMenuExit.LargeImage"), System.Drawing.Image)
    Me.RibbonFileMenuExit.Name = "RibbonFileMenuExit"
    Me.RibbonFileMenuExit.ShortcutKeyDisplayString = "Ctrl+X"
    Me.RibbonFileMenuExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
    Me.RibbonFileMenuExit.SmallImage = CType(resources.GetObject("RibbonFileMenuExit.SmallImage"), System.Drawing.Image)
    Me.RibbonFileMenuExit.Text = "Schließen"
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
    Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonButtonInfoEPSCalc)
    Me.rmnuRibbonMenuHelp.Name = "rmnuRibbonMenuHelp"
    Me.rmnuRibbonMenuHelp.SmallImage = CType(resources.GetObject("rmnuRibbonMenuHelp.SmallImage"), System.Drawing.Image)
    '
    'RibbonButtonInfoEPSCalc
    '
    Me.RibbonButtonInfoEPSCalc.Name = "RibbonButtonInfoEPSCalc"
    Me.RibbonButtonInfoEPSCalc.SmallImage = CType(resources.GetObject("RibbonButtonInfoEPSCalc.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonInfoEPSCalc.Text = "Info zum Preisspiegel ..."
    '
    'RibbonQat1
    '
    Me.RibbonQat1.Name = "RibbonQat1"
    Me.RibbonQat1.Visible = False
    '
    'RibbonTabApplication
    '
    Me.RibbonTabApplication.Groups.Add(Me.RibbonGroupClipboard)
    Me.RibbonTabApplication.Groups.Add(Me.RibbonGroupEdit)
    Me.RibbonTabApplication.Groups.Add(Me.RibbonGroupPrint)
    Me.RibbonTabApplication.Name = "RibbonTabApplication"
    Me.RibbonTabApplication.Text = "Preisspiegel"
    '
    'RibbonGroupClipboard
    '
    Me.RibbonGroupClipboard.Items.Add(Me.RibbonCut)
    Me.RibbonGroupClipboard.Items.Add(Me.RibbonCopy)
    Me.RibbonGroupClipboard.Items.Add(Me.RibbonPaste)
    Me.RibbonGroupClipboard.Name = "RibbonGroupClipboard"
    Me.RibbonGroupClipboard.Text = "Zwischenablage"
    Me.RibbonGroupClipboard.Visible = False
    '
    'RibbonCut
    '
    Me.RibbonCut.Name = "RibbonCut"
    Me.RibbonCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
    Me.RibbonCut.SmallImage = CType(resources.GetObject("RibbonCut.SmallImage"), System.Drawing.Image)
    Me.RibbonCut.Text = "Ausschnieden"
    '
    'RibbonCopy
    '
    Me.RibbonCopy.Name = "RibbonCopy"
    Me.RibbonCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
    Me.RibbonCopy.SmallImage = CType(resources.GetObject("RibbonCopy.SmallImage"), System.Drawing.Image)
    Me.RibbonCopy.Text = "Kopieren"
    '
    'RibbonPaste
    '
    Me.RibbonPaste.Name = "RibbonPaste"
    Me.RibbonPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
    Me.RibbonPaste.SmallImage = CType(resources.GetObject("RibbonPaste.SmallImage"), System.Drawing.Image)
    Me.RibbonPaste.Text = "Einfügen"
    '
    'RibbonGroupEdit
    '
    Me.RibbonGroupEdit.Items.Add(Me.RibbonDelete)
    Me.RibbonGroupEdit.Items.Add(Me.RibbonMenuSearch)
    Me.RibbonGroupEdit.Items.Add(Me.RibbonSeparator2)
    Me.RibbonGroupEdit.Items.Add(Me.RibbonQuickSearch)
    Me.RibbonGroupEdit.Name = "RibbonGroupEdit"
    Me.RibbonGroupEdit.Text = "Bearbeiten"
    '
    'RibbonDelete
    '
    Me.RibbonDelete.LargeImage = CType(resources.GetObject("RibbonDelete.LargeImage"), System.Drawing.Image)
    Me.RibbonDelete.Name = "RibbonDelete"
    Me.RibbonDelete.SmallImage = CType(resources.GetObject("RibbonDelete.SmallImage"), System.Drawing.Image)
    Me.RibbonDelete.Text = "Löschen"
    Me.RibbonDelete.Visible = False
    '
    'RibbonMenuSearch
    '
    Me.RibbonMenuSearch.Items.Add(Me.RibbonSearch)
    Me.RibbonMenuSearch.Items.Add(Me.RibbonSearchAgain)
    Me.RibbonMenuSearch.LargeImage = CType(resources.GetObject("RibbonMenuSearch.LargeImage"), System.Drawing.Image)
    Me.RibbonMenuSearch.Name = "RibbonMenuSearch"
    Me.RibbonMenuSearch.SmallImage = CType(resources.GetObject("RibbonMenuSearch.SmallImage"), System.Drawing.Image)
    Me.RibbonMenuSearch.Text = "Suchen"
    '
    'RibbonSearch
    '
    Me.RibbonSearch.Name = "RibbonSearch"
    Me.RibbonSearch.SmallImage = CType(resources.GetObject("RibbonSearch.SmallImage"), System.Drawing.Image)
    Me.RibbonSearch.Text = "Suchen..."
    '
    'RibbonSearchAgain
    '
    Me.RibbonSearchAgain.LargeImage = CType(resources.GetObject("RibbonSearchAgain.LargeImage"), System.Drawing.Image)
    Me.RibbonSearchAgain.Name = "RibbonSearchAgain"
    Me.RibbonSearchAgain.ShortcutKeys = System.Windows.Forms.Keys.F3
    Me.RibbonSearchAgain.SmallImage = CType(resources.GetObject("RibbonSearchAgain.SmallImage"), System.Drawing.Image)
    Me.RibbonSearchAgain.Text = "Weitersuchen"
    '
    'RibbonSeparator2
    '
    Me.RibbonSeparator2.Name = "RibbonSeparator2"
    '
    'RibbonQuickSearch
    '
    Me.RibbonQuickSearch.Label = "Text Box"
    Me.RibbonQuickSearch.LabelWidth = 0
    Me.RibbonQuickSearch.Name = "RibbonQuickSearch"
    Me.RibbonQuickSearch.SmallImage = CType(resources.GetObject("RibbonQuickSearch.SmallImage"), System.Drawing.Image)
    Me.RibbonQuickSearch.TextAreaWidth = 120
    '
    'RibbonGroupPrint
    '
    Me.RibbonGroupPrint.Items.Add(Me.RibbonButtonPrint)
    Me.RibbonGroupPrint.Items.Add(Me.RibbonButtonPreview)
    Me.RibbonGroupPrint.Items.Add(Me.RibbonExportExcelAs)
    Me.RibbonGroupPrint.Name = "RibbonGroupPrint"
    Me.RibbonGroupPrint.Text = "Ausgabe"
    '
    'RibbonButtonPrint
    '
    Me.RibbonButtonPrint.LargeImage = CType(resources.GetObject("RibbonButtonPrint.LargeImage"), System.Drawing.Image)
    Me.RibbonButtonPrint.Name = "RibbonButtonPrint"
    Me.RibbonButtonPrint.SmallImage = CType(resources.GetObject("RibbonButtonPrint.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonPrint.Text = "Drucken"
    Me.RibbonButtonPrint.Visible = False
    '
    'RibbonButtonPreview
    '
    Me.RibbonButtonPreview.LargeImage = CType(resources.GetObject("RibbonButtonPreview.LargeImage"), System.Drawing.Image)
    Me.RibbonButtonPreview.Name = "RibbonButtonPreview"
    Me.RibbonButtonPreview.SmallImage = CType(resources.GetObject("RibbonButtonPreview.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonPreview.Text = "Seitenvorschau"
    Me.RibbonButtonPreview.Visible = False
    '
    'RibbonExportExcelAs
    '
    Me.RibbonExportExcelAs.LargeImage = CType(resources.GetObject("RibbonExportExcelAs.LargeImage"), System.Drawing.Image)
    Me.RibbonExportExcelAs.Name = "RibbonExportExcelAs"
    Me.RibbonExportExcelAs.SmallImage = CType(resources.GetObject("RibbonExportExcelAs.SmallImage"), System.Drawing.Image)
    Me.RibbonExportExcelAs.Text = "Export"
    '
    'RibbonTabData
    '
    Me.RibbonTabData.Groups.Add(Me.RibbonGroupCommon)
    Me.RibbonTabData.Groups.Add(Me.RibbonGroupRow)
    Me.RibbonTabData.Groups.Add(Me.RibbonGroupData)
    Me.RibbonTabData.Name = "RibbonTabData"
    Me.RibbonTabData.Text = "Daten"
    Me.RibbonTabData.Visible = False
    '
    'RibbonGroupCommon
    '
    Me.RibbonGroupCommon.Items.Add(Me.RibbonCheckBoxViewBkdn)
    Me.RibbonGroupCommon.Items.Add(Me.RibbonCheckEdit)
    Me.RibbonGroupCommon.Name = "RibbonGroupCommon"
    Me.RibbonGroupCommon.Text = "Allgemein"
    '
    'RibbonCheckBoxViewBkdn
    '
    Me.RibbonCheckBoxViewBkdn.Name = "RibbonCheckBoxViewBkdn"
    Me.RibbonCheckBoxViewBkdn.Text = "Zusammenstellung der Hierarchien"
    Me.RibbonCheckBoxViewBkdn.Visible = False
    '
    'RibbonCheckEdit
    '
    Me.RibbonCheckEdit.Name = "RibbonCheckEdit"
    Me.RibbonCheckEdit.Text = "Editmodus"
    '
    'RibbonGroupRow
    '
    Me.RibbonGroupRow.Items.Add(Me.RibbonButtonRowInsert)
    Me.RibbonGroupRow.Items.Add(Me.RibbonButtonRowDelete)
    Me.RibbonGroupRow.Name = "RibbonGroupRow"
    Me.RibbonGroupRow.Text = "Zeile"
    Me.RibbonGroupRow.Visible = False
    '
    'RibbonButtonRowInsert
    '
    Me.RibbonButtonRowInsert.Name = "RibbonButtonRowInsert"
    Me.RibbonButtonRowInsert.SmallImage = CType(resources.GetObject("RibbonButtonRowInsert.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonRowInsert.Text = "Zeile einfügen"
    '
    'RibbonButtonRowDelete
    '
    Me.RibbonButtonRowDelete.Name = "RibbonButtonRowDelete"
    Me.RibbonButtonRowDelete.SmallImage = CType(resources.GetObject("RibbonButtonRowDelete.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonRowDelete.Text = "Zeile löschen"
    '
    'RibbonGroupData
    '
    Me.RibbonGroupData.Items.Add(Me.RibbonButtonEditEP)
    Me.RibbonGroupData.Items.Add(Me.RibbonButtonBidderHint)
    Me.RibbonGroupData.Name = "RibbonGroupData"
    Me.RibbonGroupData.Text = "Daten"
    Me.RibbonGroupData.Visible = False
    '
    'RibbonButtonEditEP
    '
    Me.RibbonButtonEditEP.Name = "RibbonButtonEditEP"
    Me.RibbonButtonEditEP.Text = "Einheitspreis ändern"
    '
    'RibbonButtonBidderHint
    '
    Me.RibbonButtonBidderHint.Name = "RibbonButtonBidderHint"
    Me.RibbonButtonBidderHint.Text = "Hinweise zu Bieter"
    '
    'RibbonTabView
    '
    Me.RibbonTabView.Groups.Add(Me.RibbonGroupColor)
    Me.RibbonTabView.Name = "RibbonTabView"
    Me.RibbonTabView.Text = "Ansicht"
    '
    'RibbonGroupColor
    '
    Me.RibbonGroupColor.Items.Add(Me.RibbonMenuOptions)
    Me.RibbonGroupColor.Items.Add(Me.RibbonButtonBackgroundCheapest)
    Me.RibbonGroupColor.Items.Add(Me.RibbonButtonBackgroundHighest)
    Me.RibbonGroupColor.Items.Add(Me.RibbonButtonBackgroundBkdn)
    Me.RibbonGroupColor.Name = "RibbonGroupColor"
    Me.RibbonGroupColor.Text = "Farbe"
    '
    'RibbonMenuOptions
    '
    Me.RibbonMenuOptions.Items.Add(Me.RibbonButtonCaptions)
    Me.RibbonMenuOptions.Items.Add(Me.RibbonButtonTableProps)
    Me.RibbonMenuOptions.Items.Add(Me.RibbonButtonOriginalTableProps)
    Me.RibbonMenuOptions.LargeImage = CType(resources.GetObject("RibbonMenuOptions.LargeImage"), System.Drawing.Image)
    Me.RibbonMenuOptions.Name = "RibbonMenuOptions"
    Me.RibbonMenuOptions.SmallImage = CType(resources.GetObject("RibbonMenuOptions.SmallImage"), System.Drawing.Image)
    Me.RibbonMenuOptions.Text = "Optionen"
    Me.RibbonMenuOptions.Visible = False
    '
    'RibbonButtonCaptions
    '
    Me.RibbonButtonCaptions.Name = "RibbonButtonCaptions"
    Me.RibbonButtonCaptions.SmallImage = CType(resources.GetObject("RibbonButtonCaptions.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonCaptions.Text = "Spaltenüberschriften ändern"
    '
    'RibbonButtonTableProps
    '
    Me.RibbonButtonTableProps.Name = "RibbonButtonTableProps"
    Me.RibbonButtonTableProps.SmallImage = CType(resources.GetObject("RibbonButtonTableProps.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonTableProps.Text = "Tabelleneinstellungen"
    '
    'RibbonButtonOriginalTableProps
    '
    Me.RibbonButtonOriginalTableProps.Name = "RibbonButtonOriginalTableProps"
    Me.RibbonButtonOriginalTableProps.SmallImage = CType(resources.GetObject("RibbonButtonOriginalTableProps.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonOriginalTableProps.Text = "Original Tabelleneinstellungen laden"
    '
    'RibbonButtonBackgroundCheapest
    '
    Me.RibbonButtonBackgroundCheapest.Name = "RibbonButtonBackgroundCheapest"
    Me.RibbonButtonBackgroundCheapest.SmallImage = CType(resources.GetObject("RibbonButtonBackgroundCheapest.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonBackgroundCheapest.Text = "Hintergrund: Niedrigster Preis"
    '
    'RibbonButtonBackgroundHighest
    '
    Me.RibbonButtonBackgroundHighest.Name = "RibbonButtonBackgroundHighest"
    Me.RibbonButtonBackgroundHighest.SmallImage = CType(resources.GetObject("RibbonButtonBackgroundHighest.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonBackgroundHighest.Text = "Hintergrund: Höchster Preis"
    '
    'RibbonButtonBackgroundBkdn
    '
    Me.RibbonButtonBackgroundBkdn.Name = "RibbonButtonBackgroundBkdn"
    Me.RibbonButtonBackgroundBkdn.SmallImage = CType(resources.GetObject("RibbonButtonBackgroundBkdn.SmallImage"), System.Drawing.Image)
    Me.RibbonButtonBackgroundBkdn.Text = "Hintergrund: Hierarchie"
    '
    'RibbonTopToolBar1
    '
    Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.ColumnCount = 1
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
    Me.TableLayoutPanel1.Controls.Add(Me._Flex, 0, 1)
    Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 143)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 2
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(1075, 372)
    Me.TableLayoutPanel1.TabIndex = 1
    Me.C1ThemeController1.SetTheme(Me.TableLayoutPanel1, "(default)")
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.C1ComboBoxRanges)
    Me.Panel1.Controls.Add(Me.C1LabelFormulas)
    Me.Panel1.Controls.Add(Me.C1TextBoxCellValue)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(1075, 40)
    Me.Panel1.TabIndex = 1
    Me.C1ThemeController1.SetTheme(Me.Panel1, "(default)")
    '
    'C1ComboBoxRanges
    '
    Me.C1ComboBoxRanges.AllowSpinLoop = False
    Me.C1ComboBoxRanges.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
    Me.C1ComboBoxRanges.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.C1ComboBoxRanges.DisplayFormat.FormatType = CType(1, C1.Win.C1Input.FormatTypeEnum)
    Me.C1ComboBoxRanges.DisplayFormat.Inherit = CType(220, C1.Win.C1Input.FormatInfoInheritFlags)
    Me.C1ComboBoxRanges.EditFormat.Inherit = CType(220, C1.Win.C1Input.FormatInfoInheritFlags)
    Me.C1ComboBoxRanges.FormatType = CType(1, C1.Win.C1Input.FormatTypeEnum)
    Me.C1ComboBoxRanges.GapHeight = 0
    Me.C1ComboBoxRanges.ImagePadding = New System.Windows.Forms.Padding(0)
    Me.C1ComboBoxRanges.ItemsDisplayMember = "Name"
    Me.C1ComboBoxRanges.ItemsValueMember = ""
    Me.C1ComboBoxRanges.Location = New System.Drawing.Point(12, 11)
    Me.C1ComboBoxRanges.Name = "C1ComboBoxRanges"
    Me.C1ComboBoxRanges.NumericInput = False
    Me.C1ComboBoxRanges.Size = New System.Drawing.Size(100, 18)
    Me.C1ComboBoxRanges.TabIndex = 3
    Me.C1ComboBoxRanges.Tag = Nothing
    Me.C1ComboBoxRanges.TextDetached = True
    Me.C1ThemeController1.SetTheme(Me.C1ComboBoxRanges, "(default)")
    Me.C1ComboBoxRanges.VisualStyle = CType(2, C1.Win.C1Input.VisualStyle)
    Me.C1ComboBoxRanges.VisualStyleBaseStyle = CType(2, C1.Win.C1Input.VisualStyle)
    '
    'C1LabelFormulas
    '
    Me.C1LabelFormulas.AutoSize = True
    Me.C1LabelFormulas.BackColor = System.Drawing.Color.Transparent
    Me.C1LabelFormulas.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.C1LabelFormulas.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.C1LabelFormulas.ForeColor = System.Drawing.Color.Black
    Me.C1LabelFormulas.Location = New System.Drawing.Point(118, 14)
    Me.C1LabelFormulas.Name = "C1LabelFormulas"
    Me.C1LabelFormulas.Size = New System.Drawing.Size(88, 13)
    Me.C1LabelFormulas.TabIndex = 2
    Me.C1LabelFormulas.Tag = Nothing
    Me.C1ThemeController1.SetTheme(Me.C1LabelFormulas, "(default)")
    '
    'C1TextBoxCellValue
    '
    Me.C1TextBoxCellValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.C1TextBoxCellValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.C1TextBoxCellValue.Location = New System.Drawing.Point(193, 11)
    Me.C1TextBoxCellValue.Name = "C1TextBoxCellValue"
    Me.C1TextBoxCellValue.Size = New System.Drawing.Size(859, 18)
    Me.C1TextBoxCellValue.TabIndex = 1
    Me.C1TextBoxCellValue.Tag = Nothing
    Me.C1ThemeController1.SetTheme(Me.C1TextBoxCellValue, "(default)")
    Me.C1TextBoxCellValue.VisualStyle = CType(2, C1.Win.C1Input.VisualStyle)
    Me.C1TextBoxCellValue.VisualStyleBaseStyle = CType(2, C1.Win.C1Input.VisualStyle)
    '
    '_Flex
    '
    Me._Flex.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
    Me._Flex.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
    Me._Flex.AutoCoordinates = False
    Me._Flex.SolteVikconfigDB = Nothing
    Me._Flex.SolteViksaveProfileChanges = True
    Me._Flex.BorderStyle = CType(1, C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum)
    Me._Flex.ColumnInfo = "10,1,0,0,0,95,Columns:"
    Me._Flex.DataContext = Nothing
    Me._Flex.Dock = System.Windows.Forms.DockStyle.Fill
    Me._Flex.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
    Me._Flex.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me._Flex.Location = New System.Drawing.Point(3, 43)
    Me._Flex.Name = "_Flex"
    Me._Flex.Rows.DefaultSize = 19
    Me._Flex.ShowCursor = True
    Me._Flex.Size = New System.Drawing.Size(1069, 326)
    Me._Flex.StyleInfo = resources.GetString("_Flex.StyleInfo")
    Me._Flex.TabIndex = 2
    '
    'frmMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1075, 515)
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.Controls.Add(Me.C1Ribbon1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmMain"
    Me.Text = "Form1"
    Me.C1ThemeController1.SetTheme(Me, "(default)")
    Me.VisualStyleHolder = CType(0, C1.Win.C1Ribbon.VisualStyle)
    CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    CType(Me.C1ComboBoxRanges, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.C1LabelFormulas, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.C1TextBoxCellValue, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me._Flex, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents C1Ribbon1 As C1.Win.C1Ribbon.C1Ribbon
  Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
  Friend WithEvents RibbonExit As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonFileMenuOpen As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
  Friend WithEvents RibbonSplitPrint As C1.Win.C1Ribbon.RibbonSplitButton
  Friend WithEvents RibbonFileMenuPrint As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonFileMenuPreview As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonFileMenuExportAs As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonFileMenuExportPdf As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonSeparator3 As C1.Win.C1Ribbon.RibbonSeparator
  Friend WithEvents RibbonFileMenuExit As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
  Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
  Friend WithEvents RibbonTabApplication As C1.Win.C1Ribbon.RibbonTab
  Friend WithEvents RibbonGroupClipboard As C1.Win.C1Ribbon.RibbonGroup
  Friend WithEvents RibbonCut As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonCopy As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonPaste As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonGroupEdit As C1.Win.C1Ribbon.RibbonGroup
  Friend WithEvents RibbonDelete As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonMenuSearch As C1.Win.C1Ribbon.RibbonMenu
  Friend WithEvents RibbonSearch As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonSearchAgain As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
  Friend WithEvents RibbonQuickSearch As C1.Win.C1Ribbon.RibbonTextBox
  Friend WithEvents RibbonGroupPrint As C1.Win.C1Ribbon.RibbonGroup
  Friend WithEvents RibbonButtonPrint As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonButtonPreview As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonExportExcelAs As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonTabData As C1.Win.C1Ribbon.RibbonTab
  Friend WithEvents RibbonGroupCommon As C1.Win.C1Ribbon.RibbonGroup
  Friend WithEvents RibbonCheckBoxViewBkdn As C1.Win.C1Ribbon.RibbonCheckBox
  Friend WithEvents RibbonCheckEdit As C1.Win.C1Ribbon.RibbonCheckBox
  Friend WithEvents RibbonGroupRow As C1.Win.C1Ribbon.RibbonGroup
  Friend WithEvents RibbonButtonRowInsert As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonButtonRowDelete As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonGroupData As C1.Win.C1Ribbon.RibbonGroup
  Friend WithEvents RibbonTabView As C1.Win.C1Ribbon.RibbonTab
  Friend WithEvents RibbonGroupColor As C1.Win.C1Ribbon.RibbonGroup
  Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents RibbonButtonEditEP As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonButtonBidderHint As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents C1LabelFormulas As C1.Win.C1Input.C1Label
  Friend WithEvents C1TextBoxCellValue As C1.Win.C1Input.C1TextBox
  Friend WithEvents C1ComboBoxRanges As C1.Win.C1Input.C1ComboBox
  Friend WithEvents RibbonMenuOptions As C1.Win.C1Ribbon.RibbonMenu
  Friend WithEvents RibbonButtonCaptions As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonButtonTableProps As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonButtonOriginalTableProps As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
  Friend WithEvents RibbonButtonBackgroundCheapest As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonButtonBackgroundHighest As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonButtonBackgroundBkdn As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents _Flex As bp_FlexCalcGrid.FlexCalcGrid
  Friend WithEvents RibbonFileMenuExportExcelAs As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
  Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
  Friend WithEvents rmnuRibbonMenuHelp As C1.Win.C1Ribbon.RibbonMenu
  Friend WithEvents RibbonButtonInfoEPSCalc As C1.Win.C1Ribbon.RibbonButton
  Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
End Class
