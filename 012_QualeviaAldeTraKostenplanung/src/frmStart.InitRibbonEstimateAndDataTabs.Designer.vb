Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
        Me.RibbonButtonSchaetzungCopyProIntSchaetzungBearbeiten.ToolTip = "Kopieren einer Schätzung<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "innerhalb des selben Projektes"
        Me.RibbonButtonSchaetzungCopyProExtSchaetzungBearbeiten.Name = "RibbonButtonSchaetzungCopyProExtSchaetzungBearbeiten"
        Me.RibbonButtonSchaetzungCopyProExtSchaetzungBearbeiten.Text = "Projektübergreifend"
        Me.RibbonButtonSchaetzungCopyProExtSchaetzungBearbeiten.ToolTip = "Kopieren einer Schätzung<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "projektübergreifend"
        Me.RibbonButtonSchaetzungDeleteSchaetzungBearbeiten.Name = "RibbonButtonSchaetzungDeleteSchaetzungBearbeiten"
        Me.RibbonButtonSchaetzungDeleteSchaetzungBearbeiten.SmallImage = CType(resources.GetObject("RibbonButtonSchaetzungDeleteSchaetzungBearbeiten.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzungDeleteSchaetzungBearbeiten.Text = "Schätzung löschen"
        Me.RibbonButtonSchaetzungDeleteSchaetzungBearbeiten.ToolTip = "Aktuelle Schätzung löschen"
        Me.RibbonButtonSchaetzungRenameSchaetzungBearbeiten.Name = "RibbonButtonSchaetzungRenameSchaetzungBearbeiten"
        Me.RibbonButtonSchaetzungRenameSchaetzungBearbeiten.SmallImage = CType(resources.GetObject("RibbonButtonSchaetzungRenameSchaetzungBearbeiten.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzungRenameSchaetzungBearbeiten.Text = "Schätzung umbenennen"
        Me.RibbonButtonSchaetzungRenameSchaetzungBearbeiten.ToolTip = "Aktuelle Schätzung umbenennen"
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        Me.RibbonButtonKostenkennwerteEingebSchaetzungBearb.LargeImage = CType(resources.GetObject("RibbonButtonKostenkennwerteEingebSchaetzungBearb.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonKostenkennwerteEingebSchaetzungBearb.Name = "RibbonButtonKostenkennwerteEingebSchaetzungBearb"
        Me.RibbonButtonKostenkennwerteEingebSchaetzungBearb.Text = "Kostenkennwerte eingeben"
        Me.RibbonButtonKostenkennwerteEingebSchaetzungBearb.ToolTip = "Kostenkennwerte für aktuelle Schätzung<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "eingeben.<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Allgemeinen Kos" &
    "tenkennwertpool bearbeiten."
        Me.RibbonSeparator12.Name = "RibbonSeparator12"
        Me.RibbonMenuEinstellungenSchaetzungAktionen.Items.Add(Me.RibbonToggleButtonAktivOrNotSchaetzungAktionen)
        Me.RibbonMenuEinstellungenSchaetzungAktionen.Items.Add(Me.RibbonSeparator13)
        Me.RibbonMenuEinstellungenSchaetzungAktionen.Items.Add(Me.RibbonMenuPhaseZuordnenSchaetzungAktionen)
        Me.RibbonMenuEinstellungenSchaetzungAktionen.LargeImage = CType(resources.GetObject("RibbonMenuEinstellungenSchaetzungAktionen.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuEinstellungenSchaetzungAktionen.Name = "RibbonMenuEinstellungenSchaetzungAktionen"
        Me.RibbonMenuEinstellungenSchaetzungAktionen.SmallImage = CType(resources.GetObject("RibbonMenuEinstellungenSchaetzungAktionen.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuEinstellungenSchaetzungAktionen.Text = "Einstellungen"
        Me.RibbonMenuEinstellungenSchaetzungAktionen.ToolTip = "AKTIV-Status und Schätzungsphasen setzen"
        Me.RibbonToggleButtonAktivOrNotSchaetzungAktionen.Name = "RibbonToggleButtonAktivOrNotSchaetzungAktionen"
        Me.RibbonToggleButtonAktivOrNotSchaetzungAktionen.Text = "AKTIV-Kennung setzen"
        Me.RibbonSeparator13.Name = "RibbonSeparator13"
        Me.RibbonMenuPhaseZuordnenSchaetzungAktionen.Name = "RibbonMenuPhaseZuordnenSchaetzungAktionen"
        Me.RibbonMenuPhaseZuordnenSchaetzungAktionen.SmallImage = CType(resources.GetObject("RibbonMenuPhaseZuordnenSchaetzungAktionen.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuPhaseZuordnenSchaetzungAktionen.Text = "Phase zuordnen"
        Me.RibbonGroupKGLBEinfSchätzungStruktur.Items.Add(Me.RibbonButtonLosEinfSchaetzungStruktur)
        Me.RibbonGroupKGLBEinfSchätzungStruktur.Items.Add(Me.RibbonButtonBTEinfSchaetzungStruktur)
        Me.RibbonGroupKGLBEinfSchätzungStruktur.Items.Add(Me.RibbonSeparator5)
        Me.RibbonGroupKGLBEinfSchätzungStruktur.Items.Add(Me.RibbonButtonKG_LBEinfSchaetzungStruktur)
        Me.RibbonGroupKGLBEinfSchätzungStruktur.Items.Add(Me.RibbonButtonFreieEingabeEinfSchaetzungStruktur)
        Me.RibbonGroupKGLBEinfSchätzungStruktur.Name = "RibbonGroupKGLBEinfSchätzungStruktur"
        Me.RibbonGroupKGLBEinfSchätzungStruktur.Text = "Struktur"
        Me.RibbonButtonLosEinfSchaetzungStruktur.LargeImage = CType(resources.GetObject("RibbonButtonLosEinfSchaetzungStruktur.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonLosEinfSchaetzungStruktur.Name = "RibbonButtonLosEinfSchaetzungStruktur"
        Me.RibbonButtonLosEinfSchaetzungStruktur.Text = "neu Los"
        Me.RibbonButtonLosEinfSchaetzungStruktur.ToolTip = "Einfügen eines Loses in die aktuelle Schätzung"
        Me.RibbonButtonBTEinfSchaetzungStruktur.LargeImage = CType(resources.GetObject("RibbonButtonBTEinfSchaetzungStruktur.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonBTEinfSchaetzungStruktur.Name = "RibbonButtonBTEinfSchaetzungStruktur"
        Me.RibbonButtonBTEinfSchaetzungStruktur.Text = "neu Bauteil"
        Me.RibbonButtonBTEinfSchaetzungStruktur.ToolTip = "Einfügen eines Bauteils  in die aktuelle Schätzung"
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        Me.RibbonButtonKG_LBEinfSchaetzungStruktur.LargeImage = CType(resources.GetObject("RibbonButtonKG_LBEinfSchaetzungStruktur.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonKG_LBEinfSchaetzungStruktur.Name = "RibbonButtonKG_LBEinfSchaetzungStruktur"
        Me.RibbonButtonKG_LBEinfSchaetzungStruktur.Text = "neu KGs/LBs"
        Me.RibbonButtonKG_LBEinfSchaetzungStruktur.ToolTip = "Kostengruppen bzw. Leistungsberieche in aktuelle Schätzung einfügen"
        Me.RibbonButtonFreieEingabeEinfSchaetzungStruktur.LargeImage = CType(resources.GetObject("RibbonButtonFreieEingabeEinfSchaetzungStruktur.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonFreieEingabeEinfSchaetzungStruktur.Name = "RibbonButtonFreieEingabeEinfSchaetzungStruktur"
        Me.RibbonButtonFreieEingabeEinfSchaetzungStruktur.Text = "neu freie Eingabe"
        Me.RibbonButtonFreieEingabeEinfSchaetzungStruktur.ToolTip = "Freie Kostengruppe bzw. Leistungsbereich in aktuelle Schätzung einfügen"
        Me.RibbonGroup1.Items.Add(Me.RibbonButtonElementeEinfSchaetzungStruktur)
        Me.RibbonGroup1.Items.Add(Me.RibbonButtonElementeDBDEinfSchaetzungStruktur)
        Me.RibbonGroup1.Items.Add(Me.RibbonButtonElementeDBDBIMEinfSchaetzungStruktur)
        Me.RibbonGroup1.Items.Add(Me.RibbonButtonSIRADOSBaudatenEinfSchaetzung)
        Me.RibbonGroup1.Items.Add(Me.RibbonMenuPositionenEinfSchaetzungStruktur)
        Me.RibbonGroup1.Items.Add(Me.RibbonButtonUeberschriftEinfSchaetzungStruktur)
        Me.RibbonGroup1.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup1.Items.Add(Me.RibbonButtonMassenberechnungSchätzungInhalt)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "Inhalt"
        Me.RibbonButtonElementeEinfSchaetzungStruktur.LargeImage = CType(resources.GetObject("RibbonButtonElementeEinfSchaetzungStruktur.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonElementeEinfSchaetzungStruktur.Name = "RibbonButtonElementeEinfSchaetzungStruktur"
        Me.RibbonButtonElementeEinfSchaetzungStruktur.SmallImage = CType(resources.GetObject("RibbonButtonElementeEinfSchaetzungStruktur.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonElementeEinfSchaetzungStruktur.Text = "Element-katalog"
        Me.RibbonButtonElementeEinfSchaetzungStruktur.ToolTip = "Elemente in aktuelle Schätzung einfügen"
        Me.RibbonButtonElementeDBDEinfSchaetzungStruktur.LargeImage = CType(resources.GetObject("RibbonButtonElementeDBDEinfSchaetzungStruktur.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonElementeDBDEinfSchaetzungStruktur.Name = "RibbonButtonElementeDBDEinfSchaetzungStruktur"
        Me.RibbonButtonElementeDBDEinfSchaetzungStruktur.SmallImage = CType(resources.GetObject("RibbonButtonElementeDBDEinfSchaetzungStruktur.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonElementeDBDEinfSchaetzungStruktur.Text = "DBD Kosten-elemente"
        Me.RibbonButtonElementeDBDBIMEinfSchaetzungStruktur.LargeImage = CType(resources.GetObject("RibbonButtonElementeDBDBIMEinfSchaetzungStruktur.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonElementeDBDBIMEinfSchaetzungStruktur.Name = "RibbonButtonElementeDBDBIMEinfSchaetzungStruktur"
        Me.RibbonButtonElementeDBDBIMEinfSchaetzungStruktur.SmallImage = CType(resources.GetObject("RibbonButtonElementeDBDBIMEinfSchaetzungStruktur.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonElementeDBDBIMEinfSchaetzungStruktur.Text = "DBD-BIM Elements"
        Me.RibbonButtonSIRADOSBaudatenEinfSchaetzung.LargeImage = CType(resources.GetObject("RibbonButtonSIRADOSBaudatenEinfSchaetzung.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSIRADOSBaudatenEinfSchaetzung.Name = "RibbonButtonSIRADOSBaudatenEinfSchaetzung"
        Me.RibbonButtonSIRADOSBaudatenEinfSchaetzung.SmallImage = CType(resources.GetObject("RibbonButtonSIRADOSBaudatenEinfSchaetzung.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSIRADOSBaudatenEinfSchaetzung.Text = "SIRADOS-Baudaten"
        Me.RibbonMenuPositionenEinfSchaetzungStruktur.Items.Add(Me.RibbonButtonPosEinfFreieEingabeSchaetzungStruktur)
        Me.RibbonMenuPositionenEinfSchaetzungStruktur.Items.Add(Me.RibbonButtonPosEinfStammSchaetzungStruktur)
        Me.RibbonMenuPositionenEinfSchaetzungStruktur.Items.Add(Me.RibbonButtonPosEinfSirados)
        Me.RibbonMenuPositionenEinfSchaetzungStruktur.Items.Add(Me.RibbonButtonPosEinfLVSchaetzungStruktur)
        Me.RibbonMenuPositionenEinfSchaetzungStruktur.Items.Add(Me.RibbonButtonPosEinfSTLBBauSchaetzungStruktur)
        Me.RibbonMenuPositionenEinfSchaetzungStruktur.Items.Add(Me.RibbonButtonPosEinfSTLBSTLKSTLBYSchaetzungStruktur)
        Me.RibbonMenuPositionenEinfSchaetzungStruktur.LargeImage = CType(resources.GetObject("RibbonMenuPositionenEinfSchaetzungStruktur.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuPositionenEinfSchaetzungStruktur.Name = "RibbonMenuPositionenEinfSchaetzungStruktur"
        Me.RibbonMenuPositionenEinfSchaetzungStruktur.Text = "neu Positionen"
        Me.RibbonMenuPositionenEinfSchaetzungStruktur.ToolTip = "Positionen in aktuelle Schätzung einfügen"
        Me.RibbonButtonPosEinfFreieEingabeSchaetzungStruktur.Name = "RibbonButtonPosEinfFreieEingabeSchaetzungStruktur"
        Me.RibbonButtonPosEinfFreieEingabeSchaetzungStruktur.SmallImage = CType(resources.GetObject("RibbonButtonPosEinfFreieEingabeSchaetzungStruktur.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPosEinfFreieEingabeSchaetzungStruktur.Text = "freie Eingabeposition"
        Me.RibbonButtonPosEinfFreieEingabeSchaetzungStruktur.ToolTip = "Frei definierbare Position in aktuelle Schätzung einfügen"
        Me.RibbonButtonPosEinfStammSchaetzungStruktur.Name = "RibbonButtonPosEinfStammSchaetzungStruktur"
        Me.RibbonButtonPosEinfStammSchaetzungStruktur.SmallImage = CType(resources.GetObject("RibbonButtonPosEinfStammSchaetzungStruktur.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPosEinfStammSchaetzungStruktur.Text = "aus Stammtexte"
        Me.RibbonButtonPosEinfStammSchaetzungStruktur.ToolTip = "Position aus den Stammtexten in aktuelle Schätzung einfügen"
        Me.RibbonButtonPosEinfSirados.Name = "RibbonButtonPosEinfSirados"
        Me.RibbonButtonPosEinfSirados.SmallImage = CType(resources.GetObject("RibbonButtonPosEinfSirados.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPosEinfSirados.Text = "SIRADOS Baudaten / LIVE"
        Me.RibbonButtonPosEinfSirados.ToolTip = "SIRADOS Baudaten/LIVE starten<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Übernahme per Drag/Drop)"
        Me.RibbonButtonPosEinfLVSchaetzungStruktur.Name = "RibbonButtonPosEinfLVSchaetzungStruktur"
        Me.RibbonButtonPosEinfLVSchaetzungStruktur.SmallImage = CType(resources.GetObject("RibbonButtonPosEinfLVSchaetzungStruktur.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPosEinfLVSchaetzungStruktur.Text = "aus Leistungsverzeichnis"
        Me.RibbonButtonPosEinfLVSchaetzungStruktur.ToolTip = "Position eines Leistungsverzeichznisses (AVA) in aktuelle Schätzung einfügen"
        Me.RibbonButtonPosEinfSTLBBauSchaetzungStruktur.Name = "RibbonButtonPosEinfSTLBBauSchaetzungStruktur"
        Me.RibbonButtonPosEinfSTLBBauSchaetzungStruktur.SmallImage = CType(resources.GetObject("RibbonButtonPosEinfSTLBBauSchaetzungStruktur.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPosEinfSTLBBauSchaetzungStruktur.Text = "aus STLB-Bau"
        Me.RibbonButtonPosEinfSTLBBauSchaetzungStruktur.ToolTip = "Position aus STLB-Bau in Schätzung einfügen"
        Me.RibbonButtonPosEinfSTLBSTLKSTLBYSchaetzungStruktur.Name = "RibbonButtonPosEinfSTLBSTLKSTLBYSchaetzungStruktur"
        Me.RibbonButtonPosEinfSTLBSTLKSTLBYSchaetzungStruktur.Text = "STLB, STLK, STL-By"
        Me.RibbonButtonUeberschriftEinfSchaetzungStruktur.LargeImage = CType(resources.GetObject("RibbonButtonUeberschriftEinfSchaetzungStruktur.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonUeberschriftEinfSchaetzungStruktur.Name = "RibbonButtonUeberschriftEinfSchaetzungStruktur"
        Me.RibbonButtonUeberschriftEinfSchaetzungStruktur.SmallImage = CType(resources.GetObject("RibbonButtonUeberschriftEinfSchaetzungStruktur.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonUeberschriftEinfSchaetzungStruktur.Text = "neu Überschrift"
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        Me.RibbonButtonMassenberechnungSchätzungInhalt.LargeImage = CType(resources.GetObject("RibbonButtonMassenberechnungSchätzungInhalt.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonMassenberechnungSchätzungInhalt.Name = "RibbonButtonMassenberechnungSchätzungInhalt"
        Me.RibbonButtonMassenberechnungSchätzungInhalt.Text = "Massen- Berechnung"
        Me.RibbonGroupAktionenSchaetzung.Items.Add(Me.RibbonButtonCutSchaetzungAktionen)
        Me.RibbonGroupAktionenSchaetzung.Items.Add(Me.RibbonButtonCopySchaetzungAktionen)
        Me.RibbonGroupAktionenSchaetzung.Items.Add(Me.RibbonButtonPasteSchaetzungAktionen)
        Me.RibbonGroupAktionenSchaetzung.Items.Add(Me.RibbonSeparatorSchaetzungAktionen1)
        Me.RibbonGroupAktionenSchaetzung.Items.Add(Me.RibbonButtonDelZeilenSchaetzungAktion)
        Me.RibbonGroupAktionenSchaetzung.Items.Add(Me.RibbonButtonSetZeileZurueckSchaetzungAktionen)
        Me.RibbonGroupAktionenSchaetzung.Items.Add(Me.RibbonButtonBearbeiteAktZeileSchaetzungAktionen)
        Me.RibbonGroupAktionenSchaetzung.Name = "RibbonGroupAktionenSchaetzung"
        Me.RibbonGroupAktionenSchaetzung.Text = "Bearbeiten"
        Me.RibbonButtonCutSchaetzungAktionen.Name = "RibbonButtonCutSchaetzungAktionen"
        Me.RibbonButtonCutSchaetzungAktionen.ShortcutKeyDisplayString = "Strg+X"
        Me.RibbonButtonCutSchaetzungAktionen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.RibbonButtonCutSchaetzungAktionen.SmallImage = CType(resources.GetObject("RibbonButtonCutSchaetzungAktionen.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCutSchaetzungAktionen.Text = "Ausschneiden"
        Me.RibbonButtonCopySchaetzungAktionen.Name = "RibbonButtonCopySchaetzungAktionen"
        Me.RibbonButtonCopySchaetzungAktionen.ShortcutKeyDisplayString = "Strg+C"
        Me.RibbonButtonCopySchaetzungAktionen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.RibbonButtonCopySchaetzungAktionen.SmallImage = CType(resources.GetObject("RibbonButtonCopySchaetzungAktionen.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopySchaetzungAktionen.Text = "Kopieren"
        Me.RibbonButtonPasteSchaetzungAktionen.Name = "RibbonButtonPasteSchaetzungAktionen"
        Me.RibbonButtonPasteSchaetzungAktionen.ShortcutKeyDisplayString = "Strg+V"
        Me.RibbonButtonPasteSchaetzungAktionen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.RibbonButtonPasteSchaetzungAktionen.SmallImage = CType(resources.GetObject("RibbonButtonPasteSchaetzungAktionen.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPasteSchaetzungAktionen.Text = "Einfügen"
        Me.RibbonSeparatorSchaetzungAktionen1.Name = "RibbonSeparatorSchaetzungAktionen1"
        Me.RibbonButtonDelZeilenSchaetzungAktion.Name = "RibbonButtonDelZeilenSchaetzungAktion"
        Me.RibbonButtonDelZeilenSchaetzungAktion.SmallImage = CType(resources.GetObject("RibbonButtonDelZeilenSchaetzungAktion.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDelZeilenSchaetzungAktion.Text = "Lösche Zeile(n)"
        Me.RibbonButtonDelZeilenSchaetzungAktion.ToolTip = "Löschen von markierten bzw. aktiver Zeile(n).<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Es werden auch Unte" &
    "rzeilen zu diesen Zeilen gelöscht.<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.RibbonButtonSetZeileZurueckSchaetzungAktionen.Name = "RibbonButtonSetZeileZurueckSchaetzungAktionen"
        Me.RibbonButtonSetZeileZurueckSchaetzungAktionen.SmallImage = CType(resources.GetObject("RibbonButtonSetZeileZurueckSchaetzungAktionen.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSetZeileZurueckSchaetzungAktionen.Text = "Setze aktuelle Zeile zurück"
        Me.RibbonButtonSetZeileZurueckSchaetzungAktionen.ToolTip = "Setzt Schätzewert der aktuellen Zeile auf NULL.<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Ist " &
    "der Schätzwert durch Unterzeilen berechnet<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "so werden die untergeordneten Zeilen ebenfalls auf NULL<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "gesetzt."
        Me.RibbonButtonBearbeiteAktZeileSchaetzungAktionen.Name = "RibbonButtonBearbeiteAktZeileSchaetzungAktionen"
        Me.RibbonButtonBearbeiteAktZeileSchaetzungAktionen.SmallImage = CType(resources.GetObject("RibbonButtonBearbeiteAktZeileSchaetzungAktionen.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBearbeiteAktZeileSchaetzungAktionen.Text = "Bearbeite aktuelle Zeile"
        Me.RibbonButtonBearbeiteAktZeileSchaetzungAktionen.ToolTip = "Ruft das jeweilige Bearbeitungsfenster für die Zeile auf in der sich der Cursor b" &
    "efindet"
        Me.RibbonGroupNavigationSchaetzung.Items.Add(Me.RibbonToolBarCBOGeheZuSchaetzungNavigation)
        Me.RibbonGroupNavigationSchaetzung.Items.Add(Me.RibbonToolBarBTNSMoveSchaetzungNavigation)
        Me.RibbonGroupNavigationSchaetzung.Items.Add(Me.RibbonSeparator6)
        Me.RibbonGroupNavigationSchaetzung.Items.Add(Me.RibbonMenuAufZuGridDetailSchaetzungNavigation)
        Me.RibbonGroupNavigationSchaetzung.Name = "RibbonGroupNavigationSchaetzung"
        Me.RibbonGroupNavigationSchaetzung.Text = "Navigation"
        Me.RibbonToolBarCBOGeheZuSchaetzungNavigation.Items.Add(Me.RibbonComboBoxGeheZuSchaetzungNavigation)
        Me.RibbonToolBarCBOGeheZuSchaetzungNavigation.Name = "RibbonToolBarCBOGeheZuSchaetzungNavigation"
        Me.RibbonComboBoxGeheZuSchaetzungNavigation.Label = "Gehe zu"
        Me.RibbonComboBoxGeheZuSchaetzungNavigation.MaxDropDownItems = 10
        Me.RibbonComboBoxGeheZuSchaetzungNavigation.Name = "RibbonComboBoxGeheZuSchaetzungNavigation"
        Me.RibbonComboBoxGeheZuSchaetzungNavigation.ToolTip = "Spezifizieren Sie hier das Ziel der Navigationsbefehle"
        Me.RibbonToolBarBTNSMoveSchaetzungNavigation.Items.Add(Me.RibbonButtonMoveFirstSchaetzungNavigation)
        Me.RibbonToolBarBTNSMoveSchaetzungNavigation.Items.Add(Me.RibbonButtonMovePrevSchaetzungNavigation)
        Me.RibbonToolBarBTNSMoveSchaetzungNavigation.Items.Add(Me.RibbonButtonMoveNextSchaetzungNavigation)
        Me.RibbonToolBarBTNSMoveSchaetzungNavigation.Items.Add(Me.RibbonButtonMoveLastSchaetzungNavigation)
        Me.RibbonToolBarBTNSMoveSchaetzungNavigation.Name = "RibbonToolBarBTNSMoveSchaetzungNavigation"
        Me.RibbonButtonMoveFirstSchaetzungNavigation.Name = "RibbonButtonMoveFirstSchaetzungNavigation"
        Me.RibbonButtonMoveFirstSchaetzungNavigation.SmallImage = CType(resources.GetObject("RibbonButtonMoveFirstSchaetzungNavigation.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMoveFirstSchaetzungNavigation.ToolTip = "Gehe zur ersten Zeile"
        Me.RibbonButtonMovePrevSchaetzungNavigation.Name = "RibbonButtonMovePrevSchaetzungNavigation"
        Me.RibbonButtonMovePrevSchaetzungNavigation.SmallImage = CType(resources.GetObject("RibbonButtonMovePrevSchaetzungNavigation.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMovePrevSchaetzungNavigation.ToolTip = "Gehe zur vorhergehenden Zeile"
        Me.RibbonButtonMoveNextSchaetzungNavigation.Name = "RibbonButtonMoveNextSchaetzungNavigation"
        Me.RibbonButtonMoveNextSchaetzungNavigation.SmallImage = CType(resources.GetObject("RibbonButtonMoveNextSchaetzungNavigation.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMoveNextSchaetzungNavigation.ToolTip = "Gehe zur nächsten Zeile"
        Me.RibbonButtonMoveLastSchaetzungNavigation.Name = "RibbonButtonMoveLastSchaetzungNavigation"
        Me.RibbonButtonMoveLastSchaetzungNavigation.SmallImage = CType(resources.GetObject("RibbonButtonMoveLastSchaetzungNavigation.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMoveLastSchaetzungNavigation.ToolTip = "Gehe zur letzten Zeile"
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.Items.Add(Me.RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation)
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.Items.Add(Me.RibbonButtonLosebeneAufZuDetailSchaetzungNavigation)
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.Items.Add(Me.RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation)
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.Items.Add(Me.RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation)
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.Items.Add(Me.RibbonSeparator8)
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.Items.Add(Me.RibbonButtonAlleSchaetzwerteAufZuDetailSchaetzungNavigation)
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.Items.Add(Me.RibbonButtonHierarchieKomplettAufSchaetzungNavigation)
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.LargeImage = CType(resources.GetObject("RibbonMenuAufZuGridDetailSchaetzungNavigation.LargeImage"), System.Drawing.Image)
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.Name = "RibbonMenuAufZuGridDetailSchaetzungNavigation"
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.Text = "Anzeige Ebenen"
        Me.RibbonMenuAufZuGridDetailSchaetzungNavigation.ToolTip = "Bestimmte Ebenen in Schätzungstabelle anzeigen"
        Me.RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation.Name = "RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation"
        Me.RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation.SmallImage = CType(resources.GetObject("RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProjektebeneAufZuDetailSchaetzungNavigation.Text = "Projektebene"
        Me.RibbonButtonLosebeneAufZuDetailSchaetzungNavigation.Name = "RibbonButtonLosebeneAufZuDetailSchaetzungNavigation"
        Me.RibbonButtonLosebeneAufZuDetailSchaetzungNavigation.SmallImage = CType(resources.GetObject("RibbonButtonLosebeneAufZuDetailSchaetzungNavigation.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLosebeneAufZuDetailSchaetzungNavigation.Text = "Losebene"
        Me.RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation.Name = "RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation"
        Me.RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation.SmallImage = CType(resources.GetObject("RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBauteilebeneAufZuDetailSchaetzungNavigation.Text = "Bauteilebene"
        Me.RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation.Name = "RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation"
        Me.RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation.SmallImage = CType(resources.GetObject("RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuKostengruppenebeneAufZuDetailSchaetzungNavigation.Text = "Kostengruppenebene"
        Me.RibbonSeparator8.Name = "RibbonSeparator8"
        Me.RibbonButtonAlleSchaetzwerteAufZuDetailSchaetzungNavigation.Name = "RibbonButtonAlleSchaetzwerteAufZuDetailSchaetzungNavigation"
        Me.RibbonButtonAlleSchaetzwerteAufZuDetailSchaetzungNavigation.SmallImage = CType(resources.GetObject("RibbonButtonAlleSchaetzwerteAufZuDetailSchaetzungNavigation.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAlleSchaetzwerteAufZuDetailSchaetzungNavigation.Text = "Alles mit Schätzwerten"
        Me.RibbonButtonHierarchieKomplettAufSchaetzungNavigation.Name = "RibbonButtonHierarchieKomplettAufSchaetzungNavigation"
        Me.RibbonButtonHierarchieKomplettAufSchaetzungNavigation.SmallImage = CType(resources.GetObject("RibbonButtonHierarchieKomplettAufSchaetzungNavigation.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonHierarchieKomplettAufSchaetzungNavigation.Text = "Hierarchie komplett aufklappen"
        Me.RibbonTabDaten.Groups.Add(Me.RibbonGroupWerteDaten)
        Me.RibbonTabDaten.Groups.Add(Me.RibbonGroupVglProjekteDaten)
        Me.RibbonTabDaten.Groups.Add(Me.RibbonGroupDatenbankDaten)
        Me.RibbonTabDaten.Groups.Add(Me.RibbonGroupDiensteDaten)
        Me.RibbonTabDaten.Name = "RibbonTabDaten"
        Me.RibbonTabDaten.Text = "Daten"
        Me.RibbonGroupWerteDaten.Items.Add(Me.RibbonButtonSchaetzpreisanpassungDatenWerte)
        Me.RibbonGroupWerteDaten.Items.Add(Me.RibbonButtonBudgetwertNeuDatenWerte)
        Me.RibbonGroupWerteDaten.Items.Add(Me.RibbonButtonBudgetwertNULLDatenWerte)
        Me.RibbonGroupWerteDaten.Items.Add(Me.RibbonSeparator7)
        Me.RibbonGroupWerteDaten.Items.Add(Me.RibbonButtonBudgetNachSchaetzwertDatenWerte)
        Me.RibbonGroupWerteDaten.Items.Add(Me.RibbonButtonSchaetzwertNachBudgetDatenWerte)
        Me.RibbonGroupWerteDaten.Items.Add(Me.RibbonCheckBoxBudgetspalteSperrenDatenWerte)
        Me.RibbonGroupWerteDaten.Name = "RibbonGroupWerteDaten"
        Me.RibbonGroupWerteDaten.Text = "Werte"
        Me.RibbonButtonSchaetzpreisanpassungDatenWerte.LargeImage = CType(resources.GetObject("RibbonButtonSchaetzpreisanpassungDatenWerte.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzpreisanpassungDatenWerte.Name = "RibbonButtonSchaetzpreisanpassungDatenWerte"
        Me.RibbonButtonSchaetzpreisanpassungDatenWerte.SmallImage = CType(resources.GetObject("RibbonButtonSchaetzpreisanpassungDatenWerte.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzpreisanpassungDatenWerte.Text = "Schätzpreisanpassung"
        Me.RibbonButtonSchaetzpreisanpassungDatenWerte.ToolTip = "Ändern der Schätzpreise für komplette Schätzung<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "oder markierten Be" &
    "reich der Schätzung."
        Me.RibbonButtonBudgetwertNeuDatenWerte.LargeImage = CType(resources.GetObject("RibbonButtonBudgetwertNeuDatenWerte.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonBudgetwertNeuDatenWerte.Name = "RibbonButtonBudgetwertNeuDatenWerte"
        Me.RibbonButtonBudgetwertNeuDatenWerte.SmallImage = CType(resources.GetObject("RibbonButtonBudgetwertNeuDatenWerte.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBudgetwertNeuDatenWerte.Text = "Gesamtbudget neu berechnen"
        Me.RibbonButtonBudgetwertNeuDatenWerte.ToolTip = resources.GetString("RibbonButtonBudgetwertNeuDatenWerte.ToolTip")
        Me.RibbonButtonBudgetwertNULLDatenWerte.LargeImage = CType(resources.GetObject("RibbonButtonBudgetwertNULLDatenWerte.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonBudgetwertNULLDatenWerte.Name = "RibbonButtonBudgetwertNULLDatenWerte"
        Me.RibbonButtonBudgetwertNULLDatenWerte.SmallImage = CType(resources.GetObject("RibbonButtonBudgetwertNULLDatenWerte.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBudgetwertNULLDatenWerte.Text = "Gesamtbudget auf NULL (0) setzen"
        Me.RibbonButtonBudgetwertNULLDatenWerte.ToolTip = "Budgetspalte wird komplett auf NULL gesetzt (geleert)"
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        Me.RibbonButtonBudgetNachSchaetzwertDatenWerte.LargeImage = CType(resources.GetObject("RibbonButtonBudgetNachSchaetzwertDatenWerte.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonBudgetNachSchaetzwertDatenWerte.Name = "RibbonButtonBudgetNachSchaetzwertDatenWerte"
        Me.RibbonButtonBudgetNachSchaetzwertDatenWerte.SmallImage = CType(resources.GetObject("RibbonButtonBudgetNachSchaetzwertDatenWerte.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBudgetNachSchaetzwertDatenWerte.Text = "Budget -> Schätzwert"
        Me.RibbonButtonBudgetNachSchaetzwertDatenWerte.ToolTip = resources.GetString("RibbonButtonBudgetNachSchaetzwertDatenWerte.ToolTip")
        Me.RibbonButtonSchaetzwertNachBudgetDatenWerte.LargeImage = CType(resources.GetObject("RibbonButtonSchaetzwertNachBudgetDatenWerte.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzwertNachBudgetDatenWerte.Name = "RibbonButtonSchaetzwertNachBudgetDatenWerte"
        Me.RibbonButtonSchaetzwertNachBudgetDatenWerte.SmallImage = CType(resources.GetObject("RibbonButtonSchaetzwertNachBudgetDatenWerte.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzwertNachBudgetDatenWerte.Text = "Schätzwert -> Budget"
        Me.RibbonButtonSchaetzwertNachBudgetDatenWerte.ToolTip = "Die Schätzwertspalte wird in die Budgetspalte übertragen."
        Me.RibbonCheckBoxBudgetspalteSperrenDatenWerte.Name = "RibbonCheckBoxBudgetspalteSperrenDatenWerte"
        Me.RibbonCheckBoxBudgetspalteSperrenDatenWerte.Text = "Budgetspalte gesperrt"
        Me.RibbonCheckBoxBudgetspalteSperrenDatenWerte.ToolTip = resources.GetString("RibbonCheckBoxBudgetspalteSperrenDatenWerte.ToolTip")
        Me.RibbonGroupVglProjekteDaten.Items.Add(Me.RibbonButtonVglProHinzuDatenVergleichsprojekte)
        Me.RibbonGroupVglProjekteDaten.Items.Add(Me.RibbonButtonVglProEntfDatenVergleichsprojekte)
        Me.RibbonGroupVglProjekteDaten.Items.Add(Me.RibbonButtonVglProNeuDatenVergleichsprojekte)
        Me.RibbonGroupVglProjekteDaten.Name = "RibbonGroupVglProjekteDaten"
        Me.RibbonGroupVglProjekteDaten.Text = "Vergleichsprojekte"
        Me.RibbonButtonVglProHinzuDatenVergleichsprojekte.LargeImage = CType(resources.GetObject("RibbonButtonVglProHinzuDatenVergleichsprojekte.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonVglProHinzuDatenVergleichsprojekte.Name = "RibbonButtonVglProHinzuDatenVergleichsprojekte"
        Me.RibbonButtonVglProHinzuDatenVergleichsprojekte.SmallImage = CType(resources.GetObject("RibbonButtonVglProHinzuDatenVergleichsprojekte.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVglProHinzuDatenVergleichsprojekte.Text = "Vergleichsprojekte einblenden"
        Me.RibbonButtonVglProHinzuDatenVergleichsprojekte.ToolTip = "Vergleichsprojektspalten in die aktuelle <br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Schätzung einblenden."
        Me.RibbonButtonVglProEntfDatenVergleichsprojekte.LargeImage = CType(resources.GetObject("RibbonButtonVglProEntfDatenVergleichsprojekte.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonVglProEntfDatenVergleichsprojekte.Name = "RibbonButtonVglProEntfDatenVergleichsprojekte"
        Me.RibbonButtonVglProEntfDatenVergleichsprojekte.SmallImage = CType(resources.GetObject("RibbonButtonVglProEntfDatenVergleichsprojekte.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVglProEntfDatenVergleichsprojekte.Text = "Vergleichsprojekte ausblenden"
        Me.RibbonButtonVglProEntfDatenVergleichsprojekte.ToolTip = "Vergleichsprojektspalten aus der aktuelle <br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Schätzung ausblenden."
        Me.RibbonButtonVglProNeuDatenVergleichsprojekte.LargeImage = CType(resources.GetObject("RibbonButtonVglProNeuDatenVergleichsprojekte.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonVglProNeuDatenVergleichsprojekte.Name = "RibbonButtonVglProNeuDatenVergleichsprojekte"
        Me.RibbonButtonVglProNeuDatenVergleichsprojekte.SmallImage = CType(resources.GetObject("RibbonButtonVglProNeuDatenVergleichsprojekte.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVglProNeuDatenVergleichsprojekte.Text = "Erstelle neues Vergleichprojekt"
        Me.RibbonButtonVglProNeuDatenVergleichsprojekte.ToolTip = resources.GetString("RibbonButtonVglProNeuDatenVergleichsprojekte.ToolTip")
        Me.RibbonGroupDatenbankDaten.Items.Add(Me.RibbonButtonSchaetzungReparierenDatenbank)
        Me.RibbonGroupDatenbankDaten.Items.Add(Me.RibbonMenuDatenbankReorganisierenDatenbank)
        Me.RibbonGroupDatenbankDaten.Name = "RibbonGroupDatenbankDaten"
        Me.RibbonGroupDatenbankDaten.Text = "Datenbank"
        Me.RibbonButtonSchaetzungReparierenDatenbank.LargeImage = CType(resources.GetObject("RibbonButtonSchaetzungReparierenDatenbank.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzungReparierenDatenbank.Name = "RibbonButtonSchaetzungReparierenDatenbank"
        Me.RibbonButtonSchaetzungReparierenDatenbank.SmallImage = CType(resources.GetObject("RibbonButtonSchaetzungReparierenDatenbank.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzungReparierenDatenbank.Text = "Aktuelle KP-DB reparieren"
        Me.RibbonMenuDatenbankReorganisierenDatenbank.Items.Add(Me.RibbonButtonProjektdateiReparierenDatenbank)
        Me.RibbonMenuDatenbankReorganisierenDatenbank.Items.Add(Me.RibbonButtonSchaetzungReparierenDatenbank2)
        Me.RibbonMenuDatenbankReorganisierenDatenbank.Items.Add(Me.RibbonButtonLBReorganisierenDatenbank)
        Me.RibbonMenuDatenbankReorganisierenDatenbank.Items.Add(Me.RibbonSeparator14)
        Me.RibbonMenuDatenbankReorganisierenDatenbank.Items.Add(Me.RibbonButtonAdrReparierendatenbank)
        Me.RibbonMenuDatenbankReorganisierenDatenbank.Items.Add(Me.RibbonSeparator15)
        Me.RibbonMenuDatenbankReorganisierenDatenbank.Items.Add(Me.RibbonButtonDPOOLReparieren)
        Me.RibbonMenuDatenbankReorganisierenDatenbank.Name = "RibbonMenuDatenbankReorganisierenDatenbank"
        Me.RibbonMenuDatenbankReorganisierenDatenbank.SmallImage = CType(resources.GetObject("RibbonMenuDatenbankReorganisierenDatenbank.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuDatenbankReorganisierenDatenbank.Text = "Datenbank reparieren"
        Me.RibbonButtonProjektdateiReparierenDatenbank.Name = "RibbonButtonProjektdateiReparierenDatenbank"
        Me.RibbonButtonProjektdateiReparierenDatenbank.SmallImage = CType(resources.GetObject("RibbonButtonProjektdateiReparierenDatenbank.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonProjektdateiReparierenDatenbank.Text = "Projektdatei reparieren"
        Me.RibbonButtonSchaetzungReparierenDatenbank2.Name = "RibbonButtonSchaetzungReparierenDatenbank2"
        Me.RibbonButtonSchaetzungReparierenDatenbank2.SmallImage = CType(resources.GetObject("RibbonButtonSchaetzungReparierenDatenbank2.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSchaetzungReparierenDatenbank2.Text = "Schätzungs-DB akt. Proj. reparieren"
        Me.RibbonButtonLBReorganisierenDatenbank.Name = "RibbonButtonLBReorganisierenDatenbank"
        Me.RibbonButtonLBReorganisierenDatenbank.SmallImage = CType(resources.GetObject("RibbonButtonLBReorganisierenDatenbank.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLBReorganisierenDatenbank.Text = "LB-Inhaltsdatei für Stammtexte reorganisieren"
        Me.RibbonSeparator14.Name = "RibbonSeparator14"
        Me.RibbonButtonAdrReparierendatenbank.Name = "RibbonButtonAdrReparierendatenbank"
        Me.RibbonButtonAdrReparierendatenbank.SmallImage = CType(resources.GetObject("RibbonButtonAdrReparierendatenbank.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAdrReparierendatenbank.Text = "Adressdatei reparieren"
        Me.RibbonSeparator15.Name = "RibbonSeparator15"
        Me.RibbonButtonDPOOLReparieren.Name = "RibbonButtonDPOOLReparieren"
        Me.RibbonButtonDPOOLReparieren.SmallImage = CType(resources.GetObject("RibbonButtonDPOOLReparieren.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDPOOLReparieren.Text = "Vorgabedatei KG...(DPOOL) reparieren"
        Me.RibbonGroupDiensteDaten.Items.Add(Me.RibbonButtonBerechtvergabeDatenDienste)
        Me.RibbonGroupDiensteDaten.Items.Add(Me.RibbonMenuOptionenDatenDienste)
        Me.RibbonGroupDiensteDaten.Items.Add(Me.RibbonButtonDINBezReorgDatenDienste)
        Me.RibbonGroupDiensteDaten.Items.Add(Me.RibbonButtonDelNULLWertZeilenDatenDienste)
        Me.RibbonGroupDiensteDaten.Items.Add(Me.RibbonButtonDimBearbDatenDienste)
        Me.RibbonGroupDiensteDaten.Items.Add(Me.RibbonButtonKGAnlegenSchaetzungBearbeiten)
        Me.RibbonGroupDiensteDaten.Items.Add(Me.RibbonButtonCADDefDienste)
        Me.RibbonGroupDiensteDaten.Name = "RibbonGroupDiensteDaten"
        Me.RibbonGroupDiensteDaten.Text = "Dienste"
        Me.RibbonButtonBerechtvergabeDatenDienste.Name = "RibbonButtonBerechtvergabeDatenDienste"
        Me.RibbonButtonBerechtvergabeDatenDienste.SmallImage = CType(resources.GetObject("RibbonButtonBerechtvergabeDatenDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBerechtvergabeDatenDienste.Text = "Berechtigungsvergabe"
        Me.RibbonButtonBerechtvergabeDatenDienste.ToolTip = "Vergeben von Lese-, Schreibe-,<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Besitzerberechtigungen für das aktuelle<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Kostenplanungsproj" &
    "ekt."
        Me.RibbonMenuOptionenDatenDienste.Items.Add(Me.RibbonButtonAllgemeineOptsDatenDienste)
        Me.RibbonMenuOptionenDatenDienste.Items.Add(Me.RibbonSeparatorRibbonMenuOptionen1)
        Me.RibbonMenuOptionenDatenDienste.Items.Add(Me.RibbonButtonDatenfelderEinstellenDatenDienste)
        Me.RibbonMenuOptionenDatenDienste.Items.Add(Me.RibbonButtonAufStandardZurueckDatenDienste)
        Me.RibbonMenuOptionenDatenDienste.Name = "RibbonMenuOptionenDatenDienste"
        Me.RibbonMenuOptionenDatenDienste.SmallImage = CType(resources.GetObject("RibbonMenuOptionenDatenDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonMenuOptionenDatenDienste.Text = "Optionen"
        Me.RibbonButtonAllgemeineOptsDatenDienste.Name = "RibbonButtonAllgemeineOptsDatenDienste"
        Me.RibbonButtonAllgemeineOptsDatenDienste.SmallImage = CType(resources.GetObject("RibbonButtonAllgemeineOptsDatenDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAllgemeineOptsDatenDienste.Text = "Allgemeine Optionen"
        Me.RibbonButtonAllgemeineOptsDatenDienste.ToolTip = "Allgemeine Kostenplanungsoptionen.<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Z.B.: Festlegen der Anzahl zu " &
    "merkender zuletzt<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "bearbeiteten Schätzungen. "
        Me.RibbonSeparatorRibbonMenuOptionen1.Name = "RibbonSeparatorRibbonMenuOptionen1"
        Me.RibbonButtonDatenfelderEinstellenDatenDienste.Name = "RibbonButtonDatenfelderEinstellenDatenDienste"
        Me.RibbonButtonDatenfelderEinstellenDatenDienste.SmallImage = CType(resources.GetObject("RibbonButtonDatenfelderEinstellenDatenDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDatenfelderEinstellenDatenDienste.Text = "Datenfelder Einstellen"
        Me.RibbonButtonDatenfelderEinstellenDatenDienste.ToolTip = "Spalten der Schätzungstabelle verschieben<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "und die Möglichkeit ver" &
    "schiedene Ansichten<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "zu speichern."
        Me.RibbonButtonAufStandardZurueckDatenDienste.Name = "RibbonButtonAufStandardZurueckDatenDienste"
        Me.RibbonButtonAufStandardZurueckDatenDienste.SmallImage = CType(resources.GetObject("RibbonButtonAufStandardZurueckDatenDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAufStandardZurueckDatenDienste.Text = "Tabelle auf Standard zurücksetzen"
        Me.RibbonButtonAufStandardZurueckDatenDienste.ToolTip = "Schätzungstabellenansicht auf Standardeinstellung<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "zurüc" &
    "ksetzen."
        Me.RibbonButtonDINBezReorgDatenDienste.LargeImage = CType(resources.GetObject("RibbonButtonDINBezReorgDatenDienste.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDINBezReorgDatenDienste.Name = "RibbonButtonDINBezReorgDatenDienste"
        Me.RibbonButtonDINBezReorgDatenDienste.SmallImage = CType(resources.GetObject("RibbonButtonDINBezReorgDatenDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDINBezReorgDatenDienste.Text = "DIN-/LB-Bezeichnungen reorganisieren"
        Me.RibbonButtonDINBezReorgDatenDienste.ToolTip = "DIN-/LB-Bezeichnungen der aktuellen Schätzung<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "aus Kostengruppenpool bzw" &
    ". Leistungsbereichepool<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "neu laden."
        Me.RibbonButtonDelNULLWertZeilenDatenDienste.LargeImage = CType(resources.GetObject("RibbonButtonDelNULLWertZeilenDatenDienste.LargeImage"), System.Drawing.Image)
        Me.RibbonButtonDelNULLWertZeilenDatenDienste.Name = "RibbonButtonDelNULLWertZeilenDatenDienste"
        Me.RibbonButtonDelNULLWertZeilenDatenDienste.SmallImage = CType(resources.GetObject("RibbonButtonDelNULLWertZeilenDatenDienste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDelNULLWertZeilenDatenDienste.Text = "Lösche NULL(0)-Wertzeilen"
        Me.RibbonButtonDelNULLWertZeilenDatenDienste.ToolTip = "Alle Zeilen mit Budget- und Schätzwert NULL (0) aus Schätzung löschen.<br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Dies beschl" &
    "eunigt das laden der Schätzung."
        Me.RibbonButtonDimBearbDatenDienste.LargeImage = CType(resources.GetObject("RibbonButtonDimBearbDatenDienste.LargeImage"), System.Drawing.Image)
    End Sub

End Class
