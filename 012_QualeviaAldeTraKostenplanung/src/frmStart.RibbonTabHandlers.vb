' Connects the form's ribbon controls to the form's existing behaviour. Most handlers pass their
' sender and e on to an existing menu or toolstrip handler, so the ribbon and the menus run the
' same code. A few handlers have their own logic. One starts sibling programs chosen by the button
' Tag, passing the current project as "PRJ:<number>". Another copies a project's estimates into a
' target project, then refreshes tvProjekte and reselects a node there. Others open the search
' dialog for the focused tree or grid, or open web pages through a helper object that is released
' after each use. They share form state such as KoProjektAktuell, bIsKostenschaetzungView,
' _SearchDialog and tvProjekte.
Imports System.Runtime.InteropServices
Imports System.IO.File
Imports System.Math

Imports vb = Microsoft.VisualBasic
Imports BPCoreLib

Imports Qualevia.AldeTra.BPMassen
Imports DbDocNET

Imports STU = BPCoreLib.ModStringUtDNET

Imports System.Security.Cryptography
Imports Microsoft


Imports System.Drawing.Printing
Imports Qualevia.Allgemein.bpDBDElemente
Imports Qualevia.Allgemein.BPSearchDialogNET

Imports DATANORM


Imports Kostenplanung.System.Threading


Imports DAO

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm



#Region "PartAnsichtsverwaltung"

#End Region
#Region "Partial Massen"
#End Region
#Region "Ribbonbar"
#End Region

#Region "Tool / Statusleiste"
#End Region
#Region "Hilfe-Ribbon"
#End Region
    '20130308
