Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Hinweis: Die folgende Prozedur ist für den MDI-Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem MDI-Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
        Me.mnuOptDatenfelderEinstellen.Text = "Datenfelder einstellen ..."
        '
        'mnuAufStandardZuruecksetzen
        '
        Me.mnuAufStandardZuruecksetzen.Name = "mnuAufStandardZuruecksetzen"
        Me.mnuAufStandardZuruecksetzen.Size = New System.Drawing.Size(214, 22)
        Me.mnuAufStandardZuruecksetzen.Text = "Auf Standard zurücksetzen"
        '
        'mnuFragezeichen
        '
        Me.mnuFragezeichen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpContents, Me.ToolStripSeparator35, Me.mnuInfoZuKostenplanung})
        Me.mnuFragezeichen.Name = "mnuFragezeichen"
        Me.mnuFragezeichen.Size = New System.Drawing.Size(24, 20)
        Me.mnuFragezeichen.Text = "?"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Name = "mnuHelpContents"
        Me.mnuHelpContents.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpContents.Text = "Hilfe ..."
        '
        'ToolStripSeparator35
        '
        Me.ToolStripSeparator35.Name = "ToolStripSeparator35"
        Me.ToolStripSeparator35.Size = New System.Drawing.Size(206, 6)
        '
        'mnuInfoZuKostenplanung
        '
        Me.mnuInfoZuKostenplanung.Name = "mnuInfoZuKostenplanung"
        Me.mnuInfoZuKostenplanung.Size = New System.Drawing.Size(209, 22)
        Me.mnuInfoZuKostenplanung.Text = "Info zur Kostenplanung ..."
        '
        'timerCursorAnimation
        '
        Me.timerCursorAnimation.Interval = 300
        '
        'imlFlex
        '
        Me.imlFlex.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imlFlex.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlFlex.TransparentColor = System.Drawing.Color.Fuchsia
        '
        'OFDialog
        '
        Me.OFDialog.Multiselect = True
        '
        'ContextMenuFlexDetailVglPro
        '
        Me.ContextMenuFlexDetailVglPro.ImageScalingSize = New System.Drawing.Size(17, 17)
        Me.ContextMenuFlexDetailVglPro.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSpalteAlsEPUebernehmen, Me.mnuSpalteAlsSchaetzwertUebernehmen})
        Me.ContextMenuFlexDetailVglPro.Name = "ContextMenuFlexDetailVglPro"
        Me.ContextMenuFlexDetailVglPro.Size = New System.Drawing.Size(255, 48)
        Me.C1ThemeController1.SetTheme(Me.ContextMenuFlexDetailVglPro, "(default)")
        '
        'mnuSpalteAlsEPUebernehmen
        '
        Me.mnuSpalteAlsEPUebernehmen.Name = "mnuSpalteAlsEPUebernehmen"
        Me.mnuSpalteAlsEPUebernehmen.Size = New System.Drawing.Size(254, 22)
        Me.mnuSpalteAlsEPUebernehmen.Text = "Spalte als EP übernehmen"
        Me.mnuSpalteAlsEPUebernehmen.Visible = False
        '
        'mnuSpalteAlsSchaetzwertUebernehmen
        '
        Me.mnuSpalteAlsSchaetzwertUebernehmen.Name = "mnuSpalteAlsSchaetzwertUebernehmen"
        Me.mnuSpalteAlsSchaetzwertUebernehmen.Size = New System.Drawing.Size(254, 22)
        Me.mnuSpalteAlsSchaetzwertUebernehmen.Text = "Spalte als Schätzwert übernehmen"
        '
        'C1Ribbon1
        '
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu
        Me.C1Ribbon1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1Ribbon1.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 49)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.C1Ribbon1.Size = New System.Drawing.Size(1036, 143)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTabStart)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTabSchaetzung)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTabDaten)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTabImport)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTabExport)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTabAnsicht)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTabModule)
        Me.C1ThemeController1.SetTheme(Me.C1Ribbon1, "(default)")
        Me.C1Ribbon1.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        'RibbonApplicationMenu
        '
        Me.RibbonApplicationMenu.BottomPaneItems.Add(Me.RibbonButtonAllgemeineOptsApplicationMenu)
        Me.RibbonApplicationMenu.BottomPaneItems.Add(Me.RibbonButtonBeendenApplicationMenu)
        Me.RibbonApplicationMenu.DropDownWidth = 600
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonButtonProjektNeuApplicationMenu)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonButtonProjektSpeichernApplicationMenu)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonSeparatorAppliocationMenu1)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonMenuNeuSchaetzungApplicdationMenu)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonButtonSchaetzungSpeichernUnterApplicdationMenu)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonSeparatorAppliocationMenu2)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonButtonProjektLoeschenApplicdationMenu)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonButtonProjektLoeschenKPLApplicdationMenu)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonSeparatorAppliocationMenu3)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonMenuDruckenAppliocationMenu)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonButtonAllgemeineOptsApplicationMenuLeft)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonButtonStartmenuApplicationMenuLeft)
        Me.RibbonApplicationMenu.LeftPaneItems.Add(Me.RibbonButtonBeendenApplicationMenuLeft)
        Me.RibbonApplicationMenu.Name = "RibbonApplicationMenu"
        Me.RibbonApplicationMenu.RightPaneItems.Add(Me.RibbonListItemLetzteArbeitenHeaderApplicationMenu)
        Me.RibbonApplicationMenu.RightPaneItems.Add(Me.RibbonListItemLetzteArbeitenDeatailApplicationMenu)
        Me.RibbonApplicationMenu.Text = "Datei"
        Me.RibbonApplicationMenu.Win7Look = True
        '
        'RibbonButtonAllgemeineOptsApplicationMenu
        '
        Me.RibbonButtonAllgemeineOptsApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonAllgemeineOptsApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAllgemeineOptsApplicationMenu.Name = "RibbonButtonAllgemeineOptsApplicationMenu"
        Me.RibbonButtonAllgemeineOptsApplicationMenu.SmallImage = CType(resources.GetObject("RibbonButtonAllgemeineOptsApplicationMenu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAllgemeineOptsApplicationMenu.Text = "Allgemeine Optionen"
        Me.RibbonButtonAllgemeineOptsApplicationMenu.Visible = False
        '
        'RibbonButtonBeendenApplicationMenu
        '
        Me.RibbonButtonBeendenApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonBeendenApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonBeendenApplicationMenu.Name = "RibbonButtonBeendenApplicationMenu"
        Me.RibbonButtonBeendenApplicationMenu.SmallImage = CType(resources.GetObject("RibbonButtonBeendenApplicationMenu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBeendenApplicationMenu.Text = "Beenden Kostenplanung"
        Me.RibbonButtonBeendenApplicationMenu.ToolTip = "Beenden Kostenplanung"
        Me.RibbonButtonBeendenApplicationMenu.Visible = False
        '
        'RibbonButtonProjektNeuApplicationMenu
        '
        Me.RibbonButtonProjektNeuApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonProjektNeuApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProjektNeuApplicationMenu.Name = "RibbonButtonProjektNeuApplicationMenu"
        Me.RibbonButtonProjektNeuApplicationMenu.SmallImage = CType(resources.GetObject("RibbonButtonProjektNeuApplicationMenu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProjektNeuApplicationMenu.Text = "Projekt Neu"
        '
        'RibbonButtonProjektSpeichernApplicationMenu
        '
        Me.RibbonButtonProjektSpeichernApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonProjektSpeichernApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProjektSpeichernApplicationMenu.Name = "RibbonButtonProjektSpeichernApplicationMenu"
        Me.RibbonButtonProjektSpeichernApplicationMenu.SmallImage = CType(resources.GetObject("RibbonButtonProjektSpeichernApplicationMenu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProjektSpeichernApplicationMenu.Text = "Projekt Speichern"
        Me.RibbonButtonProjektSpeichernApplicationMenu.ToolTip = "Projekt Speichern"
        '
        'RibbonSeparatorAppliocationMenu1
        '
        Me.RibbonSeparatorAppliocationMenu1.Name = "RibbonSeparatorAppliocationMenu1"
        '
        'RibbonMenuNeuSchaetzungApplicdationMenu
        '
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.Items.Add(Me.RibbonButtonNachDIN27618ApplicationMenu)
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.Items.Add(Me.RibbonButtonNachDIN27608ApplicationMenu)
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.Items.Add(Me.RibbonButtonNachDIN27693ApplicationMenu)
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.Items.Add(Me.RibbonButtonNachDIN27681ApplicationMenu)
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.Items.Add(Me.RibbonButtonNachLBApplicationMenu)
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.Items.Add(Me.RibbonMenuNachEigenerDefApplicationMenu)
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.Items.Add(Me.RibbonButtonNachAKSApplicationMenu)
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.Items.Add(Me.RibbonButtonNachELEMENTEApplicationMenu)
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.LargeImage = CType(resources.GetObject("RibbonMenuNeuSchaetzungApplicdationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.Name = "RibbonMenuNeuSchaetzungApplicdationMenu"
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.SmallImage = CType(resources.GetObject("RibbonMenuNeuSchaetzungApplicdationMenu.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuNeuSchaetzungApplicdationMenu.Text = "Neu Schätzung"
        '
        'RibbonButtonNachDIN27618ApplicationMenu
        '
        Me.RibbonButtonNachDIN27618ApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonNachDIN27618ApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNachDIN27618ApplicationMenu.Name = "RibbonButtonNachDIN27618ApplicationMenu"
        Me.RibbonButtonNachDIN27618ApplicationMenu.Text = "nach DIN 276:2018"
        '
        'RibbonButtonNachDIN27608ApplicationMenu
        '
        Me.RibbonButtonNachDIN27608ApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonNachDIN27608ApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNachDIN27608ApplicationMenu.Name = "RibbonButtonNachDIN27608ApplicationMenu"
        Me.RibbonButtonNachDIN27608ApplicationMenu.Text = "nach DIN 276:2008"
        '
        'RibbonButtonNachDIN27693ApplicationMenu
        '
        Me.RibbonButtonNachDIN27693ApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonNachDIN27693ApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNachDIN27693ApplicationMenu.Name = "RibbonButtonNachDIN27693ApplicationMenu"
        Me.RibbonButtonNachDIN27693ApplicationMenu.Text = "nach DIN 276:1993"
        '
        'RibbonButtonNachDIN27681ApplicationMenu
        '
        Me.RibbonButtonNachDIN27681ApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonNachDIN27681ApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNachDIN27681ApplicationMenu.Name = "RibbonButtonNachDIN27681ApplicationMenu"
        Me.RibbonButtonNachDIN27681ApplicationMenu.Text = "nach DIN 276:1981"
        '
        'RibbonButtonNachLBApplicationMenu
        '
        Me.RibbonButtonNachLBApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonNachLBApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNachLBApplicationMenu.Name = "RibbonButtonNachLBApplicationMenu"
        Me.RibbonButtonNachLBApplicationMenu.Text = "nach LB"
        '
        'RibbonMenuNachEigenerDefApplicationMenu
        '
        Me.RibbonMenuNachEigenerDefApplicationMenu.LargeImage = CType(resources.GetObject("RibbonMenuNachEigenerDefApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuNachEigenerDefApplicationMenu.Name = "RibbonMenuNachEigenerDefApplicationMenu"
        Me.RibbonMenuNachEigenerDefApplicationMenu.Text = "nach eigener Definition"
        '
        'RibbonButtonNachAKSApplicationMenu
        '
        Me.RibbonButtonNachAKSApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonNachAKSApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNachAKSApplicationMenu.Name = "RibbonButtonNachAKSApplicationMenu"
        Me.RibbonButtonNachAKSApplicationMenu.Text = "nach AKS"
        '
        'RibbonButtonNachELEMENTEApplicationMenu
        '
        Me.RibbonButtonNachELEMENTEApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonNachELEMENTEApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNachELEMENTEApplicationMenu.Name = "RibbonButtonNachELEMENTEApplicationMenu"
        Me.RibbonButtonNachELEMENTEApplicationMenu.Text = "nach ELEMENTE"
        '
        'RibbonButtonSchaetzungSpeichernUnterApplicdationMenu
        '
        Me.RibbonButtonSchaetzungSpeichernUnterApplicdationMenu.LargeImage = CType(resources.GetObject("RibbonButtonSchaetzungSpeichernUnterApplicdationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzungSpeichernUnterApplicdationMenu.Name = "RibbonButtonSchaetzungSpeichernUnterApplicdationMenu"
        Me.RibbonButtonSchaetzungSpeichernUnterApplicdationMenu.SmallImage = CType(resources.GetObject("RibbonButtonSchaetzungSpeichernUnterApplicdationMenu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzungSpeichernUnterApplicdationMenu.Text = "Schätzung speichern unter ..."
        '
        'RibbonSeparatorAppliocationMenu2
        '
        Me.RibbonSeparatorAppliocationMenu2.Name = "RibbonSeparatorAppliocationMenu2"
        '
        'RibbonButtonProjektLoeschenApplicdationMenu
        '
        Me.RibbonButtonProjektLoeschenApplicdationMenu.LargeImage = CType(resources.GetObject("RibbonButtonProjektLoeschenApplicdationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProjektLoeschenApplicdationMenu.Name = "RibbonButtonProjektLoeschenApplicdationMenu"
        Me.RibbonButtonProjektLoeschenApplicdationMenu.SmallImage = CType(resources.GetObject("RibbonButtonProjektLoeschenApplicdationMenu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProjektLoeschenApplicdationMenu.Text = "Projekt löschen (alle Module)"
        '
        'RibbonButtonProjektLoeschenKPLApplicdationMenu
        '
        Me.RibbonButtonProjektLoeschenKPLApplicdationMenu.LargeImage = CType(resources.GetObject("RibbonButtonProjektLoeschenKPLApplicdationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProjektLoeschenKPLApplicdationMenu.Name = "RibbonButtonProjektLoeschenKPLApplicdationMenu"
        Me.RibbonButtonProjektLoeschenKPLApplicdationMenu.SmallImage = CType(resources.GetObject("RibbonButtonProjektLoeschenKPLApplicdationMenu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProjektLoeschenKPLApplicdationMenu.Text = "Projekt löschen (Kostenplanung)"
        '
        'RibbonSeparatorAppliocationMenu3
        '
        Me.RibbonSeparatorAppliocationMenu3.Name = "RibbonSeparatorAppliocationMenu3"
        '
        'RibbonMenuDruckenAppliocationMenu
        '
        Me.RibbonMenuDruckenAppliocationMenu.Items.Add(Me.RibbonButtonSchnelldruckApplicationMenu)
        Me.RibbonMenuDruckenAppliocationMenu.Items.Add(Me.RibbonButtonSchnelldruckInvestApplicationMenu)
        Me.RibbonMenuDruckenAppliocationMenu.Items.Add(Me.RibbonButtonSchnelldruckNachLBDINApplicationMenu)
        Me.RibbonMenuDruckenAppliocationMenu.Items.Add(Me.RibbonButtonDruckenListenApplicationMenu)
        Me.RibbonMenuDruckenAppliocationMenu.LargeImage = CType(resources.GetObject("RibbonMenuDruckenAppliocationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuDruckenAppliocationMenu.Name = "RibbonMenuDruckenAppliocationMenu"
        Me.RibbonMenuDruckenAppliocationMenu.SmallImage = CType(resources.GetObject("RibbonMenuDruckenAppliocationMenu.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuDruckenAppliocationMenu.Text = "Drucken ..."
        '
        'RibbonButtonSchnelldruckApplicationMenu
        '
        Me.RibbonButtonSchnelldruckApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonSchnelldruckApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSchnelldruckApplicationMenu.Name = "RibbonButtonSchnelldruckApplicationMenu"
        Me.RibbonButtonSchnelldruckApplicationMenu.Text = "Schnelldruck ..."
        '
        'RibbonButtonSchnelldruckInvestApplicationMenu
        '
        Me.RibbonButtonSchnelldruckInvestApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonSchnelldruckInvestApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSchnelldruckInvestApplicationMenu.Name = "RibbonButtonSchnelldruckInvestApplicationMenu"
        Me.RibbonButtonSchnelldruckInvestApplicationMenu.Text = "Schnelldruck Investitionsgenehmigung"
        '
        'RibbonButtonSchnelldruckNachLBDINApplicationMenu
        '
        Me.RibbonButtonSchnelldruckNachLBDINApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonSchnelldruckNachLBDINApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSchnelldruckNachLBDINApplicationMenu.Name = "RibbonButtonSchnelldruckNachLBDINApplicationMenu"
        Me.RibbonButtonSchnelldruckNachLBDINApplicationMenu.Text = "Schnelldruck nach LB / DIN ..."
        '
        'RibbonButtonDruckenListenApplicationMenu
        '
        Me.RibbonButtonDruckenListenApplicationMenu.LargeImage = CType(resources.GetObject("RibbonButtonDruckenListenApplicationMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDruckenListenApplicationMenu.Name = "RibbonButtonDruckenListenApplicationMenu"
        Me.RibbonButtonDruckenListenApplicationMenu.Text = "Drucken ..."
        '
        'RibbonButtonAllgemeineOptsApplicationMenuLeft
        '
        Me.RibbonButtonAllgemeineOptsApplicationMenuLeft.LargeImage = CType(resources.GetObject("RibbonButtonAllgemeineOptsApplicationMenuLeft.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonAllgemeineOptsApplicationMenuLeft.Name = "RibbonButtonAllgemeineOptsApplicationMenuLeft"
        Me.RibbonButtonAllgemeineOptsApplicationMenuLeft.SmallImage = CType(resources.GetObject("RibbonButtonAllgemeineOptsApplicationMenuLeft.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAllgemeineOptsApplicationMenuLeft.Text = "Optionen ..."
        '
        'RibbonButtonStartmenuApplicationMenuLeft
        '
        Me.RibbonButtonStartmenuApplicationMenuLeft.LargeImage = CType(resources.GetObject("RibbonButtonStartmenuApplicationMenuLeft.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStartmenuApplicationMenuLeft.Name = "RibbonButtonStartmenuApplicationMenuLeft"
        Me.RibbonButtonStartmenuApplicationMenuLeft.SmallImage = CType(resources.GetObject("RibbonButtonStartmenuApplicationMenuLeft.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStartmenuApplicationMenuLeft.Text = "Startmenü"
        '
        'RibbonButtonBeendenApplicationMenuLeft
        '
        Me.RibbonButtonBeendenApplicationMenuLeft.LargeImage = CType(resources.GetObject("RibbonButtonBeendenApplicationMenuLeft.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonBeendenApplicationMenuLeft.Name = "RibbonButtonBeendenApplicationMenuLeft"
        Me.RibbonButtonBeendenApplicationMenuLeft.SmallImage = CType(resources.GetObject("RibbonButtonBeendenApplicationMenuLeft.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBeendenApplicationMenuLeft.Text = " Beenden Kostenplanung"
        '
        'RibbonListItemLetzteArbeitenHeaderApplicationMenu
        '
        Me.RibbonListItemLetzteArbeitenHeaderApplicationMenu.AllowSelection = False
        Me.RibbonListItemLetzteArbeitenHeaderApplicationMenu.Items.Add(Me.RibbonLabelLetzteArbeitenApplicationMenu)
        Me.RibbonListItemLetzteArbeitenHeaderApplicationMenu.Name = "RibbonListItemLetzteArbeitenHeaderApplicationMenu"
        '
        'RibbonLabelLetzteArbeitenApplicationMenu
        '
        Me.RibbonLabelLetzteArbeitenApplicationMenu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RibbonLabelLetzteArbeitenApplicationMenu.Name = "RibbonLabelLetzteArbeitenApplicationMenu"
        Me.RibbonLabelLetzteArbeitenApplicationMenu.Text = "Letzte Arbeiten"
        '
        'RibbonListItemLetzteArbeitenDeatailApplicationMenu
        '
        Me.RibbonListItemLetzteArbeitenDeatailApplicationMenu.Items.Add(Me.RibbonButtonLetzteArbeitDummyApplicationMenu)
        Me.RibbonListItemLetzteArbeitenDeatailApplicationMenu.Name = "RibbonListItemLetzteArbeitenDeatailApplicationMenu"
        '
        'RibbonButtonLetzteArbeitDummyApplicationMenu
        '
        Me.RibbonButtonLetzteArbeitDummyApplicationMenu.Name = "RibbonButtonLetzteArbeitDummyApplicationMenu"
        Me.RibbonButtonLetzteArbeitDummyApplicationMenu.SmallImage = CType(resources.GetObject("RibbonButtonLetzteArbeitDummyApplicationMenu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLetzteArbeitDummyApplicationMenu.Text = "Dummy"
        '
        'RibbonBottomToolBar1
        '
        Me.RibbonBottomToolBar1.Name = "RibbonBottomToolBar1"
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Items.Add(Me.rmnuRibbonMenuStyles)
        Me.RibbonConfigToolBar1.Items.Add(Me.rmnuRibbonMenuHelp)
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        '
        'rmnuRibbonMenuStyles
        '
        Me.rmnuRibbonMenuStyles.Items.Add(Me.RibbonToggleGroupAnsicht)
        Me.rmnuRibbonMenuStyles.Items.Add(Me.RibbonSeparatorAnsichten1)
        Me.rmnuRibbonMenuStyles.Items.Add(Me.RibbonButtonKlassischeAnsicht)
        Me.rmnuRibbonMenuStyles.Name = "rmnuRibbonMenuStyles"
        Me.rmnuRibbonMenuStyles.Text = "Ansichten"
        '
        'RibbonToggleGroupAnsicht
        '
        Me.RibbonToggleGroupAnsicht.Items.Add(Me.RibbonToggleButtonAnsichtBlue)
        Me.RibbonToggleGroupAnsicht.Items.Add(Me.RibbonToggleButtonAnsichtSilver)
        Me.RibbonToggleGroupAnsicht.Items.Add(Me.RibbonToggleButtonAnsichtBlack)
        Me.RibbonToggleGroupAnsicht.Name = "RibbonToggleGroupAnsicht"
        '
        'RibbonToggleButtonAnsichtBlue
        '
        Me.RibbonToggleButtonAnsichtBlue.Name = "RibbonToggleButtonAnsichtBlue"
        Me.RibbonToggleButtonAnsichtBlue.Text = "Blauer Stil"
        '
        'RibbonToggleButtonAnsichtSilver
        '
        Me.RibbonToggleButtonAnsichtSilver.Name = "RibbonToggleButtonAnsichtSilver"
        Me.RibbonToggleButtonAnsichtSilver.Text = "Silberner Stil"
        '
        'RibbonToggleButtonAnsichtBlack
        '
        Me.RibbonToggleButtonAnsichtBlack.Name = "RibbonToggleButtonAnsichtBlack"
        Me.RibbonToggleButtonAnsichtBlack.Text = "Schwarzer Stil"
        '
        'RibbonSeparatorAnsichten1
        '
        Me.RibbonSeparatorAnsichten1.Name = "RibbonSeparatorAnsichten1"
        '
        'RibbonButtonKlassischeAnsicht
        '
        Me.RibbonButtonKlassischeAnsicht.Name = "RibbonButtonKlassischeAnsicht"
        Me.RibbonButtonKlassischeAnsicht.Text = "Klassische Programmansicht"
        '
        'rmnuRibbonMenuHelp
        '
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonButtonHelpContents)
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonSeparatorHelp1)
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonButtonSoftwareServiceHelp)
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonMenuQualeviaImInternet)
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonSeparatorHelp2)
        Me.rmnuRibbonMenuHelp.Items.Add(Me.RibbonButtonInfoKostenplanung)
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
        'RibbonButtonInfoKostenplanung
        '
        Me.RibbonButtonInfoKostenplanung.Name = "RibbonButtonInfoKostenplanung"
        Me.RibbonButtonInfoKostenplanung.SmallImage = CType(resources.GetObject("RibbonButtonInfoKostenplanung.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonInfoKostenplanung.Text = "Info zur Kostenplanung ..."
        '
        'RibbonQat1
        '
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        'RibbonTabStart
        '
        Me.RibbonTabStart.Groups.Add(Me.RibbonGroupProjektStart)
        Me.RibbonTabStart.Groups.Add(Me.RibbonGroupBearbeitenStart)
        Me.RibbonTabStart.Groups.Add(Me.RibbonGroupBearbeiten2Start)
        Me.RibbonTabStart.Groups.Add(Me.RibbonGroupReportsStart)
        Me.RibbonTabStart.Name = "RibbonTabStart"
        Me.RibbonTabStart.Text = "Kostenplanung"
        '
        'RibbonGroupProjektStart
        '
        Me.RibbonGroupProjektStart.Items.Add(Me.RibbonButtonProjektNeuStartProjekt)
        Me.RibbonGroupProjektStart.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroupProjektStart.Items.Add(Me.RibbonMenuProjektdatenStartProjekt)
        Me.RibbonGroupProjektStart.Items.Add(Me.RibbonButtonProjektKPLsKopierenStartProjekt)
        Me.RibbonGroupProjektStart.Name = "RibbonGroupProjektStart"
        Me.RibbonGroupProjektStart.Text = "Projekt"
        '
        'RibbonButtonProjektNeuStartProjekt
        '
        Me.RibbonButtonProjektNeuStartProjekt.LargeImage = CType(resources.GetObject("RibbonButtonProjektNeuStartProjekt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProjektNeuStartProjekt.Name = "RibbonButtonProjektNeuStartProjekt"
        Me.RibbonButtonProjektNeuStartProjekt.Text = "Projekt Neu"
        Me.RibbonButtonProjektNeuStartProjekt.ToolTip = "Neues Projekt anlegen"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'RibbonMenuProjektdatenStartProjekt
        '
        Me.RibbonMenuProjektdatenStartProjekt.Items.Add(Me.RibbonButtonProjektNrAendernStartProjekt)
        Me.RibbonMenuProjektdatenStartProjekt.LargeImage = CType(resources.GetObject("RibbonMenuProjektdatenStartProjekt.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuProjektdatenStartProjekt.Name = "RibbonMenuProjektdatenStartProjekt"
        Me.RibbonMenuProjektdatenStartProjekt.SmallImage = CType(resources.GetObject("RibbonMenuProjektdatenStartProjekt.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuProjektdatenStartProjekt.Text = "Projektdaten"
        '
        'RibbonButtonProjektNrAendernStartProjekt
        '
        Me.RibbonButtonProjektNrAendernStartProjekt.LargeImage = CType(resources.GetObject("RibbonButtonProjektNrAendernStartProjekt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProjektNrAendernStartProjekt.Name = "RibbonButtonProjektNrAendernStartProjekt"
        Me.RibbonButtonProjektNrAendernStartProjekt.SmallImage = CType(resources.GetObject("RibbonButtonProjektNrAendernStartProjekt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProjektNrAendernStartProjekt.Text = "Projekt ändern"
        Me.RibbonButtonProjektNrAendernStartProjekt.ToolTip = "Projektnummer ändern"
        '
        'RibbonButtonProjektKPLsKopierenStartProjekt
        '
        Me.RibbonButtonProjektKPLsKopierenStartProjekt.LargeImage = CType(resources.GetObject("RibbonButtonProjektKPLsKopierenStartProjekt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonProjektKPLsKopierenStartProjekt.Name = "RibbonButtonProjektKPLsKopierenStartProjekt"
        Me.RibbonButtonProjektKPLsKopierenStartProjekt.SmallImage = CType(resources.GetObject("RibbonButtonProjektKPLsKopierenStartProjekt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProjektKPLsKopierenStartProjekt.Text = "Projekt-Schätzungen kopieren"
        Me.RibbonButtonProjektKPLsKopierenStartProjekt.ToolTip = "Projekt mit allen Schätzungen/Kalkulationen kopieren"
        '
        'RibbonGroupBearbeitenStart
        '
        Me.RibbonGroupBearbeitenStart.Items.Add(Me.RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten)
        Me.RibbonGroupBearbeitenStart.Items.Add(Me.RibbonButtonNeuLBSchaetzungStartBearbeiten)
        Me.RibbonGroupBearbeitenStart.Items.Add(Me.RibbonButtonNeuNachEigeneKGStartBearbeiten)
        Me.RibbonGroupBearbeitenStart.Items.Add(Me.RibbonButtonNeuElementeSchaetzungStartBearbeiten)
        Me.RibbonGroupBearbeitenStart.Name = "RibbonGroupBearbeitenStart"
        Me.RibbonGroupBearbeitenStart.Text = "Schätzung"
        '
        'RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten
        '
        Me.RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten.Items.Add(Me.RibbonButtonNeuDIN27618OfSplitButton)
        Me.RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten.Items.Add(Me.RibbonButtonNeuDIN27608OfSplitButton)
        Me.RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten.Items.Add(Me.RibbonButtonNeuDIN27693OfSplitButton)
        Me.RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten.Items.Add(Me.RibbonButtonNeuDIN27681OfSplitButton)
        Me.RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten.LargeImage = CType(resources.GetObject("RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten.LargeImage"), System.Drawing.Image)
        Me.RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten.Name = "RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten"
        Me.RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten.Text = "neu nach DIN 276:2018"
        Me.RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten.ToolTip = "Neue Schätzung anlegen<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "nach DIN 276:2018"
        '
        'RibbonButtonNeuDIN27618OfSplitButton
        '
        Me.RibbonButtonNeuDIN27618OfSplitButton.LargeImage = CType(resources.GetObject("RibbonButtonNeuDIN27618OfSplitButton.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNeuDIN27618OfSplitButton.Name = "RibbonButtonNeuDIN27618OfSplitButton"
        Me.RibbonButtonNeuDIN27618OfSplitButton.SmallImage = CType(resources.GetObject("RibbonButtonNeuDIN27618OfSplitButton.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNeuDIN27618OfSplitButton.Text = "neu nach DIN 276:2018"
        '
        'RibbonButtonNeuDIN27608OfSplitButton
        '
        Me.RibbonButtonNeuDIN27608OfSplitButton.LargeImage = CType(resources.GetObject("RibbonButtonNeuDIN27608OfSplitButton.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNeuDIN27608OfSplitButton.Name = "RibbonButtonNeuDIN27608OfSplitButton"
        Me.RibbonButtonNeuDIN27608OfSplitButton.SmallImage = CType(resources.GetObject("RibbonButtonNeuDIN27608OfSplitButton.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNeuDIN27608OfSplitButton.Text = "neu nach DIN 276:2008"
        '
        'RibbonButtonNeuDIN27693OfSplitButton
        '
        Me.RibbonButtonNeuDIN27693OfSplitButton.LargeImage = CType(resources.GetObject("RibbonButtonNeuDIN27693OfSplitButton.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNeuDIN27693OfSplitButton.Name = "RibbonButtonNeuDIN27693OfSplitButton"
        Me.RibbonButtonNeuDIN27693OfSplitButton.SmallImage = CType(resources.GetObject("RibbonButtonNeuDIN27693OfSplitButton.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNeuDIN27693OfSplitButton.Text = "neu nach DIN 276:1993"
        '
        'RibbonButtonNeuDIN27681OfSplitButton
        '
        Me.RibbonButtonNeuDIN27681OfSplitButton.LargeImage = CType(resources.GetObject("RibbonButtonNeuDIN27681OfSplitButton.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNeuDIN27681OfSplitButton.Name = "RibbonButtonNeuDIN27681OfSplitButton"
        Me.RibbonButtonNeuDIN27681OfSplitButton.SmallImage = CType(resources.GetObject("RibbonButtonNeuDIN27681OfSplitButton.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNeuDIN27681OfSplitButton.Text = "neu nach DIN 276:1981"
        '
        'RibbonButtonNeuLBSchaetzungStartBearbeiten
        '
        Me.RibbonButtonNeuLBSchaetzungStartBearbeiten.LargeImage = CType(resources.GetObject("RibbonButtonNeuLBSchaetzungStartBearbeiten.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNeuLBSchaetzungStartBearbeiten.Name = "RibbonButtonNeuLBSchaetzungStartBearbeiten"
        Me.RibbonButtonNeuLBSchaetzungStartBearbeiten.Text = "neu nach LB"
        Me.RibbonButtonNeuLBSchaetzungStartBearbeiten.ToolTip = "Neue Schätzung anlegen<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "nach Leistungsbereichen"
        '
        'RibbonButtonNeuNachEigeneKGStartBearbeiten
        '
        Me.RibbonButtonNeuNachEigeneKGStartBearbeiten.LargeImage = CType(resources.GetObject("RibbonButtonNeuNachEigeneKGStartBearbeiten.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNeuNachEigeneKGStartBearbeiten.Name = "RibbonButtonNeuNachEigeneKGStartBearbeiten"
        Me.RibbonButtonNeuNachEigeneKGStartBearbeiten.Text = "neu nach eigener KG"
        Me.RibbonButtonNeuNachEigeneKGStartBearbeiten.ToolTip = "Neue Schätzung anlegen<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "nach selbstdefinierter Kostengruppenart"
        '
        'RibbonButtonNeuElementeSchaetzungStartBearbeiten
        '
        Me.RibbonButtonNeuElementeSchaetzungStartBearbeiten.LargeImage = CType(resources.GetObject("RibbonButtonNeuElementeSchaetzungStartBearbeiten.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonNeuElementeSchaetzungStartBearbeiten.Name = "RibbonButtonNeuElementeSchaetzungStartBearbeiten"
        Me.RibbonButtonNeuElementeSchaetzungStartBearbeiten.SmallImage = CType(resources.GetObject("RibbonButtonNeuElementeSchaetzungStartBearbeiten.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNeuElementeSchaetzungStartBearbeiten.Text = "neu nach ELEMENT"
        Me.RibbonButtonNeuElementeSchaetzungStartBearbeiten.ToolTip = "Neue Schätzung anlegen<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "nach Elementen"
        '
        'RibbonGroupBearbeiten2Start
        '
        Me.RibbonGroupBearbeiten2Start.Items.Add(Me.RibbonButtonSuchenKPLStartBearbeiten2)
        Me.RibbonGroupBearbeiten2Start.Items.Add(Me.RibbonMenuFilterKPLStartBearbeiten2)
        Me.RibbonGroupBearbeiten2Start.Name = "RibbonGroupBearbeiten2Start"
        Me.RibbonGroupBearbeiten2Start.Text = "Bearbeiten"
        '
        'RibbonButtonSuchenKPLStartBearbeiten2
        '
        Me.RibbonButtonSuchenKPLStartBearbeiten2.Name = "RibbonButtonSuchenKPLStartBearbeiten2"
        Me.RibbonButtonSuchenKPLStartBearbeiten2.SmallImage = CType(resources.GetObject("RibbonButtonSuchenKPLStartBearbeiten2.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSuchenKPLStartBearbeiten2.Text = "Suchen"
        '
        'RibbonMenuFilterKPLStartBearbeiten2
        '
        Me.RibbonMenuFilterKPLStartBearbeiten2.Items.Add(Me.RibbonButtonFilterNachNummerKPLStartBearbeiten2)
        Me.RibbonMenuFilterKPLStartBearbeiten2.Items.Add(Me.RibbonButtonStrukturfilterKPLStartBearbeiten2)
        Me.RibbonMenuFilterKPLStartBearbeiten2.Name = "RibbonMenuFilterKPLStartBearbeiten2"
        Me.RibbonMenuFilterKPLStartBearbeiten2.SmallImage = CType(resources.GetObject("RibbonMenuFilterKPLStartBearbeiten2.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuFilterKPLStartBearbeiten2.Text = "Filter"
        '
        'RibbonButtonFilterNachNummerKPLStartBearbeiten2
        '
        Me.RibbonButtonFilterNachNummerKPLStartBearbeiten2.LargeImage = CType(resources.GetObject("RibbonButtonFilterNachNummerKPLStartBearbeiten2.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonFilterNachNummerKPLStartBearbeiten2.Name = "RibbonButtonFilterNachNummerKPLStartBearbeiten2"
        Me.RibbonButtonFilterNachNummerKPLStartBearbeiten2.SmallImage = CType(resources.GetObject("RibbonButtonFilterNachNummerKPLStartBearbeiten2.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFilterNachNummerKPLStartBearbeiten2.Text = "Projektfilter nach Nummer"
        '
        'RibbonButtonStrukturfilterKPLStartBearbeiten2
        '
        Me.RibbonButtonStrukturfilterKPLStartBearbeiten2.LargeImage = CType(resources.GetObject("RibbonButtonStrukturfilterKPLStartBearbeiten2.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonStrukturfilterKPLStartBearbeiten2.Name = "RibbonButtonStrukturfilterKPLStartBearbeiten2"
        Me.RibbonButtonStrukturfilterKPLStartBearbeiten2.SmallImage = CType(resources.GetObject("RibbonButtonStrukturfilterKPLStartBearbeiten2.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStrukturfilterKPLStartBearbeiten2.Text = "Strukturfilter"
        '
        'RibbonGroupReportsStart
        '
        Me.RibbonGroupReportsStart.Items.Add(Me.RibbonButtonDruckenKPLStartReports)
        Me.RibbonGroupReportsStart.Items.Add(Me.RibbonMenuSchnelldruckStartReports)
        Me.RibbonGroupReportsStart.Items.Add(Me.RibbonButtonGrafischeDarstellungKostenplanungReports)
        Me.RibbonGroupReportsStart.Items.Add(Me.RibbonSeparator3)
        Me.RibbonGroupReportsStart.Items.Add(Me.RibbonButtonKostenDIN276StartReports)
        Me.RibbonGroupReportsStart.Items.Add(Me.RibbonButtonKostenfortStartReports)
        Me.RibbonGroupReportsStart.Name = "RibbonGroupReportsStart"
        Me.RibbonGroupReportsStart.Text = "Reports"
        '
        'RibbonButtonDruckenKPLStartReports
        '
        Me.RibbonButtonDruckenKPLStartReports.LargeImage = CType(resources.GetObject("RibbonButtonDruckenKPLStartReports.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDruckenKPLStartReports.Name = "RibbonButtonDruckenKPLStartReports"
        Me.RibbonButtonDruckenKPLStartReports.Text = "Drucken"
        Me.RibbonButtonDruckenKPLStartReports.ToolTip = "Drucklisten für Schätzungen aufrufen"
        '
        'RibbonMenuSchnelldruckStartReports
        '
        Me.RibbonMenuSchnelldruckStartReports.Items.Add(Me.RibbonButtonSchnelldruckGridStartReports)
        Me.RibbonMenuSchnelldruckStartReports.Items.Add(Me.RibbonButtonSchnelldruckNachLBDINStartReports)
        Me.RibbonMenuSchnelldruckStartReports.Items.Add(Me.RibbonButtonSchnelldruckInvestStartReports)
        Me.RibbonMenuSchnelldruckStartReports.Items.Add(Me.RibbonButtonSchnelldruckSchaetzungsVergleich)
        Me.RibbonMenuSchnelldruckStartReports.LargeImage = CType(resources.GetObject("RibbonMenuSchnelldruckStartReports.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuSchnelldruckStartReports.Name = "RibbonMenuSchnelldruckStartReports"
        Me.RibbonMenuSchnelldruckStartReports.SmallImage = CType(resources.GetObject("RibbonMenuSchnelldruckStartReports.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuSchnelldruckStartReports.Text = "Schnelldruck"
        '
        'RibbonButtonSchnelldruckGridStartReports
        '
        Me.RibbonButtonSchnelldruckGridStartReports.Name = "RibbonButtonSchnelldruckGridStartReports"
        Me.RibbonButtonSchnelldruckGridStartReports.Text = "Schnelldruck aktive Tabelle"
        '
        'RibbonButtonSchnelldruckNachLBDINStartReports
        '
        Me.RibbonButtonSchnelldruckNachLBDINStartReports.Name = "RibbonButtonSchnelldruckNachLBDINStartReports"
        Me.RibbonButtonSchnelldruckNachLBDINStartReports.Text = "Schnelldruck nach LB / DIN ..."
        '
        'RibbonButtonSchnelldruckInvestStartReports
        '
        Me.RibbonButtonSchnelldruckInvestStartReports.Name = "RibbonButtonSchnelldruckInvestStartReports"
        Me.RibbonButtonSchnelldruckInvestStartReports.Text = "Schnelldruck Investitionsgenehmigung"
        '
        'RibbonButtonSchnelldruckSchaetzungsVergleich
        '
        Me.RibbonButtonSchnelldruckSchaetzungsVergleich.Name = "RibbonButtonSchnelldruckSchaetzungsVergleich"
        Me.RibbonButtonSchnelldruckSchaetzungsVergleich.Text = "Schnelldruck Schätzungsvergleich ..."
        '
        'RibbonButtonGrafischeDarstellungKostenplanungReports
        '
        Me.RibbonButtonGrafischeDarstellungKostenplanungReports.LargeImage = CType(resources.GetObject("RibbonButtonGrafischeDarstellungKostenplanungReports.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonGrafischeDarstellungKostenplanungReports.Name = "RibbonButtonGrafischeDarstellungKostenplanungReports"
        Me.RibbonButtonGrafischeDarstellungKostenplanungReports.SmallImage = CType(resources.GetObject("RibbonButtonGrafischeDarstellungKostenplanungReports.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonGrafischeDarstellungKostenplanungReports.Text = "Grafische Darstellung"
        Me.RibbonButtonGrafischeDarstellungKostenplanungReports.ToolTip = "Balkendiagramme, Kuchendiagramme, usw."
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'RibbonButtonKostenDIN276StartReports
        '
        Me.RibbonButtonKostenDIN276StartReports.LargeImage = CType(resources.GetObject("RibbonButtonKostenDIN276StartReports.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonKostenDIN276StartReports.Name = "RibbonButtonKostenDIN276StartReports"
        Me.RibbonButtonKostenDIN276StartReports.SmallImage = CType(resources.GetObject("RibbonButtonKostenDIN276StartReports.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonKostenDIN276StartReports.Text = "Kosten DIN276"
        '
        'RibbonButtonKostenfortStartReports
        '
        Me.RibbonButtonKostenfortStartReports.LargeImage = CType(resources.GetObject("RibbonButtonKostenfortStartReports.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonKostenfortStartReports.Name = "RibbonButtonKostenfortStartReports"
        Me.RibbonButtonKostenfortStartReports.Text = "Kosten- Fortschreibung"
        '
        'RibbonTabSchaetzung
        '
        Me.RibbonTabSchaetzung.Groups.Add(Me.RibbonGroupBearbeitenSchaetzung)
        Me.RibbonTabSchaetzung.Groups.Add(Me.RibbonGroupKGLBEinfSchätzungStruktur)
        Me.RibbonTabSchaetzung.Groups.Add(Me.RibbonGroup1)
        Me.RibbonTabSchaetzung.Groups.Add(Me.RibbonGroupAktionenSchaetzung)
        Me.RibbonTabSchaetzung.Groups.Add(Me.RibbonGroupNavigationSchaetzung)
        Me.RibbonTabSchaetzung.Name = "RibbonTabSchaetzung"
        Me.RibbonTabSchaetzung.Text = "Schätzung"
        '
        'RibbonGroupBearbeitenSchaetzung
        '
        Me.RibbonGroupBearbeitenSchaetzung.Items.Add(Me.RibbonMenuSchaetzungCopySchaetzungBearbeiten)
        Me.RibbonGroupBearbeitenSchaetzung.Items.Add(Me.RibbonButtonSchaetzungDeleteSchaetzungBearbeiten)
        Me.RibbonGroupBearbeitenSchaetzung.Items.Add(Me.RibbonButtonSchaetzungRenameSchaetzungBearbeiten)
        Me.RibbonGroupBearbeitenSchaetzung.Items.Add(Me.RibbonSeparator4)
        Me.RibbonGroupBearbeitenSchaetzung.Items.Add(Me.RibbonButtonKostenkennwerteEingebSchaetzungBearb)
        Me.RibbonGroupBearbeitenSchaetzung.Items.Add(Me.RibbonSeparator12)
        Me.RibbonGroupBearbeitenSchaetzung.Items.Add(Me.RibbonMenuEinstellungenSchaetzungAktionen)
        Me.RibbonGroupBearbeitenSchaetzung.Name = "RibbonGroupBearbeitenSchaetzung"
        Me.RibbonGroupBearbeitenSchaetzung.Text = "Aktionen"
        '
        'RibbonMenuSchaetzungCopySchaetzungBearbeiten
        '
        Me.RibbonMenuSchaetzungCopySchaetzungBearbeiten.Items.Add(Me.RibbonButtonSchaetzungCopyProIntSchaetzungBearbeiten)
        Me.RibbonMenuSchaetzungCopySchaetzungBearbeiten.Items.Add(Me.RibbonButtonSchaetzungCopyProExtSchaetzungBearbeiten)
        Me.RibbonMenuSchaetzungCopySchaetzungBearbeiten.Name = "RibbonMenuSchaetzungCopySchaetzungBearbeiten"
        Me.RibbonMenuSchaetzungCopySchaetzungBearbeiten.SmallImage = CType(resources.GetObject("RibbonMenuSchaetzungCopySchaetzungBearbeiten.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuSchaetzungCopySchaetzungBearbeiten.Text = "Schätzung kopieren"
        '
        'RibbonButtonSchaetzungCopyProIntSchaetzungBearbeiten
        '
        Me.RibbonButtonSchaetzungCopyProIntSchaetzungBearbeiten.Name = "RibbonButtonSchaetzungCopyProIntSchaetzungBearbeiten"
        Me.RibbonButtonSchaetzungCopyProIntSchaetzungBearbeiten.Text = "Projektintern"
    End Sub

End Class
