' Creates, shows and deletes cost estimates of the open project in the project tree of the start
' form. The tree holds project nodes keyed "P"+ID, group nodes keyed "X"+upper-case estimate type,
' and estimate nodes keyed "K"+ID. expandNode rebuilds the group and estimate nodes of one project
' node, and the create and delete routines look these keys up again afterwards. Each create or
' delete checks the user's right first, then write access to the project ("PR") and to its cost
' file ("KS", "<ProNr>.BP3KS"). Programmatic selection changes detach tvProjekte_AfterSelect first
' and attach it again afterwards.
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.ModBp3
Imports Qualevia.Allgemein.DB

Imports C1.Win.C1FlexGrid

Imports Qualevia.ElementeKatalog

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Öffentliche Membervariablen"

#End Region

#Region "Steuerelemente"

#End Region

#Region "tvProjekte: Anzeige-Funktionen"

    ''' <summary>
    ''' Rebuilds the children of a project node: one group node per estimate type, and under each
    ''' group one node per estimate, with an icon that shows rank, active state, comparison state or
    ''' phase. Nodes whose name does not start with "P" are left as they are, and locOutRetCancel is
    ''' then not assigned. parNoMessage only suppresses the missing-read-right message; the cancel
    ''' flag is still set.
    ''' </summary>
    Private Sub expandNode(ByVal parNode As TreeNode,
                           ByRef locOutRetCancel As Boolean,
                           Optional ByVal parNoMessage As Boolean = False)
REM 04.03.2013
REM   parNoMessage: wenn TRUE, dann keine Meldungen ausgeben ( z.B. bei Prüfbuch-Prüfung )

        StartStopWatch1()
        If (parNode.Name.Substring(0, 1) = "P") Then

REM Projekt-Objekt zum Knoten aufbauen:
            Dim locProjekt As cKoProjekt

REM   locOutRetCancel auf FALSE setzen und nur bei Abbruch auf TRUE setzen:
            locOutRetCancel = False

            ' Set to False at the start, so a caller gets True only from the read-right exit
            ' below.
            StartStopWatch2()
            locProjekt = New cKoProjekt
            ' The part after the prefix is converted implicitly, so "P17" gives 17; a non-numeric
            ' suffix makes this conversion throw.
            Dim locNodeID As Integer = parNode.Name.Substring(1)
            locProjekt.ID = locNodeID

            ' With "no_bVergl" the project is loaded with comparison projects allowed as tree
            ' entries, without counting them as opened projects.
            If (Me.ShowVergleichsprojekteImTVProjekt) Then
REM   Vergleichsprojekte auch als TVProjektEinträge zulassen, ohne, dass diese nun als "geöffnete Projekte" laufen (-> KoProjektCol):
                locProjekt.LadenTyp = "no_bVergl"
                locProjekt.Laden()
            Else
REM   wie bisher:
                locProjekt.Laden()
            End If

            If Not locProjekt Is Nothing Then

REM   04.03.2013
REM     Berechtigungsprüfung, testen, ob der Benutzer Leserechte für die Datei "<ProjektNr>.BP3KS" hat:
                Dim locTabellenTyp As String = "KS"
                ' The read right is checked on the project's cost file name, for example ProNr
                ' "4711" gives "4711.BP3KS" under table type "KS".
                Dim locObjektName As String = ""
                locObjektName = locProjekt.ProNr & "." & "BP3KS"
                Dim locRetVal As Boolean = False
                If Not UserHatLeseBerechtigungFromDic(locTabellenTyp, locObjektName, Nothing, locRetVal) Then
REM       Datei nicht lesbar, aussteigen ohne im Baum anzuzeigen:
                    If Not parNoMessage Then
                        MsgBox(Trt("Sie haben keine Leseberechtigung auf die Kostenplanungsdatei: ") & "'" & locObjektName & "'", vbInformation + vbSystemModal, Trt("Fehlende Berechtigung"))
                    End If
                    locOutRetCancel = True
                    ' Leaves before the children are cleared, so the node keeps whatever it showed
                    ' before.
                    Exit Sub
                End If

                StartStopWatch2()

REM       Kostengruppen
                If (CLng(parNode.Name.Substring(1)) = locProjekt.ID) Then
REM         der Knoten, der im Moment angeklickt wurde, ist das Projekt -> Kinder werden nun eingelesen ("KoBKBNetCol")

REM         Löschen der Kinder:
                    parNode.Nodes.Clear()

                    For Each locKOBKBNet As cKoBKBNet In locProjekt.KoBKBNetCol
                        Dim locImageElt As String
                        Dim locNachLBoderDIN As String = locKOBKBNet.NachLBoderDIN.ToUpper

REM   2007-04-23 Neu für englische DIN Sprache
                        Select Case locNachLBoderDIN
                            ' These known types get their own icon named from the lower-case type,
                            ' for example "DIN06" becomes "tree_din06"; element calculations get
                            ' "tree_elemente" and every other type "tree_custom".
                            Case "AKS",
                                 "DIN81",
                                 "DIN93",
                                 "DIN06",
                                 "DIN18",
                                 "LB"
                                locImageElt = "tree_" & locKOBKBNet.NachLBoderDIN.ToLower
                            Case cKoKostenGrpHead.NachElemente
                                locImageElt = "tree_elemente"
                            Case Else
                                locImageElt = "tree_custom"
                        End Select

                        ' Estimates of the same type share one group node keyed "X" plus the
                        ' upper-case type, for example two DIN06 estimates and one LB estimate
                        ' give the groups "XDIN06" and "XLB".
                        Dim locFuenfterObj As TreeNode = Nothing
                        Try
                            ' When the group does not exist yet, Find returns an empty array and
                            ' the index (0) throws; the Catch below then adds the group node. The
                            ' group key uses the upper-case type, while the display name is taken
                            ' from the type as stored.
                            If (parNode.Nodes.Count = 0) Then
                                Dim locClassName_NET As String = cKoKostenGrpHead.GetAnzeigeNameFromName(locKOBKBNet.NachLBoderDIN)
                                locFuenfterObj = parNode.Nodes.Add("X" & locNachLBoderDIN, locClassName_NET, locImageElt, locImageElt)
                            Else
REM         Wir verlassen uns darauf, daß der erste gefundene Verteiler auch den ersten Index beim Array trägt.
                                locFuenfterObj = parNode.Nodes.Find("X" & locNachLBoderDIN, False)(0)
                            End If
                        Catch ex As Exception
REM       Verteiler noch nicht vorhanden: neu anlegen
                            Dim locAnzeigeName As String = cKoKostenGrpHead.GetAnzeigeNameFromName(locKOBKBNet.NachLBoderDIN)
                            locFuenfterObj = parNode.Nodes.Add("X" & locNachLBoderDIN, locAnzeigeName, locImageElt, locImageElt)
                        End Try

                        Dim locAddTxtAktiv As String = ""
                        ' The suffix "a" marks the active estimate and is added to the rank and
                        ' phase icon names.
                        If locKOBKBNet.AktiveSchaetzung Then locAddTxtAktiv = "a"

REM       erweitertes Icon mit Schaetzungswertung:
                        Dim locSechsterImage As String
                        ' A running number of 1 to 9 selects a ranked icon, for example LfdNr 3 on
                        ' the active estimate gives "treeko3a"; any other number gives "treekox"
                        ' or "treekoxa".
                        If (locKOBKBNet.LfdNr > 0.0# And locKOBKBNet.LfdNr < 10.0#) Then
                            locSechsterImage = "treeko" & CStr(locKOBKBNet.LfdNr) & locAddTxtAktiv
                        Else
                            locSechsterImage = "treekox" & locAddTxtAktiv
                        End If

                        ' A comparison estimate (bVergl = -1) replaces the rank icon with
                        ' "treekov", without the active suffix.
                        If (locKOBKBNet.bVergl = -1) Then
                            locSechsterImage = "treekov"
                        End If

                        ' A phase from 1 to 3 is checked last, so it overrides both the rank and
                        ' the comparison icon; Phase 2 on the active estimate gives "treekoph2a".
                        If (locKOBKBNet.Phase > 0 And locKOBKBNet.Phase <= 3) Then
REM         23.06.2022
REM         Phase erkannt
                            locSechsterImage = "treekoph" & CStr(locKOBKBNet.Phase) & locAddTxtAktiv
                        End If

                        ' The "K" prefix is what delKostenschaetzung tests for, and
                        ' neuKostenschaetzung searches for this key to select a new estimate.
                        Dim knotenName As String = "K" & locKOBKBNet.ID.ToString
                        locFuenfterObj.Nodes.Add(knotenName,
                                                 locKOBKBNet.Bezeichnung,
                                                 locSechsterImage, locSechsterImage)

                    Next

                End If

REM   Berechtigungsprüfung, Ende:
            End If

REM   Projektknoten:
        End If

    End Sub

#End Region

#Region "Menuefunktionen"

    Private Sub BeendenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuBeenden.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks for the properties of a new estimate of type locArt, creates it in the current project,
    ''' sets the user's file rights and then prepares it: optional Los and Bauteil, root budget,
    ''' quantities carried over from the previous estimate, active state, phase and optionally the
    ''' cost group insertion. Returns False on a missing right or a cancelled dialog, otherwise
    ''' True. parRetDontCalcBruttoNetto tells the caller that the user chose not to convert between
    ''' gross and net.
    ''' </summary>
    Private Function neuKostenschaetzung(locArt As String,
                                         parNettoBrutto As String, parWaehrung As String,
                                         parSperrNettoBruttoWaehrung As Boolean,
                                         parSperrLosBT As Boolean,
                                         parCallKGsEinfuegen As Boolean,
                                         parWennDaDannFrage As Boolean,
                                         Optional parAskBruttoNettoWechsel As Boolean = False,
                                         Optional ByRef parRetDontCalcBruttoNetto As Boolean = False) As Boolean

        Dim locDummy As Integer = 0
        ' The open project is saved before anything is created; the ByRef result is not used.
        Me.projektSpeichern(False, locDummy, False, False)

REM   parNettoBrutto: "Netto"/"keins"/"Brutto"; parWaehrung: irgendein Symbol (Leerstring oder zB "EUR")
        parRetDontCalcBruttoNetto = False

REM   17.11.2013 Berechtigungs-Prüfung
REM   Prüfung auf Benutzer, ob für diesen das Recht freigeschaltet
REM   ist, eine neue Schätzung anzulegen:
        Dim locUserSecLeavToPerform As String = "KPL_NEW"
        Dim locRechtText As String = "'" & Trt("Neue Schätzung anlegen") & "'"

        ' For element calculations the right code stays "KPL_NEW"; only the text shown in the
        ' message changes.
        If (locArt = cKoKostenGrpHead.NachElemente) Then
            locUserSecLeavToPerform = "KPL_NEW"
            locRechtText = "'" & Trt("Neue Kalkulation anlegen") & "'"
        End If

        ' Without the right the function ends at once and returns False, before any dialog is
        ' shown.
        If Not UserHatRechtNET(lLoggedInUserId, locUserSecLeavToPerform, True, locRechtText) Then
            Return False
        End If

REM   Prüfung Schreibberechtigung auf mindestens aktuell, geöffnetes Projekt  ('PR' + ProNr):
        Dim locTableCode As String = "PR"
        Dim locPropTextID As String = KoProjektAktuell.ProNr
        If Not UserHatSchreibBerechtigungFromDic(locTableCode, locPropTextID, Nothing) Then
            MsgBox(Trt("Sie haben keine Schreibberechtigung auf das Projekt: ") & "'" & locPropTextID & "'", vbInformation + vbSystemModal, Trt("Fehlende Berechtigung"))
            Return False
        End If

REM   Popup: Eigenschaften der neuen Kostenschätzung einlesen:
        Dim form As New frmNeuSchaetzung

        ' locIsKalk decides the dialog caption and the proposed name for the new estimate.
        Dim locIsKalk = (locArt = cKoKostenGrpHead.NachElemente)

REM   'form.Text':
        If locIsKalk Then
            form.Text = Trt("Neue Kalkulation nach '") & cKoKostenGrpHead.GetAnzeigeNameFromName(locArt) & Trt("' für Projektnr. '") & KoProjektAktuell.ProNr & "'"
        Else
            form.Text = Trt("Neue Schätzung nach '") & cKoKostenGrpHead.GetAnzeigeNameFromName(locArt) & Trt("' für Projektnr. '") & KoProjektAktuell.ProNr & "'"
        End If

REM   'form.txtBezeichnung.Text':
        form.txtBezeichnung.Text = KoProjektAktuell.GetStandardBezForBKBNet(Nothing, locIsKalk)

REM   'form.InProNr':
        form.InProNr = KoProjektAktuell.ProNr

        ' Records the mode the caller preset, so a gross/net change made in the dialog can be
        ' detected after OK.
        Dim locNeuSchaetzungBruttoFlag As Boolean = (parNettoBrutto.ToUpper = "BRUTTO")

        ' Only "BRUTTO" and "NETTO" (any case) preselect a radio button; "keins" or an empty
        ' string leave the dialog's own default.
        Select Case parNettoBrutto.ToUpper
            Case "BRUTTO"
                form.rbBrutto.Checked = True
            Case "NETTO"
                form.rbNetto.Checked = True
        End Select

        If parWaehrung <> "" Then
REM       EUR oder irgendein Symbol
            form.txtWaehrung.Text = parWaehrung
        End If

        ' Locking keeps the gross/net and currency values the caller passed in, because the user
        ' cannot change them.
        If parSperrNettoBruttoWaehrung Then
            form.grpboxBruttoNetto.Enabled = False
            form.grpboxEigenschaften.Enabled = False
        End If

        If parSperrLosBT Then
            form.grpboxOptionalesLosBT.Enabled = False     'LOS/BT ggf sperren
        End If

        form.ShowDialog()

REM   Dialog - Abbruch
        If Not form.bOK Then
            Return False
        End If

REM   Dialog - OK
        If (form.BruttoFlag <> locNeuSchaetzungBruttoFlag) And parAskBruttoNettoWechsel Then
REM       03.04.2012
REM       Zeile 1 im MessageBox-Titel:
            Dim messageBoxTitle As String = Trt("Wechsel") & ":  " & IIf(locNeuSchaetzungBruttoFlag, Trt("BRUTTO"), Trt("NETTO")).ToString & " ---> " & IIf(form.BruttoFlag, Trt("BRUTTO"), Trt("NETTO")).ToString
            Dim locRetDummyBool As Boolean = False
            ' Button 2 keeps the change without conversion and reports it through
            ' parRetDontCalcBruttoNetto, button 3 cancels with False, and any other result
            ' continues with conversion (the flag stays False).
            Select Case clsMisc_Message(messageBoxTitle, Trt("Umrechnen"), Trt("Ohne Umrechnen"), Trt("Abbrechen"), "", Trt("Kopieren") & " " & Trt("Brutto") & "/" & Trt("Netto") & "-" & Trt("Wechsel"), "", locRetDummyBool)
                Case 2
REM               Verzicht auf Umrechnung
                    parRetDontCalcBruttoNetto = True

                Case 3
REM                Abbrechen
                    Return False
            End Select
        End If

        ' All dialog values are copied here because the code below uses only these locals, not the
        ' form.
        Dim locBezeichnung As String = form.Bezeichnung
        Dim locBruttoFlag As Boolean = form.BruttoFlag

        Dim locWaehrung As String = form.Waehrung
        Dim locMWStLosBauFre As Double = form.MWStLosBauFre
        Dim locSchaetzungAKTIVsetzen As Boolean = form.SchaetzungAKTIVsetzen
        Dim locPhase As Integer = form.Phase

        Dim locNewLos1Nr As String = form.Los1Nr
        Dim locNewLos1Bez As String = form.Los1Bez
        Dim locNewBT1Nr As String = form.BT1Nr
        Dim locNewBT1Bez As String = form.BT1Bez

        ' The handler is detached so that selecting the project node here does not run the normal
        ' selection logic.
        RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
        tvProjekte.SelectedNode = tvProjekte.Nodes.Item("P" & KoProjektAktuell.ID)
        AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect

        ' A project without estimates gets a placeholder child, so the project node has something
        ' to expand.
        If KoProjektAktuell.KoBKBNetCol.Count = 0 Then
            tvProjekte.SelectedNode.Nodes.Add("K" & KoProjektAktuell.ID, "Kostenschaetzung vorhanden", "book_closed_pro", "book_open_pro")
        End If

        tvProjekte.SelectedNode.Collapse()

REM [1. wir ermitteln die letzte BKBNetID]:
REM       Bugfix 2015-12-18:
        Dim locLetzteBKBNetId As Integer = 0
        If KoProjektAktuell IsNot Nothing Then
            ' Runs before the new estimate exists, so it finds the estimate of this project with
            ' the latest Erstellungsdatum; if several share that date, the first returned row is
            ' used. The ID stays 0 when the project has no estimates.
            Dim locIdCmd As String = "SELECT ID FROM BKBNet WHERE ProjektID = " & KoProjektAktuell.ID & " AND Erstellungsdatum = (SELECT MAX(Erstellungsdatum) FROM BKBNet WHERE ProjektID = " & KoProjektAktuell.ID & ") "
            Dim locList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(KoProjektAktuell.FullDatabaseName, locIdCmd)
            If locList.Count > 0 Then
                ' The returned rows are keyed by the upper-case column name, hence "ID".ToUpper.
                locLetzteBKBNetId = locList(0)("ID".ToUpper)
            End If
        End If

REM   Prüfung Schreibberechtigung auf Kostenplanungsdatei  ('KS' + '*.BP3KS'):
        Dim locSaveTableName As String = "KS"
        Dim locSaveObjectName As String = KoProjektAktuell.ProNr & ".BP3KS"

        ' The write check on the cost file is made only when the project already has estimates; a
        ' first estimate skips it.
        If (KoProjektAktuell.KoBKBNetCol.Count > 0) Then
            If Not UserHatSchreibBerechtigungFromDic(locSaveTableName, locSaveObjectName, Nothing) Then
                MsgBox(Trt("Sie haben keine Schreibberechtigung auf die Kostenplanungsdatei: ") & "'" & locSaveObjectName & "'", vbInformation + vbSystemModal, Trt("Fehlende Berechtigung"))
                Return False
            End If
        End If

REM   Neu Kostenschaetzung:
        KoProjektAktuell.neuKostenschaetzung(locArt, locBezeichnung, locBruttoFlag, locWaehrung,
                                             locMWStLosBauFre, 0, parWennDaDannFrage)

REM    25.04.2023:
REM      Die Benutzerberechtigungen müssen nun gesetzt werden:
REM           1. 'SetBerechtigungen'
REM           2. 'SetBerechtigungenInDic'
REM           3. 'VererbeBerechtigung'

        Const LocInI = True
        ' After creation the user's rights on "<ProNr>.BP3KS" are written in three steps: stored,
        ' mirrored in the in-memory dictionary and then inherited; the same True/True/True flags
        ' go to both calls, and the log flag is False.
        Const LocInBKB = True
        Const LocInPRJ = True
        Const LocInLOG = False
REM Möglichkeit 1. Berechtigung setzen
        SetBerechtigungen(lLoggedInUserId, locSaveTableName, locSaveObjectName,
                          LocInI, LocInBKB, LocInPRJ, LocInLOG)
REM Möglichkeit 2. Berechtigung setzen im Dictionary
        SetBerechtigungenInDic(locSaveTableName, locSaveObjectName,
                               LocInI, LocInBKB, LocInPRJ, Nothing)
REM Möglichkeit 3. Vererbung der Berechtigungen..
        VererbeBerechtigung(locSaveTableName, locSaveObjectName)

        Me.tvProjekte.SelectedNode.Expand()

        ' The remaining steps run only when the project now has a current estimate; otherwise the
        ' function still returns True.
        If (Not KoProjektAktuell.KoBKBNetAktuell Is Nothing) Then
REM   Einlesen soeben erzeugte Schätzung:

            KoProjektAktuell.KoBKBNetAktuell.Laden()
            Dim nId As Integer
            With KoProjektAktuell.KoBKBNetAktuell
REM   Root-Knoten:
                nId = CType(.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).ID

REM   Los einfügen:
                If locNewLos1Nr <> "" And locNewLos1Bez <> "" Then
                    ' A Los is inserted only when both its number and name are filled in. A
                    ' Bauteil is inserted under nId, so it goes under the new Los when one was
                    ' created and under the root otherwise.
                    nId = .insLos(nId, locNewLos1Nr, locNewLos1Bez).ID
                End If

REM   Bauteil einfügen:
                If locNewBT1Nr <> "" And locNewBT1Bez <> "" Then
                    nId = .insBauteil(nId, 0L, 0L, locNewBT1Nr, locNewBT1Bez).ID
                End If
            End With

REM   Budget am Root-Knoten speichern:
            Dim locRootDetail As cKoBKBNetDetail = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
            ' The project's total estimate sum is stored as budget on the root detail of the new
            ' estimate.
            locRootDetail.GPBudget = KoProjektAktuell.GesSchaetzSumme
            locRootDetail.Speichern()

            Dim locImageElt2 As String = "K" & KoProjektAktuell.KoBKBNetAktuell.ID
REM   Projektknoten und dessen aktueller Schätzungsknoten:
            RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
            ' The group key "X" plus locArt must match the upper-case key built in expandNode; the
            ' menu handlers pass upper-case types. The new estimate node is then selected with the
            ' handler attached, so the normal selection logic runs for it.
            tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find("X" & locArt, False)(0)
            AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
            Me.tvProjekte.SelectedNode.Expand()
            tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find(locImageElt2, False)(0)

REM   Kenngrößen aus der letzten Schätzung übernehmen:
            If locLetzteBKBNetId > 0 Then
                ' Reads the characteristics of the previous estimate from the project's cost file,
                ' filtered by its ID.
                Dim locBKBDATZCol As Collection = BPDBEngine.GetObjectResultColl(ModBpIniNET.WinPfad("BKB", False) & KoProjektAktuell.ProNr & ".BP3KS",
                          GetType(cKoBKBNetKenngroessen), "KoID = " & locLetzteBKBNetId, "KoKenngroessenKuerzel", Nothing, Nothing)

                For Each locKoBKBNetKenngroessen As cKoBKBNetKenngroessen In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol

                    For Each locBKBNetAlt As cKoBKBNetKenngroessen In locBKBDATZCol

                        ' For each characteristic of the new estimate, the first old entry with
                        ' the same abbreviation and a non-zero quantity is copied and saved. Old
                        ' entries with quantity 0 are skipped and the search goes on, so the
                        ' default of the new entry stays when no old entry has a value.
                        If (locBKBNetAlt.KoKenngroessenKuerzel = locKoBKBNetKenngroessen.KoKenngroessenKuerzel) Then
                            If (locBKBNetAlt.Menge <> 0) Then
                                locKoBKBNetKenngroessen.Menge = locBKBNetAlt.Menge
                                locKoBKBNetKenngroessen.Speichern()
                                Exit For
                            End If
                        End If

                    Next
                Next
            End If

REM   Die aktive Schätzung aktivieren:
            If locSchaetzungAKTIVsetzen Then
                ' The menu handler is called directly; the tree selection at this point is the new
                ' estimate's node.
                popmnuSchaetzungAKTIVSetzen_Click(Nothing, Nothing)
            End If

REM   09.05.2023 Phase setzen
            If locPhase > 0 Then
                ' The phase is set only when the dialog returned one greater than 0.
                Me.SetPhaseOfSchaetzung(KoProjektAktuell.KoBKBNetAktuell, locPhase)
            End If

REM   09.05.2023 parCallKGsEinfuegen als Parameter:
REM     bei False werden die KGs nicht im Anschluss eingefügt
            If parCallKGsEinfuegen Then
                ' FindRow looks up the row keyed "D"+nId; only a result inside the data rows moves
                ' the grid cursor, so a miss leaves it where it is.
                If nId > 0 Then
                    Dim locRow As Integer = C1FlexGridClassicDetail.FindRow("D" & nId.ToString)
                    If locRow >= C1FlexGridClassicDetail.FixedRows AndAlso locRow <= C1FlexGridClassicDetail.Rows - 1 Then
                        C1FlexGridClassicDetail.Row = locRow
                    End If
                End If

                ' Element calculations start the element source picker instead of the cost group
                ' dialog.
                If KoProjektAktuell.KoBKBNetAktuell.IsSchaetzungNachELEMENTE Then
                    Dim locElementeSource As New clsElementeSource
                    If locElementeSource IsNot Nothing Then
                        locElementeSource.TryStartInitalElementQuelle(Me)
                    End If
                    If Not Me.Enabled Then
                        EndCursorAnimation()
                    End If
                Else
                    Try
                        ' Repeats the cost group insertion until it reports success or the user
                        ' answers anything but Yes. An exception only shows a message, and the
                        ' menu is reconfigured in every case.
                        Do While Not insKostengruppen()
                            If MsgBox(Trt("Mindestens ein LB bzw. KG sollte eingefügt werden!") & vbCrLf & Trt("Zurück zur KG/LB-Auswahl?"), vbYesNo + vbInformation + vbSystemModal, Trt(GlobalAppName)) <> MsgBoxResult.Yes Then
                                Exit Do
                            End If
                        Loop
                    Catch ex As Exception
                        MsgBox("neuKostenschaetzung -> insKostengruppen: " & ex.Message, vbInformation + vbSystemModal, GlobalAppName)
                    Finally
                        doMenuConfiguration()
                    End Try
                End If
            End If

        End If

        ' Also reached when no current estimate was found after creation.
        Return True
    End Function

    ''' <summary>
    ''' Deletes the estimate whose node is selected and then restores a nearby selection: the
    ''' previous sibling estimate, or the project node when there is none. Only "K" nodes are
    ''' handled. The cursor animation is paused around each message box and restarted only if it was
    ''' running at entry.
    ''' </summary>
    Private Sub delKostenschaetzung()
        Dim oldNodeKey As String = ""
        Dim oldParentKey As String = ""
        With tvProjekte.SelectedNode
            If .Name.Substring(0, 1) <> "K" Then Exit Sub
        End With

        Dim locSaveUnLBlinkerInBusy As Boolean = Me.timerCursorAnimation.Enabled

REM   Berechtigungsprüfung:
REM     Siehe auch: 'Sub IterateUserMenue'
        Dim locUserSecLeavToPerform As String = "KPL_DEL"
        Dim locRechtText As String = "'" & Trt("Schätzung löschen") & "'"

REM  16.05.2012
        If (KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = cKoKostenGrpHead.NachElemente) Then
            locUserSecLeavToPerform = "ELEKALK_DEL"
            locRechtText = "'" & Trt("Kalkulation löschen") & "'"
        End If

        If UserHatRechtNET(lLoggedInUserId, locUserSecLeavToPerform, True, locRechtText) Then

REM   Prüfung Schreibberechtigung auf mindestens aktuell, geöffnetes Projekt  ('PR' + ProNr):
            Dim locTableCode As String = "PR"
            Dim locPropTextID As String = KoProjektAktuell.ProNr
            If Not UserHatSchreibBerechtigungFromDic(locTableCode, locPropTextID, Nothing) Then
                If locSaveUnLBlinkerInBusy Then Call EndCursorAnimation()

                MsgBox(Trt("Sie haben keine Schreibberechtigung auf das Projekt: ") & "'" & locPropTextID & "'", vbInformation + vbSystemModal, Trt("Fehlende Berechtigung"))

                If locSaveUnLBlinkerInBusy Then Call StartCursorAnimation(False)

            Else
REM     Prüfung Schreibberechtigung auf Kostenplanungsdatei  ('KS' + '*.BP3KS'):
                Dim locSaveTableName As String = "KS"
                Dim locSaveObjectName As String = KoProjektAktuell.ProNr & ".BP3KS"
                If Not UserHatSchreibBerechtigungFromDic(locSaveTableName, locSaveObjectName, Nothing) Then

                    If locSaveUnLBlinkerInBusy Then Call EndCursorAnimation()

                    MsgBox(Trt("Sie haben keine Schreibberechtigung auf die Kostenplanungsdatei: ") & "'" & locSaveObjectName & "'", vbInformation + vbSystemModal, Trt("Fehlende Berechtigung"))

                    If locSaveUnLBlinkerInBusy Then Call StartCursorAnimation(False)

                Else
REM ------alten Wert speichern: ----------------------------------------------
                    If Not tvProjekte.SelectedNode.PrevNode Is Nothing Then
                        oldNodeKey = tvProjekte.SelectedNode.PrevNode.Name
                        oldParentKey = tvProjekte.SelectedNode.Parent.Name
                    End If

                    ' The project node is the grandparent of an estimate node (project, group,
                    ' estimate).
                    Dim locParent = tvProjekte.SelectedNode.Parent.Parent

                    KoProjektAktuell.delKostenschaetzung(tvProjekte.SelectedNode.Name, False)

                    ' When the last estimate is gone, every right on the project's cost file is
                    ' removed.
                    If KoProjektAktuell.KoBKBNetCol.Count = 0 Then
REM Alle Berechtigungen löschen
                        DeleteAllBerechtigungenOf(locSaveTableName, locSaveObjectName)
                    End If

                    RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                    Me.tvProjekte.SelectedNode = locParent
                    AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect

                    ' Collapse and Expand are applied to the project node after it has been
                    ' selected with the handler detached.
                    Me.tvProjekte.SelectedNode.Collapse()
                    Me.tvProjekte.SelectedNode.Expand()

REM------vorherigen Knoten wieder auswählen ------------------------------------------------
                    If (oldNodeKey <> "") Then
                        RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                        ' The remembered group is looked up among the project's children, and the
                        ' sibling inside it; if either key is no longer present, Find returns an
                        ' empty array and the index (0) throws.
                        Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Nodes.Find(oldParentKey, False)(0)
                        AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect

                        Me.tvProjekte.SelectedNode.Expand()

                        Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Nodes.Find(oldNodeKey, False)(0)
                    Else
                        ' Clearing the selection first makes the next line a real change of
                        ' selection even when locParent is already the selected node.
                        tvProjekte.SelectedNode = Nothing
                        tvProjekte.SelectedNode = locParent
                    End If

                End If
REM   EndIf - Schreibberechtigung auf Kostenplanungsdatei ist da
            End If
        End If
    End Sub


    ''' <summary>
    ''' Deletes every estimate of the selected project node, removes the project's cost file and all
    ''' rights on it, and then redraws the project node. The delete rights needed depend on the
    ''' global mode flags; in combined mode they depend on which kinds of estimates the project
    ''' holds.
    ''' </summary>
    Private Sub delKostenschaetzungenZuProjekt()
REM   16.04.2013

        If tvProjekte.SelectedNode.Name.Substring(0, 1) <> "P" Then Exit Sub

REM   25.04.2023
REM   Berechtigungen prüfen

        If GlobalIsKostenplanungOnly Then
            If Not UserHatRechtNET(lLoggedInUserId, "KPL_DEL", True, "'" & Trt("Schätzung löschen") & "'") Then
                Exit Sub
            End If
        End If

        If GlobalIsElementeOnly Then
            If Not UserHatRechtNET(lLoggedInUserId, "ELEKALK_DEL", True, "'" & Trt("Kalkulation löschen") & "'") Then
                Exit Sub
            End If
        End If

REM   Check, ob am Projekt Schätzungen und/oder Kalkulationen vorhanden sind:
        If GlobalIsELE_KPL_Combi Then
            ' In combined mode the estimates are scanned until both kinds have been seen; a
            ' calculation needs "ELEKALK_DEL" and a cost plan needs "KPL_DEL". A project with only
            ' cost plans asks only for "KPL_DEL".
            Dim IstKall As Boolean = False
            Dim IstKoPlan As Boolean = False

            If Not KoProjektAktuell Is Nothing Then
                For Each kobkb In KoProjektAktuell.KoBKBNetCol
                    If CType(kobkb, cKoBKBNet).IsSchaetzungNachELEMENTE Then
                        IstKall = True
                    Else
                        IstKoPlan = True
                    End If
                    If IstKoPlan And IstKall Then
                        Exit For
                    End If
                Next
            Else
REM   im Falle eines Unvorhergesehenen
                IstKall = True
                IstKoPlan = True
            End If

            If (IstKall AndAlso Not UserHatRechtNET(lLoggedInUserId, "ELEKALK_DEL", True, "'" & Trt("Kalkulation löschen") & "'")) OrElse
               (IstKoPlan AndAlso Not UserHatRechtNET(lLoggedInUserId, "KPL_DEL", True, "'" & Trt("Schätzung löschen") & "'")) Then

                Exit Sub
            End If
        End If

REM   Prüfung Schreibberechtigung auf mindestens aktuell, geöffnetes Projekt  ('PR' + ProNr):
        Dim locTableCode As String = "PR"
        Dim locPropTextID As String = KoProjektAktuell.ProNr
        If Not UserHatSchreibBerechtigungFromDic(locTableCode, locPropTextID, Nothing) Then
            MsgBox(Trt("Sie haben keine Schreibberechtigung auf das Projekt: ") & "'" & locPropTextID & "'", vbInformation + vbSystemModal, Trt("Fehlende Berechtigung"))
            Exit Sub
        End If

REM   Prüfung Schreibberechtigung auf Kostenplanungsdatei  ('KS' + '*.BP3KS'):
        Dim locSaveTableName As String = "KS"
        Dim locSaveObjectName As String = KoProjektAktuell.ProNr & ".BP3KS"
        If Not UserHatSchreibBerechtigungFromDic(locSaveTableName, locSaveObjectName, Nothing) Then
            MsgBox(Trt("Sie haben keine Schreibberechtigung auf die Kostenplanungsdatei: ") & "'" & locSaveObjectName & "'", vbInformation + vbSystemModal, Trt("Fehlende Berechtigung"))
            Exit Sub
        End If

REM   Alle Schätzungen des aktuellen Projektes löschen.

REM   1. Lesemodus umstellen
        KoProjektAktuell.LadenTyp = "no_bVergl"

REM   2. Aktuelles Projekt laden:
        KoProjektAktuell.Laden()

        For Each locKoBKBNet As cKoBKBNet In KoProjektAktuell.KoBKBNetCol
            locKoBKBNet.Loeschen()
        Next

REM   3. Kostenplanungsdatei des Projekts entfernen:
        UnserKillNET(ModBpIniNET.WinPfad("BKB", False) & KoProjektAktuell.ProNr & ".BP3KS", False, False, False)

REM   Die Dateiberechtigungen löschen
        DeleteAllBerechtigungenOf(locSaveTableName, locSaveObjectName)

REM   4. Baum aktualisieren
        RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect

        ' The handler stays detached during the reselect and reload, so clearing and restoring the
        ' selection does not run the selection logic.
        Dim locParent = tvProjekte.SelectedNode

        Me.tvProjekte.SelectedNode = Nothing

        Me.tvProjekte.SelectedNode = locParent

        KoProjektAktuell.Laden()

        AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect

        Me.tvProjekte.SelectedNode.Collapse()

        Me.tvProjekte.SelectedNode.Expand()

    End Sub

    ''' <summary>
    ''' The three menu entries differ only in the type passed. The empty gross/net and currency
    ''' arguments leave the dialog's defaults, nothing is locked, cost groups are inserted
    ''' afterwards, and parWennDaDannFrage is passed as True.
    ''' </summary>
    Private Sub mnuNeuKostenschaetzungNachDIN06_Click(sender As Object, e As EventArgs) Handles mnuNeuKostenschaetzungNachDIN06.Click
REM   Änderung 23.11.2012
        neuKostenschaetzung("DIN06", "", "", False, False, True, True)

    End Sub

    Private Sub NeuKostenschaetzungNachDIN93_Click(sender As Object, e As EventArgs) Handles mnuNeuKostenschaetzungNachDIN93.Click
REM   Änderung 23.11.2012
        neuKostenschaetzung("DIN93", "", "", False, False, True, True)
    End Sub

    Private Sub NeuKostenschaetzungNachDIN81_Click(sender As Object, e As EventArgs) Handles mnuNeuKostenschaetzungNachDIN81.Click
REM   Änderung 23.11.2012
        neuKostenschaetzung("DIN81", "", "", False, False, True, True)
    End Sub

#End Region

End Class
