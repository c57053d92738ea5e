' Builds the project tree from PROJEKT.BP3DB, fills the DIN summary grid from a tree computed by
' the current cost estimate, and brings the project and DPOOL databases to the expected layout by
' creating missing tables, indexes and default rows. The project tree is filtered by estimate
' type, structure assignment, active status, license type, archive flag, an optional number prefix
' and the user's read permission. The first time fill_tvProjekte runs in DB mode 1, it also
' updates BKBNet once per form instance, remembered in a static flag. The grid fill and
' collapseAll switch off redraw or the AfterCollapse handler while they change the grid, then
' switch it back on.
Imports Qualevia.AldeTra.Kostenplanung.BPDBNetC
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Logging
Partial Public Class frmStart

    Inherits C1.Win.C1Ribbon.C1RibbonForm
    ''' <summary>
    ''' Fills the DIN summary grid for a detail. Only details with Kennung PRONR, LOSNR or BAUNR are
    ''' used as given. Nothing or any other Kennung falls back to the root node of the current
    ''' estimate's detail tree.
    ''' </summary>
    Private Sub fillFlexNachDINNR(parKoBKBNetDetailAktuell As cKoBKBNetDetail)
        Try
            With Me.C1FlexGridClassicNachDINNR
                ' Redraw stays off while rows are reset, filled and coloured. Both the GoTo path
                ' through EndProc and the Catch block switch it back on.
                .Redraw = RedrawSettings.flexRDNone

                If KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    ' With no current cost estimate the grid content is left untouched, but redraw
                    ' is still restored at EndProc.
                    GoTo EndProc
                End If
                ' Cuts the grid back to two rows so the fill below starts from an empty body.
                .Rows = 2
                If parKoBKBNetDetailAktuell Is Nothing OrElse (parKoBKBNetDetailAktuell.Kennung <> "PRONR" _
                                                           And parKoBKBNetDetailAktuell.Kennung <> "LOSNR" _
                                                           And parKoBKBNetDetailAktuell.Kennung <> "BAUNR") _
                                                           Then
                    parKoBKBNetDetailAktuell = DirectCast(KoProjektAktuell.KoBKBNetAktuell.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
                End If

                ' The summary tree is built for the resolved detail. Its node names decide how
                ' many outline levels the grid gets.
                Dim lTv1 As TreeView = KoProjektAktuell.KoBKBNetAktuell.Aktualisiere_SummenNachDIN(parKoBKBNetDetailAktuell)

                'Wird das Ergebnis nach Bauteilen gewünscht kann ein weiteres Level auf dem Grid liegen
                Dim lFlexLevel As Integer = 1
                ' Only the first child at each depth is checked. For example, LOS with a BAUTEIL
                ' child gives level 3, BAUTEIL alone gives 2, and any other name or an empty tree
                ' leaves 1.
                If lTv1.Nodes.Count > 0 Then

                    If lTv1.Nodes(0).Nodes.Count > 0 Then
                        Dim node As TreeNode = lTv1.Nodes(0).Nodes(0)
                        If node.Name = "LOS" Or node.Name = "BAUTEIL" Then
                            lFlexLevel += 1
                            If lTv1.Nodes(0).Nodes(0).Nodes.Count > 0 Then
                                node = lTv1.Nodes(0).Nodes(0).Nodes(0)
                                If node.Name = "BAUTEIL" Then
                                    lFlexLevel += 1
                                End If
                            End If

                        End If
                    End If

                End If

                fillFlexByTreeAllgemein(Me.C1FlexGridClassicNachDINNR, lTv1, lFlexLevel)

                'Wegen Darstellung als Budget anlegen
                .Cell(CellPropertySettings.flexcpBackColor, 1, .ColIndex("GPBUDGETSUM"), .Rows - 1, .ColIndex("GPSCHAETZSUM")) = sperrFarbeFlex
                ' When summary rows are switched on in the menu, the refresh runs after the fill
                ' and colouring, using the same resolved detail.
                If Me.mnuZusfasGridEin.Checked Then
                    refreshFlexNachDINNR(parKoBKBNetDetailAktuell)
                End If

EndProc:
                .Redraw = RedrawSettings.flexRDDirect
            End With
        Catch ex As Exception
            ' The exception skips EndProc, so redraw is restored here before the message is shown.
            Me.C1FlexGridClassicNachDINNR.Redraw = RedrawSettings.flexRDDirect
            MsgBox(ex.Message, MsgBoxStyle.Critical)

        End Try
    End Sub
    ''' <summary>
    ''' Collapses the detail grid by showing outline levels from the deepest down to 0, so the last
    ''' call leaves only level 0 nodes expanded.
    ''' </summary>
    Private Sub collapseAll()
        With Me.C1FlexGridClassicDetail
            ' The current row is moved out of the fixed header rows before the outline changes.
            If .Row < .FixedRows Then .Row = .FixedRows
            ' The handler is detached so collapsing each level does not run the AfterCollapse
            ' logic. It is reattached after the loop.
            RemoveHandler .AfterCollapse, AddressOf C1FlexGridClassicDetail_AfterCollapse
            For i As Integer = .Tree.MaximumLevel To 0 Step -1
                .Tree.Show(i)
            Next
            AddHandler .AfterCollapse, AddressOf C1FlexGridClassicDetail_AfterCollapse
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the project tree. A non-empty filter that does not start with "---" restricts the
    ''' list to project numbers beginning with that text.
    ''' </summary>
    Private Sub fill_tvProjekte(parProNrFilter As String)

        ' An open search dialog is ended and released before the tree it searches is cleared.
        If _SearchDialog IsNot Nothing Then
            _SearchDialog.EndSearchDialog()
            _SearchDialog = Nothing
        End If

        ' Static local in an instance method, so the BKBNet update below runs only once per form
        ' instance.
        Static pConverted As Boolean = False
        'Unterscheidung DB-Mode
        If BPDBEngine.GETDBMode = 1 Then

            Dim lDBFullPfadName As String = WinPfad("Projekt", False) & "PROJEKT.BP3DB"
            Dim lStruDBName As String = "PRJSTRUK.BP3DB"
            ' A return of 0 is treated as failure. After the message, End stops the whole program.
            If DateiVorhandenOrStruktur(lDBFullPfadName, lStruDBName) = 0 Then
                MsgBox(Trt("Datei: '") & WinPfad("Projekt", False) & "PROJEKT.BP3DB" & Trt("' konnte nicht angelegt werden!!!"), MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, Trt("PROJEKT.BP3DB is missing"))
                End
            End If

            If Not pConverted Then
                'Convertieren BKBNet
                Dim lobj As New cKoBKBNet
                ' Loading with ID -1 serves to obtain the database name used by the UPDATE.
                lobj.ID = -1
                lobj.Laden_NoMsg()
                Dim lBKBNetDbNameFull As String = CType(lobj, cBaseBKBNet).FullDatabaseName
                Dim lIndexDate As New DateTime(0)
                ' Gives every BKBNet row with a NULL IndexDatum the date value produced by
                ' NullDate4SQL.
                Dim lsql As String = "UPDATE BKBNet SET IndexDatum = " & NullDate4SQL() & " WHERE IndexDatum IS NULL "
                BPDBEngine.SetUpNonSELECT(lBKBNetDbNameFull, lsql)

                Dim lProObj As New cBaseProjekt
                lProObj.ID = -1
                lProObj.Laden_NoMsg()
                pConverted = True
            End If

        End If

        Dim lAktKey As String = ""

        'Geschwindigkeit verbessern
        RemoveHandler tvProjekte.BeforeSelect, AddressOf tvProjekte_BeforeSelect
        tvProjekte.Nodes.Clear()
        AddHandler tvProjekte.BeforeSelect, AddressOf tvProjekte_BeforeSelect

        'Jetzt:
        'ODBC
        'Projekte selektieren aus PROJEKT.BP3DB
        ' Falls Suchfeld aktiv wird nach bekannten ProNr gesucht
        Dim lSelStr1 As String = "" & _
            "SELECT [Projekt].[ID] AS ProID, " & _
                   "[Projekt].[ProNr] AS ProNr, " & _
                   "[Projekt].[ProBez] AS ProBez, " & _
                   "[BKBNet].[ID] AS BKBNetID " & _
                 "FROM [Projekt] LEFT JOIN [BKBNet] ON (([Projekt].[ID] = [BKBNet].[ProjektId])$$$ZUSATZJOINPLATZHALTER$$$) "

        ' The estimate-type condition goes into the LEFT JOIN, not the WHERE clause. Projects
        ' without a matching estimate still appear, just with a NULL BKBNetID. If both global
        ' flags are set, the elements-only condition wins because it is assigned last.
        Dim lWhereKopo As String = ""
        If GlobalIsKostenplanungOnly Then
            lWhereKopo = " AND (" & _
                          "[BKBNet].[NachLBoderDIN] <> '" & cKoKostenGrpHead.NachElemente & "'" & _
                         ")"
        End If
        If GlobalIsElementeOnly Then
            lWhereKopo = " AND (" & _
                          "[BKBNet].[NachLBoderDIN] = '" & cKoKostenGrpHead.NachElemente & "'" & _
                         ")"
        End If
        lSelStr1 = lSelStr1.Replace("$$$ZUSATZJOINPLATZHALTER$$$", lWhereKopo)

        ' Only shows projects assigned to the selected Hut structure
        Dim HutFilter As String = ""
        If _HutStrukturID > 0 Then
            Dim bShowUnassignedProjektsItems As Boolean = CType(Bechwin_Eintrag("Projektverwaltung", "ShowUnassignedProjects", -1), Boolean)
            HutFilter = " AND " & GetProHutWhereClause(_HutStrukturID, bShowUnassignedProjektsItems)
        End If

        Dim strNurAktivFilter = ""
        Dim bNurAktiv As Boolean = False
        ' Any stored value other than "0" turns on the filter, which drops projects whose
        ' Projektstatus is 0.
        If Bechwin_Eintrag("Projektfilter", "NurAktivStatus", 0) <> "0" Then
            bNurAktiv = True
        End If
        If bNurAktiv = True Then
            strNurAktivFilter = " AND NOT (Projektstatus = 0) "
        End If
        Dim lGesichertFilter As String = ""
        ' Student licenses list only projects with Gesichert = -1. Others list those with 0 or
        ' NULL.
        If modLicenseServerNET.IsStudent() Then
            lGesichertFilter = " AND ([Projekt].[Gesichert] = -1)"
        Else
            lGesichertFilter = " AND ([Projekt].[Gesichert] = 0 OR [Projekt].[Gesichert] IS NULL)"
        End If

        ' Single quotes are doubled so the prefix stays inside the SQL literal. The trailing %
        ' makes it a prefix match, e.g. "12" matches 12 and 120-A.
        If parProNrFilter <> "" And Not parProNrFilter.StartsWith("---") Then
            lSelStr1 = lSelStr1 & _
                    "WHERE [Projekt].[ProNr] LIKE '" & parProNrFilter.Replace("'", "''") & "%'" & _
                            " AND (" & _
                                     "[Projekt].[Archiviert] = 0" & _
                                     " OR " & _
                                     "[Projekt].[Archiviert] IS NULL" & _
                                ") " & HutFilter & strNurAktivFilter & lGesichertFilter
        Else
            lSelStr1 = lSelStr1 & _
                    "WHERE (" & _
                                     "[Projekt].[Archiviert] = 0" & _
                                     " OR " & _
                                     "[Projekt].[Archiviert] IS NULL" & _
                                ") " & HutFilter & strNurAktivFilter & lGesichertFilter
            ' Without a prefix filter, the filter combo is reset to its first entry.
            Me.cmbProFilter.SelectedIndex = 0
        End If

        ' The join returns one row per estimate. Ordering by ProNr keeps a project's rows
        ' together, which lets the lAktKey check below add each project only once.
        lSelStr1 = lSelStr1 & " ORDER BY [Projekt].[ProNr]"

        'Datenbank öffnen (Student oder Netzwerk)
        Dim lret As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(WinPfad("Projekt", False) & "PROJEKT.BP3DB", lSelStr1)

        ' Permissions are loaded on first use, when the dictionary is still empty.
        If dicUserBerechtigungen.Count = 0 Then
            Fill_dicUserBerechtigungen("KPL", Nothing)
        End If

        For Each hasti As Hashtable In lret
            ' Column keys are read upper-cased to match the keys in the returned hashtables.
            Dim sAktProNr As String = CStr(hasti.Item("ProNr".ToUpper))

            If UserHatLeseBerechtigungFromDic("PR", sAktProNr, Nothing, False) Then

                'Projekt auch anzeigen
                If lAktKey <> CStr(hasti.Item("ProNr".ToUpper)) Then
                    ' Node key is "P" plus the project ID. The text is ProNr, the separator and
                    ' ProBez, with a DBNull ProBez shown as empty.
                    Dim NoLinkNode = tvProjekte.Nodes.Add("P" & CStr(hasti.Item("ProID".ToUpper)), _
                                              CStr(hasti.Item("ProNr".ToUpper)) & _
                                                sTreeTrenner & _
                                                IIf(IsDBNull(hasti.Item("ProBez".ToUpper)), "", hasti.Item("ProBez".ToUpper)).ToString(), "tree_pro_closed", "tree_pro_open")

                    ' Because only a project's first row creates its node, each project gets at
                    ' most one marker child.
                    If Not IsDBNull(hasti.Item("BKBNetID".ToUpper)) Then
                        NoLinkNode.Nodes.Add("K" & CStr(hasti.Item("ProID")), "Kostenschaetzung vorhanden", "tree_custom", "tree_custom")
                    End If

                    lAktKey = CStr(hasti.Item("ProNr".ToUpper))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds, reloads and removes a marker LV header only when the stored version tag is older than
    ''' the one required.
    ''' </summary>
    Private Sub Projekt_Konvertierung()

        ' Checks the last conversion of the PROJEKT database (ProVers.Vers_ProKennung).
        ' If it is older than 2021-04-12a, a dummy record is added to the LV header table,
        ' loaded again and then deleted, unless such a record already existed.
        Dim lvers_prokennung As String = "2021-04-12a"
        ' Tags are compared as strings. An empty tag from getVers_Prokennung sorts before any
        ' non-empty one, so the conversion runs.
        If getVers_Prokennung() < lvers_prokennung Then
            Dim obj As New cBaseLVHeader
            obj.ProjektID = -999
            obj.LVNr = "$JustADUMMY$"
            Dim bdelobj As Boolean = True
            obj.Laden()
            If obj.Exist > 0 Then
                bdelobj = False
            Else
                obj.Speichern()
                obj.Laden()
            End If
            If bdelobj Then
                obj.Loeschen()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the highest Vers_ProKennung, trimmed. Any exception yields an empty string,
    ''' including the cast failure when MAX returns NULL on an empty ProVers table.
    ''' </summary>
    Private Function getVers_Prokennung() As String
        Dim lret As String = ""
        Try
            Dim lsel As String = ""
            Dim lret1 As List(Of Hashtable)
            Dim l_DBFullPFadName As String = WinPfad("PROJEKT", False)
            ' A backslash is appended only if missing, so the file name joins correctly either
            ' way.
            If Not l_DBFullPFadName.Trim.EndsWith("\") Then
                l_DBFullPFadName = l_DBFullPFadName.Trim & "\"
            End If

            Dim l_Projekt_DB As String = l_DBFullPFadName & "PROJEKT.BP3DB"

            lsel = "SELECT MAX(Vers_ProKennung) AS VERSPROKENNUNG FROM ProVers"

            lret1 = BPDBEngine.SetUpSELECT(l_Projekt_DB, lsel)

            If lret1 IsNot Nothing Then
                If lret1.Count > 0 Then
                    lret = CStr(lret1.Item(0).Item("VERSPROKENNUNG")).Trim
                End If
            End If
        Catch ex As Exception
            lret = ""
        End Try
        Return lret
    End Function
    ''' <summary>
    ''' In DB mode 1, sets up the Dimensionen key and copies missing tables from the structure
    ''' DPOOL.BP3DB. It also fills cost-group details from the text tables, carries over the BGF
    ''' label and sets the names of phases 1 to 3. Index errors are swallowed, so an index that
    ''' already exists does not stop the remaining steps.
    ''' </summary>
    Private Sub DPOOL_Konvertierung(ByVal parKundennummer As Long)

        ' True only for customer number 3811. It selects different customer phase names below.
        Dim lNorribexKunde As Boolean = (parKundennummer = 3811)

        If BPDBEngine.GETDBMode = 1 Then
            Dim lMyDims As New cBaseDimensionen
            Try
                BPDBEngine.CreateIndex(lMyDims.FullDatabaseName, "Dimensionen", "[ID]", "PrimaryKey", True)
            Catch
            End Try
            ' A dummy Dimensionen row is saved, reloaded and deleted again, leaving the table's
            ' data unchanged.
            lMyDims.Dimension = "DUMMY"
            lMyDims.Aktualisierung = Now
            lMyDims.Speichern()
            lMyDims.Laden_NoMsg()
            lMyDims.Loeschen()

            lMyDims = Nothing


            'cBaseKostenGrpHead
            Dim objHead As New cBaseKostenGrpHead
            If Not BPDBEngine.TableExist(objHead.FullDatabaseName, objHead.TabellenName) Then

                ' SELECT INTO with IN copies the head table and its rows from the structure DPOOL.
                BPDBEngine.SetUpNonSELECT(objHead.FullDatabaseName, _
                                          "SELECT  * INTO " & objHead.TabellenName & _
                                                    " FROM " & objHead.TabellenName & _
                                                    " IN '" & WinPfad("STRUKTUREN", False) & "DPOOL.BP3DB'")
                Try
                    BPDBEngine.CreateIndex(objHead.FullDatabaseName, objHead.TabellenName, "[ID]", "PrimaryKey", True)
                Catch
                End Try
            End If
            objHead = Nothing

            Dim objDetail As New cBaseKostenGrpDetail

            If Not BPDBEngine.TableExist(objDetail.FullDatabaseName, objDetail.TabellenName) Then

                ' WHERE 1=0 copies only the table layout. The rows are built below from the text
                ' tables of each standard head.
                BPDBEngine.SetUpNonSELECT(objDetail.FullDatabaseName, _
                                          "SELECT  * INTO " & objDetail.TabellenName & _
                                                    " FROM " & objDetail.TabellenName & _
                                                    " IN '" & WinPfad("STRUKTUREN", False) & "DPOOL.BP3DB' WHERE 1=0")
                Try
                    BPDBEngine.CreateIndex(objDetail.FullDatabaseName, objDetail.TabellenName, "[ID]", "PrimaryKey", True)
                Catch
                End Try
                Try
                    BPDBEngine.CreateIndex(objDetail.FullDatabaseName, objDetail.TabellenName, "[HeadID];[DINNummer]", "DINNummer", False)
                Catch
                End Try

                Dim objKoGrpHead As New cBaseKostenGrpHead
                ' Reads heads with VonKunde = False, ordered by Name. Each recognised name selects
                ' a text table and its database.
                Dim colKoGrpHead As Collection = BPDBEngine.GetObjectResultColl(objKoGrpHead.FullDatabaseName, objKoGrpHead.GetType, "VonKunde = False", "Name", Nothing, Nothing)
                Dim sFullDBName As String = ""
                Dim sTextTable As String = ""
                Dim liSetUp As List(Of Hashtable) = Nothing
                Dim sSelect As String = ""
                For Each AktKoGrpHead As cBaseKostenGrpHead In colKoGrpHead
                    Select Case AktKoGrpHead.Name
                        Case "AKS"
                            sTextTable = "TextAKS"
                            sFullDBName = AktKoGrpHead.FullDatabaseName
                        Case "DIN81"
                            sTextTable = "TextD276"
                            sFullDBName = AktKoGrpHead.FullDatabaseName
                        Case "DIN93"
                            sTextTable = "D276_93"
                            sFullDBName = AktKoGrpHead.FullDatabaseName
                        Case "DIN06"
                            sTextTable = "D276_06"
                            sFullDBName = AktKoGrpHead.FullDatabaseName
                        Case "LB"
                            sTextTable = "LBBezeichnung"
                            sFullDBName = WinPfad("BKB", False) & "LBTEXTE.BP3DB"
                    End Select

                    If sTextTable = "LBBezeichnung" Then
                        ' LB texts use other column names, so they are aliased to match, with a
                        ' fixed MWSt of 19.
                        sSelect = "SELECT LBNummer AS DINNummer, LBBez AS Bezeichnung, 19 AS MWSt FROM " & sTextTable & " ORDER BY LBNummer"
                    Else
                        sSelect = "SELECT DINNummer, Bezeichnung, MWSt FROM " & sTextTable & " ORDER BY DINNummer"
                    End If

                    liSetUp = BPDBEngine.SetUpSELECT(sFullDBName, sSelect)
                    For Each lhash As Hashtable In liSetUp
                        With New cBaseKostenGrpDetail
                            .HeadID = AktKoGrpHead.ID
                            .DINNummer = CStr(lhash.Item("DINNummer".ToUpper))
                            .Bezeichnung = CStr(lhash.Item("Bezeichnung".ToUpper))
                            ' A NULL MWSt becomes 19.0.
                            .MWSt = CDbl(IIf(IsDBNull(lhash.Item("MWSt".ToUpper)), 19.0, lhash.Item("MWSt".ToUpper)))
                            .Aktualisierung = Now
                            .Speichern()
                        End With
                    Next

                Next
            End If
            objDetail = Nothing

            'cBaseKoKenngroessen
            Dim objKoKenngr As New cBaseKoKenngroessen
            If Not BPDBEngine.TableExist(objKoKenngr.FullDatabaseName, objKoKenngr.TabellenName) Then

                BPDBEngine.SetUpNonSELECT(objKoKenngr.FullDatabaseName, _
                                          "SELECT  * INTO " & objKoKenngr.TabellenName & _
                                                    " FROM " & objKoKenngr.TabellenName & _
                                                    " IN '" & WinPfad("STRUKTUREN", False) & "DPOOL.BP3DB'")
                Try
                    BPDBEngine.CreateIndex(objKoKenngr.FullDatabaseName, objKoKenngr.TabellenName, "[ID]", "PrimaryKey", True)
                Catch
                End Try
            End If
            objKoKenngr = Nothing

            Dim lBGFBez As String = ""
            objKoKenngr = New cBaseKoKenngroessen

            ' The label is read from the structure DPOOL, falling back to "Brutto-Grundfläche"
            ' when no BGF row exists there.
            objKoKenngr.FullDatabaseName = WinPfad("STRUKTUREN", False) & "DPOOL.BP3DB"
            objKoKenngr.Kuerzel = "BGF"
            If objKoKenngr.Exist > 0 Then
                objKoKenngr.Laden()
                lBGFBez = objKoKenngr.Bezeichnung
            Else
                lBGFBez = "Brutto-Grundfläche"
            End If
            objKoKenngr = Nothing

            ' This object uses its default database. An existing BGF row there gets the label read
            ' above, and save errors are ignored.
            objKoKenngr = New cBaseKoKenngroessen
            objKoKenngr.Kuerzel = "BGF"
            If objKoKenngr.Exist > 0 Then
                objKoKenngr.Laden()
                objKoKenngr.Bezeichnung = lBGFBez
                Try
                    objKoKenngr.Speichern()
                Catch
                End Try

            End If
            objKoKenngr = Nothing

            'Phasen-Bezeichnung in DPOOL.bp3db anpassen je nach Mandant
            Dim lNorribex As Boolean = lNorribexKunde
            With New cBaseKPLPhase
                .Phase = 1
                .Laden_NoMsg()
                ' A phase is written when its row is missing (ID <= 0) or still carries the old
                ' standard name. After saving, the standard name is "Vorplanung/Kostenschätzung",
                ' so a later run skips an existing row and keeps later customer edits.
                If .ID <= 0 Or .PhasenameStandard = "Vorplanung" Then
                    Try
                        BPDBEngine.CreateIndex(.FullDatabaseName, .TabellenName, "[ID]", "PrimaryKey", True)
                        BPDBEngine.CreateIndex(.FullDatabaseName, .TabellenName, "[ID]", "ID", True)
                    Catch

                    End Try

                    .PhasenameKunde = Trt("Vorplanung") & "/" & Trt("Kostenschätzung")
                    If lNorribex Then
                        .PhasenameKunde = "Kostenschätzung"
                    End If
                    .PhasenameStandard = "Vorplanung/Kostenschätzung"
                    .LastUser = 0
                    .Aktualisierung = DateTime.Now
                    Try
                        .Speichern()
                    Catch
                    End Try

                End If
                ' Fields are cleared between phases so values from the previous load do not carry
                ' into the next one.
                .ClearDBFields()

                .Phase = 2
                .Laden()
                If .ID <= 0 Or .PhasenameStandard = "Entwurfsplanung" Then
                    .PhasenameKunde = Trt("Entwurfsplanung") & "/" & Trt("Kostenberechnung")
                    If lNorribex Then
                        .PhasenameKunde = "Kostenberechnung"
                    End If
                    .PhasenameStandard = "Entwurfsplanung/Kostenberechnung"
                    .LastUser = 0
                    .Aktualisierung = DateTime.Now
                    Try
                        .Speichern()
                    Catch
                    End Try
                End If
                .ClearDBFields()

                .Phase = 3
                .Laden()
                If .ID <= 0 Or .PhasenameStandard = "Ausführungsplanung" Then
                    ' Phase 3 gets "Planung 3" as both standard and customer name unless the
                    ' customer flag is set.
                    .PhasenameKunde = "Planung 3"
                    If lNorribex Then
                        .PhasenameKunde = "Kostenberechnung 2"
                    End If
                    .PhasenameStandard = "Planung 3"
                    .LastUser = 0
                    .Aktualisierung = DateTime.Now
                    Try
                        .Speichern()
                    Catch
                    End Try
                End If
                .ClearDBFields()

            End With
        End If
    End Sub

    ''' <summary>
    ''' Moves the selection up to the project node before clearing the view. In the cost estimate
    ''' view it moves two levels up, in the summary view one level.
    ''' </summary>
    Private Sub projektNeu()

        If Me.tvProjekte.SelectedNode IsNot Nothing Then
            If Me.bIsKostenschaetzungView Then
                Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Parent.Parent
            End If
            If Me.bIsZusammenfassungView Then
                Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Parent
            End If
        End If

        viewProjekt(Nothing)

        ' The control is marked "NEU" before lNeu is called to create the new project.
        Me.Axbp_Projekt1.Tag = "NEU"
        Dim NeuePROKEY As Long = Axbp_Projekt1.lNeu()

    End Sub


End Class