#Region "neue Ribbonpunkte aus 4.9.4209.02"
    ''' <summary>
    ''' Like most handlers below, this one only delegates: the ribbon button itself is passed on as
    ''' sender, so any target handler that inspects sender sees a ribbon item rather than a menu
    ''' item.
    ''' </summary>
    Private Sub RibbonButtonEigenemEXCELFormatImportIntSchnitt_Click(sender As Object, e As EventArgs) Handles RibbonButtonEigenemEXCELFormatImportIntSchnitt.Click

        mnuAusExcel_Click(sender, e)

    End Sub

    Private Sub RibbonButtonProLVsImportIntSchnitt_Click(sender As Object, e As EventArgs) Handles RibbonButtonProLVsImportIntSchnitt.Click

        mnuAusLVsToolStripMenuItem_Click(sender, e)

    End Sub

    Private Sub RibbonButtonKostenschaetzungAltImportIntSchnitt_Click(sender As Object, e As EventArgs) Handles RibbonButtonKostenschaetzungAltImportIntSchnitt.Click

        mnuAusAlterKostenschaetzung_Click(sender, e)

    End Sub

    Private Sub RibbonButtonSAPImportEXtSchnitt_Click(sender As Object, e As EventArgs) Handles RibbonButtonSAPImportEXtSchnitt.Click

        mnuAusSAP_Click(sender, e)

    End Sub

    Private Sub RibbonButtonSIRADOSMDIImportExtSchnitt_Click(sender As Object, e As EventArgs) Handles RibbonButtonSIRADOSMDIImportExtSchnitt.Click

        mnuAusMDIDatei_Click(sender, e)

    End Sub

    Private Sub RibbonButtonAMADEUSDatexImportExtSchnitt_Click(sender As Object, e As EventArgs) Handles RibbonButtonAMADEUSDatexImportExtSchnitt.Click

        AusAMADEUSDatex_Click(sender, e)

    End Sub

    Private Sub RibbonButtonBKIXMLImportExtSchnitt_Click(sender As Object, e As EventArgs) Handles RibbonButtonBKIXMLImportExtSchnitt.Click

        mnuAusBKI_Click(sender, e)

    End Sub

    Private Sub RibbonButtonSichProExportDatensich_Click(sender As Object, e As EventArgs) Handles RibbonButtonSichProExportDatensich.Click

        mnuSichernProjekte_Click(sender, e)

    End Sub

    Private Sub RibbonButtonSichKPLTeilExportDatensich_Click(sender As Object, e As EventArgs) Handles RibbonButtonSichKPLTeilExportDatensich.Click

        mnuTeilsicherungKostenplanung_Click(sender, e)

    End Sub

    Private Sub RibbonButtonSichKPLExportDatensich_Click(sender As Object, e As EventArgs) Handles RibbonButtonSichKPLExportDatensich.Click

        mnuSichernKostenschaetzung_Click(sender, e)

    End Sub

    Private Sub RibbonButtonLVErstellenExportSchnitt_Click(sender As Object, e As EventArgs) Handles RibbonButtonLVErstellenExportSchnitt.Click

        mnuLVfuerAVAerstellen_Click(sender, e)

    End Sub

    Private Sub RibbonButtonExpNachExportSchnitt_Click(sender As Object, e As EventArgs) Handles RibbonButtonExpNachExportSchnitt.Click

        mnuExportierenNach_Click(sender, e)

    End Sub

    Private Sub RibbonButtonSchaetzungAktualisierenAnsicht_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchaetzungAktualisierenAnsicht.Click

        mnuAktualisieren_Click(sender, e)

    End Sub

    Private Sub RibbonButtonProjektBaumAktualisierenAnsicht_Click(sender As Object, e As EventArgs) Handles RibbonButtonProjektBaumAktualisierenAnsicht.Click

        mnuAktualisierenProjektbaum_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Calling handler methods directly raises no events, so the CheckedChanged handler is invoked
    ''' explicitly after the Click handler, in that order, with the ribbon check box as sender.
    ''' </summary>
    Private Sub RibbonCheckBoxZusfassAnsichtFensterelemente_Click(sender As Object, e As EventArgs) Handles RibbonCheckBoxZusfassAnsichtFensterelemente.Click

        mnuZusfasGridEin_Click(sender, e)
        mnuZusfasGridEin_CheckedChanged(sender, e)

    End Sub

    Private Sub RibbonCheckBoxBudgetpufferAnsichtFensterelemente_Click(sender As Object, e As EventArgs) Handles RibbonCheckBoxBudgetpufferAnsichtFensterelemente.Click


        ' The Click handler belongs to mnuUnterenBereichEinblenden, while the CheckedChanged
        ' handler called next is the one of mnuAktivleisteEinAusblenden.
        mnuUnterenBereichEinblenden_Click(sender, e)
        mnuAktivleisteEinAusblenden_CheckedChanged(sender, e)

    End Sub

    Private Sub RibbonCheckBoxProBaumAnsichtFensterelemente_Click(sender As Object, e As EventArgs) Handles RibbonCheckBoxProBaumAnsichtFensterelemente.Click


        ' Same Click-then-CheckedChanged pairing as the other window-element check boxes, here for
        ' the project tree menu entry.
        mnuTreeEinblenden_Click(sender, e)
        mnuTreeEinblenden_CheckedChanged(sender, e)

    End Sub

    ''' <summary>
    ''' One handler serves all module-start buttons and chooses the program from the clicked item's
    ''' Tag. Each Tag maps to an executable path and, for project-related modules, to the current
    ''' project as the argument. A Tag not listed in the Select Case leaves the path empty, so
    ''' nothing is started and no message is shown.
    ''' </summary>
    Private Sub RibbonButtonXXXModuleModulstart_Click(sender As Object, e As EventArgs) Handles RibbonButtonProjektorganisationModuleModulstart.Click,
    RibbonButtonAVAModuleModulstart.Click, RibbonButtonKostenmanagerModuleModulstart.Click, RibbonButtonRaumbuchModuleModulstart.Click,
     RibbonButtonKostenplanungModuleModulstart.Click, RibbonButtonProkosauswertungModuleModulstart.Click, RibbonButtonDokumanagerModuleModulstart.Click,
        RibbonButtonDatanormModuleModulstart.Click, RibbonButtonAdressenModuleExtras.Click, RibbonButtonListengeneratorModuleExtras.Click

        ' Without a current project the argument stays empty; otherwise ProNr "4711", for example,
        ' becomes the argument "PRJ:4711".
        Dim strProId As String = ""

        If KoProjektAktuell IsNot Nothing Then
            strProId = KoProjektAktuell.ProNr
        End If

        ' The prefix is added only to a non-empty number, so an empty ProNr never yields a bare
        ' "PRJ:".
        If strProId <> "" Then
            strProId = "PRJ:" & strProId
        End If

        ' Every button wired to this handler must be a RibbonItem with a Tag set; DirectCast
        ' throws on any other sender, and ToString fails when Tag is Nothing.
        Dim strAnwendung As String = DirectCast(sender, C1.Win.C1Ribbon.RibbonItem).Tag.ToString()

        Dim strPfad As String = ""
        Dim strParameter As String = ""

        Select Case strAnwendung

            Case "PROORG"
                strPfad = ModBpIniNET.WinPfad("PROGRAMM", False) & "Projektverwaltung.exe"
                strParameter = strProId

            Case "AVA"
                strPfad = ModBpIniNET.WinPfad("PROGRAMM", False) & "ava.exe"
                strParameter = strProId

            Case "KOMA"
                strPfad = ModBpIniNET.WinPfad("PROGRAMM", False) & "obj.exe"
                strParameter = strProId

            Case "RAUMBUCH"
                strPfad = ModBpIniNET.WinPfad("PROGRAMM", False) & "Raumbuch.exe"
                strParameter = strProId

            Case "KPL"
                ' The KPL and ADR cases resolve their path through FunktionenNET.GetEXEmitPfad,
                ' while all other cases append the file name to the PROGRAMM path from
                ' ModBpIniNET.WinPfad.
                strPfad = FunktionenNET.GetEXEmitPfad("Kostenplanung.exe")
                strParameter = strProId

            Case "PROKOS"
                strPfad = ModBpIniNET.WinPfad("PROGRAMM", False) & "ProKos.exe"
                strParameter = strProId

            Case "DOKU"
                strPfad = ModBpIniNET.WinPfad("PROGRAMM", False) & "BechTexte32.exe"
                strParameter = strProId

            ' DATANORM, ADR and DESGEN are always started without the project argument, even when
            ' a project is current.
            Case "DATANORM"
                strPfad = ModBpIniNET.WinPfad("PROGRAMM", False) & "Datanorm.exe"
                strParameter = ""

            Case "ADR"
                strPfad = FunktionenNET.GetEXEmitPfad("AdressManager.exe")
                strParameter = ""

            Case "DESGEN"
                strPfad = ModBpIniNET.WinPfad("PROGRAMM", False) & "DesGen32.exe"
                strParameter = ""

        End Select

        If strPfad <> "" Then
            ' A missing executable is reported with its full path and the project it would get,
            ' instead of failing in Process.Start.
            If System.IO.File.Exists(strPfad) = False Then
                ' Trim drops the trailing blank left when the parameter is empty, so the message
                ' shows just the path for those modules.
                MsgBox(Trt("Programm nicht verfügbar!") & vbLf & (strPfad & " " & strParameter).Trim, vb.MsgBoxStyle.Information Or vb.MsgBoxStyle.SystemModal, Trt(GlobalAppName))
            Else
                Dim pSI As New System.Diagnostics.ProcessStartInfo(strPfad, strParameter)
                ' With UseShellExecute the program is started through the Windows shell, and the
                ' parameter string is handed over unchanged as its command line.
                pSI.UseShellExecute = True
                System.Diagnostics.Process.Start(pSI)

            End If
        End If

    End Sub

    ''' <summary>
    ''' The view number is the single character that directly follows the
    ''' "RibbonToggleButtonAnsicht" prefix in the button's Name. For example,
    ''' "RibbonToggleButtonAnsicht3AnsichtSchaetzungstab" yields "3" and TSMIAnsicht3; any other
    ''' character falls back to view 1. The matching menu item, not the ribbon button, is passed as
    ''' sender to TSMIAnsichtX_Click.
    ''' </summary>
    Private Sub RibbonToggleButtonAnsichtXAnsichtSchaetzungstab_Click(sender As Object, e As EventArgs) Handles RibbonToggleButtonAnsicht1AnsichtSchaetzungstab.Click,
        RibbonToggleButtonAnsicht2AnsichtSchaetzungstab.Click, RibbonToggleButtonAnsicht3AnsichtSchaetzungstab.Click,
        RibbonToggleButtonAnsicht4AnsichtSchaetzungstab.Click, RibbonToggleButtonAnsicht5AnsichtSchaetzungstab.Click

        Dim strNameRibbonToggleButton As String = DirectCast(sender, C1.Win.C1Ribbon.RibbonToggleButton).Name
        Dim menu As ToolStripMenuItem = Nothing

        ' Substring throws if a wired button's Name is no longer than the prefix, so every toggle
        ' button must keep the prefix-plus-digit naming.
        Select Case strNameRibbonToggleButton.Substring("RibbonToggleButtonAnsicht".Length, 1)
            Case "1" : menu = TSMIAnsicht1
            Case "2" : menu = TSMIAnsicht2
            Case "3" : menu = TSMIAnsicht3
            Case "4" : menu = TSMIAnsicht4
            Case "5" : menu = TSMIAnsicht5
            Case Else : menu = TSMIAnsicht1
        End Select

        TSMIAnsichtX_Click(menu, e)

    End Sub

    Private Sub RibbonMenuAnsichtenAnsichtSchaetzungstab_DropDown(sender As Object, e As EventArgs) Handles RibbonMenuAnsichtenAnsichtSchaetzungstab.DropDown
        ' The toolstrip drop-down button TSDDBAnsicht is passed as sender instead of the ribbon
        ' menu, so the opening logic runs against its own toolstrip button.
        TSDDBAnsicht_DropDownOpening(TSDDBAnsicht, e)
    End Sub

    Private Sub RibbonButtonBerechtvergabeDatenDienste_Click(sender As Object, e As EventArgs) Handles RibbonButtonBerechtvergabeDatenDienste.Click

        mnuBerechtigungsvergabe_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Shared by the context-menu entry and the ribbon button. It creates a new estimate at
    ''' position cKoKostenGrpHead.NachElemente with empty reference and name. The calculation-way
    ''' and AVA-movement flags are True; the remaining flags and the last argument are False.
    ''' </summary>
    Private Sub RibbonButtonNeuElementeSchaetzungStartBearbeiten_Click(sender As Object, e As EventArgs) Handles popmnuNeuNachElement.Click,
        RibbonButtonNeuElementeSchaetzungStartBearbeiten.Click

        Dim strPos As String = cKoKostenGrpHead.NachElemente
        Dim strRef As String = ""
        Dim strBez As String = ""

        Dim bWarum As Boolean = False
        Dim bOptGefunden As Boolean = False

        Dim bRechenwgKopieren As Boolean = True
        Dim bAVABewegKopieren As Boolean = True

        Dim bInitBLMerkm As Boolean = False
        neuKostenschaetzung(strPos, strRef, strBez, bWarum, bOptGefunden, bRechenwgKopieren, bAVABewegKopieren, bInitBLMerkm, False)

    End Sub

    Private Sub RibbonButtonBeendenApplicationMenuLeft_Click(sender As Object, e As EventArgs) Handles RibbonButtonBeendenApplicationMenuLeft.Click

        RibbonButtonBeendenApplicationMenu_Click(sender, e)

    End Sub

    Private Sub RibbonButtonAllgemeineOptsApplicationMenuLeft_Click(sender As Object, e As EventArgs) Handles RibbonButtonAllgemeineOptsApplicationMenuLeft.Click

        RibbonButtonAllgemeineOptsApplicationMenu_Click(sender, e)

    End Sub

    Private Sub RibbonButtonMassenberechnungSchätzungInhalt_Click(sender As Object, e As EventArgs) Handles RibbonButtonMassenberechnungSchätzungInhalt.Click

        ' Quantity calculation is refused outside the estimate view, before the grid row is
        ' examined at all.
        If bIsKostenschaetzungView = False Then
            MsgBox(Trt("Massenberchnung nur in Schätzungsansicht aufrufbar!"), MsgBoxStyle.Information, Trt("Massenberechnung"))
            Exit Sub
        End If

        With C1FlexGridClassicDetail
            ' A row is locked for quantity calculation when the Data of its MENGE cell holds
            ' ModC1FlexNetC.sperrFarbeFlex; only the current row (.Row) is checked.
            If .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpData, .Row, .ColIndex("MENGE")).Equals(ModC1FlexNetC.sperrFarbeFlex) Then
                MsgBox(Trt("Für die aktuelle Zeile ist keine Masssenberechnung möglich!"), MsgBoxStyle.Information, Trt("Massenberechnung"))
                Exit Sub
            End If
        End With

        ' bMassenClosed is shared form state; it is set to False immediately before every
        ' MassenCall.
        bMassenClosed = False


        MassenCall()

    End Sub

    Private Sub RibbonButtonCollapseDetailGrid_Click(sender As Object, e As EventArgs)

        Me.TSMICollapseDetailGrid_Click(sender, Nothing)

    End Sub

    Private Sub RibbonButtonAlleSchaetzwerteAufZuDetailSchaetzungNavigation_Click(sender As Object, e As EventArgs) Handles RibbonButtonAlleSchaetzwerteAufZuDetailSchaetzungNavigation.Click

        TSMIAllesMitSchaetzwerten_Click(sender, e)

    End Sub


    ''' <summary>
    ''' Copies estimates of the current project into a target project chosen in frmProKPLsKopieren.
    ''' An empty QuellSchaetzungsArt copies all estimates; otherwise only those whose NachLBoderDIN
    ''' equals the name derived from the selected display name. Afterwards the project tree is
    ''' refreshed and the target node is reselected. Without a current project nothing happens.
    ''' </summary>
    Private Sub RibbonButtonProjektKPLsKopierenStartProjekt_Click(sender As Object, e As EventArgs) Handles RibbonButtonProjektKPLsKopierenStartProjekt.Click

        Dim ProQuell As cKoProjekt = KoProjektAktuell

        If ProQuell Is Nothing Then
            Exit Sub
        End If

        Dim frmProKPLs As New frmProKPLsKopieren
        frmProKPLs.ProQuell = ProQuell
        frmProKPLs.ShowDialog()
        If frmProKPLs.bOK Then
            ' All dialog results are read into locals before the dialog is disposed, because the
            ' form is not touched again after Dispose.
            Dim strArtKPL As String = frmProKPLs.QuellSchaetzungsArt
            Dim strProZielNr As String = frmProKPLs.ProZielNr
            Dim strProZielBez As String = frmProKPLs.ProZielBez

            frmProKPLs.Dispose()
            frmProKPLs = Nothing

            ' für Fehlerprotokoll nach dem Kopieren
            Dim clsFehlProtoLog As New FehlerProtokollierungNET.clsFehlerProtokoll
            Dim colChapter As New Collection

            Dim ProZiel As New cKoProjekt

            Try

                ' The cursor animation is ended in Finally, so it stops even when the copy loop
                ' fails.
                Me.StartCursorAnimation()

                ProZiel.ProNr = strProZielNr
                ' An existing target project number is loaded; otherwise a new project is created
                ' with the entered name and saved before any estimate is added to it.
                If ProZiel.Exist > 0 Then
                    ProZiel.Laden()
                Else
                    ProZiel.ProBez = strProZielBez
                    ProZiel.Speichern()

                End If

                For Each KoBKBNet As cKoBKBNet In ProQuell.KoBKBNetCol

                    ' Example: with an empty type every estimate passes; with a display name whose
                    ' internal name is "DIN", only estimates whose NachLBoderDIN is "DIN" are
                    ' copied.
                    If strArtKPL = "" OrElse cKoKostenGrpHead.GetNameFromAnzeigeName(strArtKPL) = KoBKBNet.NachLBoderDIN Then
                        ' kopieren aus KoBKBNetAktuell
                        KoBKBNet.Laden()

                        With KoBKBNet

                            ' The new estimate takes its method, name, gross flag, currency, tax
                            ' setting and comparison flag from the source. The following block
                            ' then treats ProZiel.KoBKBNetAktuell as the copy target.
                            ProZiel.neuKostenschaetzung(.NachLBoderDIN, .Bezeichnung, .BruttoFlag, .Waehrung, .MWStLosBauFre, .bVergl, False)

                            ' This inner Try reports a failing estimate by its Bezeichnung and
                            ' lets the loop continue with the next one. An error outside it, such
                            ' as in loading the target project, ends the whole loop via the outer
                            ' Catch.
                            Try
                                With ProZiel.KoBKBNetAktuell    ' aktuelle Einstellung wird fortgeführt.

                                    .Laden()
                                    ' Contents are copied into the freshly created estimate.
                                    ProQuell.copyKostenschaetzung(KoBKBNet, ProZiel.KoBKBNetAktuell, False, True, True)

                                End With

                            Catch ex As Exception

                                MsgBox(Trt("Fehler beim Kopieren der Schätzung") & " " & KoBKBNet.Bezeichnung & vbLf & ex.Message, MsgBoxStyle.Exclamation, Trt(GlobalAppName))

                            End Try

                        End With
                    End If

                Next

            Catch ex As Exception

                MsgBox(Trt("Fehler beim Kopieren der Schätzungen") & vbLf & ex.Message, MsgBoxStyle.Exclamation, Trt(GlobalAppName))

            Finally
                Me.EndCursorAnimation()

            End Try

            ' aktualisieren und im Baum auf Projekt setzen!!
            RibbonButtonProjektBaumAktualisierenAnsicht_Click(Nothing, Nothing)

            ' den jetzt vorhandenen Knoten suchen
            Try

                ' The AfterSelect handler is detached while selecting by key "P" & ID, so the
                ' programmatic selection does not run the selection logic. If this throws, the
                ' source project's node is tried, and as a last resort the first root node is
                ' selected when none is selected.
                RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect

                Me.tvProjekte.SelectedNode = Me.tvProjekte.Nodes("P" & ProZiel.ID)

                AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect

            Catch ex As Exception

                Try
                    RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect

                    Me.tvProjekte.SelectedNode = Me.tvProjekte.Nodes("P" & ProQuell.ID)

                    AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect

                Catch exIn As Exception

                    If Me.tvProjekte.Nodes.Count > 0 Then
                        If Me.tvProjekte.SelectedNode Is Nothing Then
                            Me.tvProjekte.SelectedNode = Me.tvProjekte.Nodes(0)
                        End If
                    End If


                End Try

            End Try

            ' Setting SelectedNode to Nothing and back is a real selection change, so with the
            ' handler reattached AfterSelect fires for the chosen node before it is expanded.
            If Me.tvProjekte.SelectedNode IsNot Nothing Then
                Dim CurrentNode As TreeNode = Me.tvProjekte.SelectedNode

                Me.tvProjekte.SelectedNode = Nothing
                Me.tvProjekte.SelectedNode = CurrentNode
                Me.tvProjekte.SelectedNode.Expand()

            End If

        Else
            ' On cancel the dialog is disposed without reading any of its values.
            frmProKPLs.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' öffnen des AnsichtEditors
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle_Click(sender As Object, e As EventArgs) Handles RibbonButtonAnsichtenVerwaltenAnsichtSchaetzungstabelle.Click

        mnuOptDatenfelderEinstellen_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Aufrufen des Ziele "Standardansicht"
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RibbonButtonStandardansichtAnsichtSchaetzungstabelle_Click(sender As Object, e As EventArgs) Handles RibbonButtonStandardansichtAnsichtSchaetzungstabelle.Click

        mnuAufStandardZuruecksetzen_Click(sender, e)

    End Sub

    ''' <summary>
    ''' modifier ctrl und Shift werden nicht durchgreicht, weil nicht wirksam!
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RibbonButtonSoftwareServiceHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonSoftwareServiceHelp.Click

        ' Each help button creates a bp_Runtime.bp_Misc object and passes one enumWWW_Contact
        ' value to GoToWeb. The object is released at once.
        Dim bp_Misc As bp_Runtime.bp_Misc = New bp_Runtime.bp_Misc

        bp_Misc.GoToWeb(bp_Runtime.enumWWW_Contact.Software_Service, Nothing)

        If bp_Misc IsNot Nothing Then
            ' When bp_Misc is a COM wrapper, ReleaseComObject frees it immediately instead of
            ' leaving it to garbage collection. For a managed object, the IsComObject check skips
            ' the release.
            If System.Runtime.InteropServices.Marshal.IsComObject(bp_Misc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp_Misc)
        End If

        bp_Misc = Nothing
    End Sub

    ''' <summary>
    ''' modifier ctrl und Shift werden nicht durchgreicht, weil nicht wirksam!
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RibbonButtonProduktInformationHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonProduktInformationHelp.Click
        Dim bp_Misc As bp_Runtime.bp_Misc = New bp_Runtime.bp_Misc

        bp_Misc.GoToWeb(bp_Runtime.enumWWW_Contact.Produktinformation, Nothing)

        If bp_Misc IsNot Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(bp_Misc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp_Misc)
        End If
        bp_Misc = Nothing

    End Sub

    ''' <summary>
    ''' modifier ctrl und Shift werden nicht durchgreicht, weil nicht wirksam!
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RibbonButtonKontakteHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonKontakteHelp.Click
        Dim bp_Misc As bp_Runtime.bp_Misc = New bp_Runtime.bp_Misc

        bp_Misc.GoToWeb(bp_Runtime.enumWWW_Contact.Kontakt, Nothing)

        If bp_Misc IsNot Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(bp_Misc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp_Misc)
        End If

        bp_Misc = Nothing
    End Sub

    ''' <summary>
    ''' modifier ctrl und Shift werden nicht durchgreicht, weil nicht wirksam!
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RibbonButtonSchulungHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchulungHelp.Click
        Dim bp_Misc As bp_Runtime.bp_Misc = New bp_Runtime.bp_Misc

        bp_Misc.GoToWeb(bp_Runtime.enumWWW_Contact.Schulung, Nothing)

        If bp_Misc IsNot Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(bp_Misc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp_Misc)
        End If

        bp_Misc = Nothing
    End Sub

    ''' <summary>
    ''' modifier ctrl und Shift werden nicht durchgreicht, weil nicht wirksam!
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RibbonButtonOnlineBestellungHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonOnlineBestellungHelp.Click
        Dim bp_Misc As bp_Runtime.bp_Misc = New bp_Runtime.bp_Misc

        bp_Misc.GoToWeb(bp_Runtime.enumWWW_Contact.Onlinebestellung, Nothing)

        If bp_Misc IsNot Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(bp_Misc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp_Misc)
        End If
        bp_Misc = Nothing

    End Sub

    Private Sub RibbonButtonQualeviaHomepageHelp_Click(sender As Object, e As EventArgs) Handles RibbonButtonQualeviaHomepageHelp.Click
        Dim bp_Misc As bp_Runtime.bp_Misc = New bp_Runtime.bp_Misc

        bp_Misc.GoToWeb(bp_Runtime.enumWWW_Contact.BP_Internet, Nothing)

        If bp_Misc IsNot Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(bp_Misc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp_Misc)
        End If
        bp_Misc = Nothing

    End Sub
    Private Sub RibbonToggleButtonAktivOrNotSchaetzungAktionen_Click(sender As Object, e As EventArgs) Handles RibbonToggleButtonAktivOrNotSchaetzungAktionen.Click

        popmnuSchaetzungAKTIVSetzen_Click(sender, e)

    End Sub

    ''' <summary>
    ''' zuerst die Stati bearbeiten
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RibbonMenuEinstellungenSchaetzungAktionen_DropDown(sender As Object, e As EventArgs) Handles RibbonMenuEinstellungenSchaetzungAktionen.DropDown

        ' Runs when the settings menu opens, so the toggle's state and text match the current
        ' estimate each time. In the estimate view, Pressed mirrors AktiveSchaetzung and the text
        ' switches to the remove wording when pressed. Without a project or estimate, the toggle
        ' stays enabled with the set wording, and Pressed keeps its previous value.
        If bIsKostenschaetzungView Then
            Me.RibbonToggleButtonAktivOrNotSchaetzungAktionen.Enabled = True
            Me.RibbonToggleButtonAktivOrNotSchaetzungAktionen.Text = Trt("AKTIV-Kennung setzen")

            If Not KoProjektAktuell Is Nothing Then
                Dim KoBKBNetAktuell As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                If KoBKBNetAktuell IsNot Nothing Then

                    Me.RibbonToggleButtonAktivOrNotSchaetzungAktionen.Pressed = KoBKBNetAktuell.AktiveSchaetzung

                    If Me.RibbonToggleButtonAktivOrNotSchaetzungAktionen.Pressed = True Then
                        Me.RibbonToggleButtonAktivOrNotSchaetzungAktionen.Text = Trt("AKTIV-Kennung entfernen")
                    End If

                End If
            End If

            Me.RibbonMenuPhaseZuordnenSchaetzungAktionen.Enabled = True

        Else

            ' Outside the estimate view both the active toggle and the phase menu are disabled,
            ' and the text is reset to the set wording.
            Me.RibbonToggleButtonAktivOrNotSchaetzungAktionen.Enabled = False
            Me.RibbonToggleButtonAktivOrNotSchaetzungAktionen.Text = Trt("AKTIV-Kennung setzen")

            Me.RibbonMenuPhaseZuordnenSchaetzungAktionen.Enabled = False
        End If


    End Sub


    Private Sub RibbonMenuPhaseZuordnenSchaetzungAktionen_DropDown(sender As Object, e As EventArgs) Handles RibbonMenuPhaseZuordnenSchaetzungAktionen.DropDown

        ' Called on each drop-down of the ribbon phase menu; fill_MenuPhasenZuordnen receives the
        ' context menu popmnuPhaseZuordnen together with this ribbon menu.
        fill_MenuPhasenZuordnen(popmnuPhaseZuordnen, RibbonMenuPhaseZuordnenSchaetzungAktionen)


    End Sub

    Private Sub RibbonToggleButtonPhaseXZuordnen_Click(sender As Object, e As EventArgs)

        ' The type test is exact, so a sender of a class derived from RibbonToggleButton is
        ' ignored. The button's Tag must hold the phase number, which CType converts to Integer.
        If sender.GetType Is GetType(C1.Win.C1Ribbon.RibbonToggleButton) Then

            Dim iPhase As Integer = CType(CType(sender, C1.Win.C1Ribbon.RibbonToggleButton).Tag, Integer)

            SetPhaseOfSchaetzung(
                    KoProjektAktuell.KoBKBNetAktuell, iPhase)

        End If

    End Sub

    Private Sub RibbonButtonElementkatalogModuleExtras_Click(sender As Object, e As EventArgs) Handles RibbonButtonElementkatalogModuleExtras.Click

        Start_BPEleKatStarter(True, False, False, "", Nothing)

    End Sub

    Private Sub RibbonButtonStammtexteModuleExtras_Click(sender As Object, e As EventArgs) Handles RibbonButtonStammtexteModuleExtras.Click

        ' Sender and e are both Nothing here, so the called handler cannot tell it was started
        ' from the ribbon.
        popmnuPositionStammtexteEinfuegen_Click(Nothing, Nothing)

    End Sub

    Private Sub RibbonButtonFilterNachNummerKPLStartBearbeiten2_Click(sender As Object, e As EventArgs) Handles RibbonButtonFilterNachNummerKPLStartBearbeiten2.Click

        ' geht genauso wie per Funktionstasten
        btnProFilter_Click(sender, e)

    End Sub

    Private Sub RibbonButtonSuchenKPLStartBearbeiten2_Click(sender As Object, e As EventArgs) Handles RibbonButtonSuchenKPLStartBearbeiten2.Click

        ' Finds the control that really has focus. If none has focus and tvProjekte is visible and
        ' enabled, the tree is focused and selected and then used. A tree that cannot be selected
        ' ends the handler; a disabled tree leaves nothing to search. With the tree hidden, the
        ' focused control is looked up once more.
        Dim aktiveControl As Object = GetAbsolutAktiveControl(Me)
        ' ist aktuell der Focus = Nothing!

        If aktiveControl Is Nothing Then
            ' dann sehen wir nach der Sichtbarkeit und falle nach sichtbarer Grid dannt
            If tvProjekte.Visible Then
                If tvProjekte.Enabled = False Then
                    ' Selektion ist gesperrt
                Else
                    If tvProjekte.CanFocus Then
                        tvProjekte.Focus()
                    End If
                    If tvProjekte.CanSelect Then
                        tvProjekte.Select()
                        aktiveControl = tvProjekte
                    Else
                        Exit Sub
                    End If
                End If
            Else
                aktiveControl = GetAbsolutAktiveControl(Me)
            End If
        End If

        If aktiveControl IsNot Nothing Then
            ' Both type tests compare exact types with Equals, so controls of derived classes
            ' reach neither search branch.
            If aktiveControl.GetType.Equals(GetType(System.Windows.Forms.TreeView)) Then
                Dim aktTV As System.Windows.Forms.TreeView = DirectCast(aktiveControl, System.Windows.Forms.TreeView)
                If aktTV.Name = "tvProjekte" Then
                    ' ausgeklappt (lazyload!) werden die Nodes erst, wenn darauf ein Click gemacht wurde ->  Expand=true bewirkt, dass sich der Knoten ausklappt/öffnet
                    Try

                        Me.StartCursorAnimation()
                        ' The draw mode is restored to Normal and the tree refreshed in Finally,
                        ' so an exception during expansion does not leave it owner-drawn.
                        aktTV.DrawMode = TreeViewDrawMode.OwnerDrawAll
                        For Each node As TreeNode In aktTV.Nodes
                            If node.Nodes.Count > 0 Then
                                ' Only root nodes are checked. A first child whose trimmed Name is
                                ' "K" is taken as the lazy-load placeholder, and such a node is
                                ' expanded so its real children exist before the search runs over
                                ' the tree.
                                If node.Nodes(0).Name.Trim = "K" Then
                                    ' DoEvents lets pending window messages run between node
                                    ' expansions, which can take a while on large project trees.
                                    Application.DoEvents()
                                    Dim bAllgProtoKlasse As Boolean = False
                                    expandNode(node, bAllgProtoKlasse, True)
                                End If
                            End If
                        Next

                    Catch ex As Exception
                        ' Expansion errors are shown only when bIstEntwicklungNET is true;
                        ' otherwise they are swallowed, and the search dialog still opens on
                        ' whatever nodes exist.
                        If bIstEntwicklungNET() Then
                            MsgBox("RibbonButtonSuchenKPLStartBearbeiten2_Click -> Exception: " & ex.Message)
                        End If

                    Finally
                        aktTV.DrawMode = TreeViewDrawMode.Normal
                        aktTV.Refresh()

                        EndCursorAnimation()
                    End Try


                    ' The search dialog object is created lazily on first use and kept in
                    ' _SearchDialog, so later searches reuse the same instance.
                    If _SearchDialog Is Nothing Then
                        _SearchDialog = New clsBPSearch
                    End If

                    _SearchDialog.ShowSearchDialog(Me, aktTV,
                                               Trt("Projekte / Schätzungen / Kalkulationen"), "", "", True, False)

                    Exit Sub

                End If

            ElseIf aktiveControl.GetType.Equals(GetType(C1.Win.C1FlexGrid.C1FlexGrid)) _
                Or aktiveControl.GetType.Equals(GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)) Then

                Dim aktGrid As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(aktiveControl, C1.Win.C1FlexGrid.C1FlexGrid)

                If _SearchDialog Is Nothing Then
                    _SearchDialog = New clsBPSearch
                End If
                ' The detail grid is the only grid opened with False as the sixth argument; every
                ' other grid gets True there, and all grids get True as the seventh.
                If aktGrid.Name = "C1FlexGridClassicDetail" Then
                    _SearchDialog.ShowSearchDialog(Me, aktGrid, "", "", "", False, True)
                Else
                    _SearchDialog.ShowSearchDialog(Me, aktGrid, "", "", "", True, True)
                End If

                Exit Sub
            End If
        End If

    End Sub

    Private Sub RibbonButtonHierarchieKomplettAufSchaetzungNavigation_Click(
    sender As Object, e As EventArgs) _
        Handles RibbonButtonHierarchieKomplettAufSchaetzungNavigation.Click

        popmnuHierarchieKomplettAufklappen_Click(sender, e)


    End Sub



#End Region

End Class
