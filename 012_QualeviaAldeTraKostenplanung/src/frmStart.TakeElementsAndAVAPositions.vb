' Imports elements from an EleKatNET XML string and AVA positions from the bp_Clip clipboard into
' the current project's cost-estimate detail tree, then rebuilds the detail grid around the parent
' that received them. Entry points called from other threads re-invoke themselves on the UI thread
' through Invoke before touching the grid. Shared form state (KoProjektAktuell,
' _ELEMENTErsetzenMode, clsClip, the cursor animation) is read and reset along the way. Smaller
' helpers move or find grid rows, activate the form, show multi-button questions through the
' bp_Misc COM dialog and pull a catalog name or month/year out of a Stammkennung string.
Imports System.Runtime.InteropServices
Imports BauLeistungsSymbolVerwaltung.Types
Imports bpClsStammtext
Imports BPNetKPL.BPClass
Imports BPNetKPL.frmStart.TakeEleKatNETElements
Imports C1.Win.C1FlexGrid.Classic
Imports GaebToolBoxV330.BauLeistungsSymbolVerwaltung
Imports GaebToolBoxV330.Types
Imports bp_GetBaudaten
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.Aliase
Imports Qualevia.Allgemein.DB
Imports bp_GetBaudaten.clsArbPlZeit

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "EleKatNet"
#Region "TakeEleKatNetElemente"
    ''' <summary>
    ''' Matches the signature of TakeEleKatNETElemente so the method can re-run itself on the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub TakeEleKatNETElements(parXML As String, parStrElementeQuelle As String)
    ''' <summary>
    ''' Off the UI thread it re-invokes itself synchronously. On the UI thread it imports only in
    ''' the Kostenschaetzung view: it picks the parent for the new elements, imports them, and in
    ''' replace mode deletes the replaced root element. The Finally block always rebuilds the grid
    ''' and reports the count.
    ''' </summary>
    Private Sub TakeEleKatNETElemente(parXML As String, parStrElementeQuelle As String)
        If Me.InvokeRequired Then
            Me.Invoke(New TakeEleKatNETElements(AddressOf TakeEleKatNETElemente), New Object() {parXML, parStrElementeQuelle})
        Else
            ' These locals are set inside Try and read again in Finally to rebuild the grid, so
            ' they are declared outside it.
            Dim coll As Collection = Nothing
            Dim Cnt As Integer = 0
            Dim lVorgaenger As Integer = 0
            Dim bIsDetailView As Boolean = False
            Dim bResError As Boolean = False
            Try
                StartCursorAnimation(False)
                ' Captured once so that Try and Finally decide the same way even if the view flag
                ' changes in between.
                bIsDetailView = bIsKostenschaetzungView
                If (bIsDetailView) Then
                    Dim kBKBNetDetailAktuell As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                    With kBKBNetDetailAktuell
                        Dim bResume As Boolean = True
                        ' New elements go under the current detail. If that detail is a heading,
                        ' position or root element, they go under its parent instead. Example:
                        ' current position 57 under heading 12 gives lVorgaenger = 12.
                        lVorgaenger = .ID
                        If (.DetailIsUEBERSCHRIFT OrElse .DetailIsPOSITION OrElse .DetailIsROOTELEMENT) Then
                            lVorgaenger = .KoBKBNetParent.GetParent(kBKBNetDetailAktuell).ID
                        End If
                        If (bResume) Then
                            ' In replace mode the quantity of the root element being replaced is
                            ' passed to the import. In every other case 0 is passed.
                            Dim dblRootElement_bereits_vorhandener_FaktorOderMenge As Double = 0
                            If (_ELEMENTErsetzenMode = True) Then
                                If (.DetailIsROOTELEMENT = True) Then
                                    dblRootElement_bereits_vorhandener_FaktorOderMenge = CType(.Menge, Double)
                                End If
                            End If
                            coll = importEleKatNET_Elemente(parXML, parStrElementeQuelle, lVorgaenger, kBKBNetDetailAktuell, KoProjektAktuell.KoBKBNetAktuell, True, dblRootElement_bereits_vorhandener_FaktorOderMenge)
                            Cnt = coll.Count
                        End If
                        ' The old root element is removed only when the import returned at least
                        ' one element. The mode is then reset so the next import inserts instead
                        ' of replacing. An empty import leaves the old element in place.
                        If (Cnt > 0) Then
                            If (_ELEMENTErsetzenMode = True) Then
                                If (.DetailIsROOTELEMENT = True) Then
                                    Dim KoBKBNetDetail0 As cKoBKBNetDetail = CType(coll.Item(1), cKoBKBNetDetail)
                                    .KoBKBNetParent.delElement(.ID)
                                    _ELEMENTErsetzenMode = False
                                End If
                            End If
                        End If
                    End With
                End If


            Catch ex As Exception
                ' Stack details are shown only in development or design mode. Users always get the
                ' generic warning below.
                If (FunktionenNET.bIstEntwicklungNET Or modDebug.IsDesignNET) Then
                    MsgBox("Fehler KPL->frmStart->TakeELEKatNetElemente" & vbCrLf &
                           ex.Message & vbCrLf &
                           ex.StackTrace, vbSystemModal, "bIstEntwicklungNET")
                End If
                ' Makes the Finally message show "???" instead of a count that may be incomplete.
                bResError = True
                MsgBox(Trt("Bei der Übernahme von Elementen ist ein Fehler aufgetreten.") & vbCrLf &
                       Trt("Es ist möglich, dass nicht alles übernommen wurde."), vbExclamation, Trt("Elemente Import"))
            Finally
                If (bIsDetailView) Then
                    ' Tree nodes are cached under "D" plus the detail ID, e.g. "D12". The grid is
                    ' refilled with the children of the parent that received the import.
                    Dim tvLfdParent As TreeNode = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache.Item("D" & lVorgaenger), TreeNode)
                    ' The highlight must be removed from the current row before fillFlexNeu
                    ' replaces the grid contents.
                    zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                    fillFlexNeu(tvLfdParent, CType(tvLfdParent.Tag, cKoBKBNetDetail), False)
                    RefreshFlex(True)

                    If (Not IsNothing(coll)) Then
                        ' Flags every newly created row with the flex_newdetail marker image.
                        markDeMarkFixedColForDetailsInGrid(Me.C1FlexGridClassicDetail, coll, My.Resources.flex_newdetail, False)
                        If (coll.Count > 0) Then
                            ' Collection is 1-based, so coll(coll.Count) is the last imported
                            ' element. Selecting it puts the cursor on the end of the import. Only
                            ' a positive row from FindRow is applied.
                            Dim kBKBNetDetail As cKoBKBNetDetail = CType(coll(coll.Count), cKoBKBNetDetail)
                            Dim strPosKey As String = "D" & kBKBNetDetail.ID.ToString
                            Dim lGridPos As Integer = C1FlexGridClassicDetail.FindRow(strPosKey)
                            If (lGridPos > 0) Then
                                Me.C1FlexGridClassicDetail.Row = lGridPos
                            End If
                        End If
                    End If
                    ' The animation is paused while the modal count message is shown, then
                    ' restarted so the final EndCursorAnimation stops it.
                    Dim bCursoranimationWasStarted As Boolean = Me.timerCursorAnimation.Enabled
                    If (bCursoranimationWasStarted) Then
                        EndCursorAnimation()
                    End If
                    Dim strAnz As String = "???"
                    If (Not bResError) Then
                        strAnz = Cnt.ToString
                    End If
                    MsgBox(Trt("Es wurden Elemente eingefügt") & ": " & strAnz & " " & Trt("Stück"), vbSystemModal, Trt("Elemente Import"))
                    If (bCursoranimationWasStarted) Then
                        StartCursorAnimation(False)
                    End If
                End If
                ' Runs outside the detail view as well, so the animation started at the top is
                ' stopped in both cases.
                Me.EndCursorAnimation()
            End Try
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Moves the detail grid cursor. Either flag switches to stepping with MoveGridPosition; if
    ''' both are set, "PREV" wins because it is assigned last. Otherwise it jumps to the row keyed
    ''' by the detail ID, falling back to a search for the position number.
    ''' </summary>
    Private Sub MassenChangePos(parId As Integer, parPosNr As String, parVorwaerts As Boolean, parRueckwaerts As Boolean)
        If (Me.InvokeRequired) Then
            Me.Invoke(New MassenChangePosDelegate(AddressOf MassenChangePos), New Object() {parId, parPosNr, parVorwaerts, parRueckwaerts})
        Else
            Dim strMode As String = ""
            If (parVorwaerts) Then
                strMode = "NEXT"
            End If
            If (parRueckwaerts) Then
                strMode = "PREV"
            End If
            Dim lNextPos As Integer = 0
            If (strMode <> "") Then
                MoveGridPosition(strMode, lNextPos)
            Else
                ' An ID match takes priority. Exit Sub skips the position-number search once a row
                ' is found.
                If (parId > 0) Then
                    With C1FlexGridClassicDetail
                        Dim tmpKey As String = "D" & parId.ToString
                        Dim gridREC As Integer = .FindRow(tmpKey)
                        ' The range check rejects header rows and a not-found result below
                        ' FixedRows.
                        If ((gridREC >= .FixedRows) And (gridREC < .Rows)) Then
                            .Row = gridREC
                            Exit Sub
                        End If
                    End With
                End If
                If (parPosNr <> "") Then
                    With C1FlexGridClassicDetail
                        ' Searches the "NR" column for the position number, starting from the
                        ' current row.
                        Dim gridREC As Integer = C1FlexGridClassicDetail.FindRow(parPosNr, C1FlexGridClassicDetail.Row, .get_ColIndex("NR"), True)
                        If ((gridREC >= .FixedRows) And (gridREC < .Rows)) Then
                            .Row = gridREC
                            Exit Sub
                        End If
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-invokes itself on the UI thread. Activate is skipped for a hidden form.
    ''' </summary>
    Private Sub SetFocus()
        If (Me.InvokeRequired) Then
            Dim d As New SetFocusDelegate(AddressOf SetFocus)
            Me.Invoke(d)
        Else
            If (Me.Visible) Then
                Me.Activate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks whether to keep, delete or add a surcharge to a quantity takeoff, or cancel. Button
    ''' labels are appended to the message, each prefixed with "#". The dialog's return value is
    ''' passed through, and 1 ("keep") is returned if the COM call throws.
    ''' </summary>
    Private Function Menge_BeibehaltenOrLoeschenOrAufschlagEinfuegen(parZeilenbeschreibung As String) As Integer
        Dim lRet As Integer = 1 'Beibehalten
        Dim bpmisc As bp_Runtime.bp_Misc = Nothing
        Try
            bpmisc = New bp_Runtime.bp_Misc
            Dim button0 As String = "#" & Trt("&Beibehalten")
            Dim button1 As String = "#" & Trt("&Löschen")
            Dim button2 As String = "#" & Trt("&Aufschlag einfügen")
            Dim button3 As String = "#" & Trt("Abbr&echen")
            Dim caption As String = Trt("Massenansatz ändern?")
            lRet = bpmisc.Message(Trt("Wollen Sie den Massenansatz löschen von Zeile:") & parZeilenbeschreibung & "?" & button0 & button1 & button2 & button3, caption, VBA.VbMsgBoxStyle.vbQuestion, "", False)
        Catch ex As Exception

        Finally
            ' Releases the COM reference right away instead of leaving it to garbage collection.
            If (Not IsNothing(bpmisc)) AndAlso Marshal.IsComObject(bpmisc) Then Marshal.ReleaseComObject(bpmisc)
            bpmisc = Nothing
        End Try
        Return lRet
    End Function
    ''' <summary>
    ''' Loads the LV rows whose IDs were put on the bp_Clip clipboard and inserts each qualifying
    ''' position into the current estimate. Each new position is inserted after the previous one.
    ''' The clipboard area is cleared afterwards in every outcome.
    ''' </summary>
    Private Sub TakeAVAPositionen()
        Try
            ' Static keeps the quantity choice between calls on this form, so the question is
            ' asked only while it is 0. Choosing cancel resets it to 0.
            Static iMengeUebernehmen As Integer = 0
            If (Me.InvokeRequired) Then
                Me.Invoke(New TakeAVAPositions(AddressOf TakeAVAPositionen))
            Else
                Dim bInsert As Boolean = False
                If (Me.bIsKostenschaetzungView) Then
                    If (Not IsNothing(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell)) Then
                        With KoProjektAktuell.KoBKBNetAktuell
                            ' Gross prices need a VAT rate. The LV's own rate is used, falling
                            ' back to the project's rate when it is 0.
                            Dim bBrutto As Boolean = .BruttoFlag
                            Dim dblMWSt As Double = .MWStLosBauFre
                            If (dblMWSt = 0) Then
                                dblMWSt = GetMWSTSatz(KoProjektAktuell.ProNr)
                            End If
                            Dim kBKBNetDetailAktuell As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                            ' Positions may be inserted under a detail with no children, or under
                            ' one that already has DINNR, FRENR or ELENR children. Any other case
                            ' shows the "no position here" message.
                            If ((Not .bHasChildren(kBKBNetDetailAktuell))) Then
                                bInsert = True
                            Else
                                If ((.bHasChildrenOfKennung(kBKBNetDetailAktuell, "DINNR")) OrElse
                                    (.bHasChildrenOfKennung(kBKBNetDetailAktuell, "FRENR")) OrElse
                                    (.bHasChildrenOfKennung(kBKBNetDetailAktuell, "ELENR"))) Then
                                    ''<!--2020-03-16 Position geht nur jetzt mit langen Texten aber nur noch im Text und nicht als Employee -->
                                    bInsert = True
                                End If
                            End If
                            If (bInsert) Then
                                Dim coll As Collection = Nothing

                                If (IsNothing(clsClip)) Then
                                    clsClip = New bp_Runtime.bp_Clip()
                                End If
                                ' Loads the clipboard's all-projects area. sFile is the source LV
                                ' database path; its name without path is used later to decide
                                ' whether an LV text reference is added.
                                clsClip.GetData(bp_Runtime.enumCLIP_StorageArea.bp_Clip_AllProjects)
                                Dim strDatenbank As String = clsClip.sFile
                                Dim strDatenbankOhnePfad As String = FunktionenNET.OhnePfad(strDatenbank, True)
                                Dim lProID As Integer = 0
                                Dim lLVID As Integer = 0
                                ' Project and LV IDs are derived from the database name;
                                ' MassenImportieren needs them later.
                                FunktionenNET.GetProID_LVID_ByLVDatabaseName(strDatenbank, lProID, lLVID)
                                Dim strIDLfdNrList As String = clsClip.sIDList
                                ' The ID list uses Chr(158) as separator. It is normalised to
                                ' commas and a trailing comma is dropped. Example: "12<sep>7<sep>"
                                ' becomes "12,7," and then "12,7".
                                strIDLfdNrList = strIDLfdNrList.Replace(Chr(158), ",")
                                strIDLfdNrList = strIDLfdNrList.Trim
                                If (strIDLfdNrList.EndsWith(",")) Then
                                    strIDLfdNrList = strIDLfdNrList.Substring(0, strIDLfdNrList.Length - 1)
                                End If
                                Dim idParts As New List(Of String)
                                ' Each part is parsed as Long and written back, so only numeric
                                ' IDs reach the IN clause. Non-numeric parts are dropped.
                                For Each idPart As String In strIDLfdNrList.Split(","c)
                                    Dim idValue As Long
                                    If (Long.TryParse(idPart.Trim, idValue)) Then idParts.Add(idValue.ToString)
                                Next
                                strIDLfdNrList = String.Join(",", idParts)
                                Dim strWhere As String = "ID IN (" & strIDLfdNrList & ")"
                                ' Ordering by LfdNr inserts the positions in their LV sequence.
                                Dim strOrderby As String = "LfdNr"
                                coll = BPDBEngine.GetObjectResultColl(strDatenbank, GetType(cBaseLV), strWhere, strOrderby, Nothing, Nothing)
                                ' Starts as the current detail and is replaced by each inserted
                                ' position at insPosition. Because a position anchors "after
                                ' itself", each later position lands after the previous one.
                                Dim kBKBNetDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                                Dim kBKBNetDetail_ColNew As Collection = New Collection
                                Dim bFirstLoop As Boolean = True
                                For Each baseLVItem As cBaseLV In coll
                                    ' Only hierarchy level "P" is taken, excluding PosKZ "V" and
                                    ' "X" and GAEB kind "U". Other rows are skipped without a
                                    ' message.
                                    If (baseLVItem.sHierStufe = "P") Then
                                        If ((baseLVItem.PosKZ <> "V") And (baseLVItem.PosKZ <> "X") AndAlso (baseLVItem.GAEBPosKZ <> "U")) Then
                                            ' The quantity question comes only at the first
                                            ' qualifying position, so cancelling leaves nothing
                                            ' inserted. Exit Sub still runs Finally, which clears
                                            ' the clipboard.
                                            If (bFirstLoop And (iMengeUebernehmen = 0)) Then
                                                iMengeUebernehmen = mitMengeAndAufmassOrKeineMengenOrCancel()
                                                If iMengeUebernehmen = 4 Then 'cancel
                                                    iMengeUebernehmen = 0
                                                    Exit Sub
                                                Else
                                                    bFirstLoop = False
                                                End If

                                            End If
                                            Dim vorgänger As Integer
                                            Dim vorgängerVorgänger As Integer = 0
                                            Dim nachfolger As Integer = 0
                                            ' For a position, heading or root element, the new
                                            ' position goes under its parent, after it and before
                                            ' its next sibling. For any other detail it becomes a
                                            ' child placed before the current first child.
                                            If ((kBKBNetDetail.DetailIsPOSITION) OrElse (kBKBNetDetail.DetailIsUEBERSCHRIFT) OrElse (kBKBNetDetail.DetailIsROOTELEMENT)) Then
                                                vorgänger = kBKBNetDetail.KoBKBNetParent.GetParent(kBKBNetDetail).ID
                                                vorgängerVorgänger = kBKBNetDetail.ID
                                                Dim tempDetail As cKoBKBNetDetail = kBKBNetDetail.KoBKBNetParent.GetNachbarNext(kBKBNetDetail)
                                                If Not IsNothing(tempDetail) Then
                                                    nachfolger = tempDetail.ID
                                                End If
                                            Else
                                                vorgänger = kBKBNetDetail.ID
                                                vorgängerVorgänger = 0
                                                Dim tempDetail As cKoBKBNetDetail = kBKBNetDetail.KoBKBNetParent.GetFirstChild(kBKBNetDetail)
                                                If Not IsNothing(tempDetail) Then
                                                    nachfolger = tempDetail.ID
                                                End If
                                            End If
                                            ' Per the checks below, answers 1 and 2 keep the LV
                                            ' quantity and answer 2 also imports the takeoff. Any
                                            ' other answer inserts quantity 0.
                                            Dim dblMenge As Double = baseLVItem.LVMenge
                                            If ((iMengeUebernehmen <> 1 And iMengeUebernehmen <> 2)) Then
                                                dblMenge = 0
                                            End If
                                            ' In gross mode the unit price becomes EP + EP/100 *
                                            ' VAT. Example: 100 at 19 gives 100 + 1 * 19 = 119. It
                                            ' is computed as Double and converted back to Decimal.
                                            Dim decEinzelpreis As Decimal = baseLVItem.EPInklZu
                                            If (bBrutto = True) Then
                                                decEinzelpreis = CType(CType(decEinzelpreis, Double) + (CType(decEinzelpreis / 100, Double) * dblMWSt), Decimal)
                                            End If
                                            Dim textQuelle As String = baseLVItem.TextQuelle
                                            ' Collects the text-source descriptors handed to
                                            ' insPosition. Several sources can be added for one
                                            ' position.
                                            Dim TextQuellenColl As Collection = New Collection
                                            ''<!--2020-03-16 Position geht nur jetzt mit langen Texten aber nur noch im Text und nicht als Employee -->
                                            ''<!--Follow-Up: Texte fehlen -->
                                            If (Not IsNothing(baseLVItem.TextQuelle)) Then
                                                ' A master-text source is recorded only when the row
                                                ' has a positive StammTextID.
                                                If ((Not Microsoft.VisualBasic.IsDBNull(baseLVItem.TextQuelle)) And (baseLVItem.StammTextID > 0)) Then
                                                    Dim CachedText As New cTextQuelleLB(baseLVItem.QuellLB, baseLVItem.TextQuelle, baseLVItem.StammTextID, baseLVItem.StammTextKey, baseLVItem.StammTextSelektion, baseLVItem.PreisSpalte, baseLVItem.Zeit_Einheit)
                                                    TextQuellenColl.Add(CachedText)
                                                End If
                                                If (Not IsNothing(baseLVItem.StlbNr)) Then
                                                    ' An STLB source needs a non-empty StlbNr and none
                                                    ' of the listed fields DBNull. It switches
                                                    ' textQuelle to "STLB".
                                                    If ((Not baseLVItem.StlbNr = "") AndAlso ((Not Microsoft.VisualBasic.IsDBNull(baseLVItem.TextQuelle)) And
                                                          (Not Microsoft.VisualBasic.IsDBNull(baseLVItem.StlbNr)) And
                                                          (Not Microsoft.VisualBasic.IsDBNull(baseLVItem.StlbMonatJahr)) And
                                                          (Not Microsoft.VisualBasic.IsDBNull(baseLVItem.QuellLB)) And
                                                          (Not Microsoft.VisualBasic.IsDBNull(baseLVItem.PosKZ)))) Then
                                                        Dim CachedStlb As New cTextQuelleSTL(baseLVItem.StlbNr, baseLVItem.TextQuelle, baseLVItem.QuellLB, baseLVItem.StlbMonatJahr, baseLVItem.PosKZ)
                                                        TextQuellenColl.Add(CachedStlb)
                                                        textQuelle = "STLB"
                                                    End If
                                                End If
                                            End If
                                            If ((Not IsNothing(baseLVItem.Stammkennung)) AndAlso (Not Microsoft.VisualBasic.IsDBNull(baseLVItem.Stammkennung))) Then
                                                Dim strStammKenung As String = baseLVItem.Stammkennung
                                                Dim strBauident As String = baseLVItem.StlbBauIdent
                                                ' Stammkennung values starting with "DBD" and having
                                                ' a Bauident are treated as STLB-Bau. When a catalog
                                                ' name is found, textQuelle becomes "STLB-BAU",
                                                ' overriding an earlier "STLB".
                                                If ((strStammKenung.StartsWith("DBD")) AndAlso (strBauident <> "")) Then
                                                    Dim strBauident0 As String = ""
                                                    Dim strKatalog As String = ""
                                                    Dim strMonat As String = ""
                                                    Dim strJahr As String = ""
                                                    Dim strKatalogNameOhneDatum As String = GetKatalogFromStammkennungBaseLV(baseLVItem.Stammkennung).Trim
                                                    ' Month and year are read only from a Stammkennung
                                                    ' longer than 7 characters. A result like "05/2021"
                                                    ' splits into Monat "05" and Jahr "2021".
                                                    If (baseLVItem.Stammkennung.Length > 7) Then
                                                        strKatalog = getMonYearFromStammkennungBaseLV(baseLVItem.Stammkennung)
                                                        If (strKatalog.Contains("/")) Then
                                                            strMonat = strKatalog.Substring(0, 2)
                                                            strJahr = strKatalog.Substring(3, 4)
                                                        End If
                                                    End If
                                                    If (strKatalogNameOhneDatum <> "") Then
                                                        Dim Wing As String = ""
                                                        ' A missing WingMarker or "L" gives "FALSE". Any
                                                        ' other marker leaves Wing empty.
                                                        If (IsNothing(baseLVItem.WingMarker) OrElse baseLVItem.WingMarker.Trim.ToUpper = "L") Then
                                                            Wing = "FALSE"
                                                        End If
                                                        Dim CachedStlbBau As New cTextQuelleSTLBBau(strBauident0, strJahr, strMonat, strBauident, "", "", "", "", Wing)
                                                        TextQuellenColl.Add(CachedStlbBau)
                                                        textQuelle = "STLB-BAU"
                                                    End If
                                                End If
                                            End If
                                            ' A reference back to the source LV row is added only
                                            ' when the database file name contains "__".
                                            If (strDatenbankOhnePfad.Contains("__")) Then
                                                Dim CachedLV As New cTextQuelleLV(strDatenbankOhnePfad, baseLVItem.ID)
                                                TextQuellenColl.Add(CachedLV)
                                            End If
                                            Dim bldatz As String = ""
                                            Dim xPosMenge As Double = 1
                                            ' insPosition returns the new detail, which becomes
                                            ' the anchor for the next position.
                                            kBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.insPosition(vorgänger, vorgängerVorgänger, nachfolger, baseLVItem.PosNrForm.ToString, baseLVItem.Kurztext, baseLVItem.Langtext, baseLVItem.QuellLB, textQuelle,
                                                                                                                baseLVItem.Din, baseLVItem.DinNeu, baseLVItem.DinNeu06, baseLVItem.DIN18, baseLVItem.AKS, bldatz,
                                                                                                                decEinzelpreis, baseLVItem.Dimension, dblMenge, "", TextQuellenColl, xPosMenge, 1)
                                            ' The quantity takeoff is copied from the source LV
                                            ' row only for answer 2 and MassenKZ "+".
                                            If ((iMengeUebernehmen = 2) AndAlso ((Not IsNothing(baseLVItem.MassenKZ)))) Then
                                                If (baseLVItem.MassenKZ = "+") Then
                                                    kBKBNetDetail.MassenImportieren(baseLVItem.FullDatabaseName, "LV", baseLVItem.ID, lProID, lLVID)
                                                End If
                                            End If
                                            ' Positions with a non-zero GPSchaetz are recalculated
                                            ' immediately so totals include them.
                                            If (Not kBKBNetDetail.GPSchaetz = 0) Then
                                                ''<!--2020-03-16 Positionpreis wird immer sofort aufgerechnt -->
                                                .NewCalc(kBKBNetDetail, "GPSCHAETZ", Nothing, False)
                                            End If
                                            kBKBNetDetail_ColNew.Add(kBKBNetDetail)
                                            ' Lets the UI repaint and handle messages during a
                                            ' long insert loop.
                                            System.Windows.Forms.Application.DoEvents()
                                        End If
                                    End If
                                Next
                                ' Refills the grid with the siblings of the last inserted
                                ' position. If nothing was inserted, kBKBNetDetail is still the
                                ' current detail.
                                Dim tvLfdParent As TreeNode = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache.Item("D" & kBKBNetDetail.ID), TreeNode).Parent
                                zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                                fillFlexNeu(tvLfdParent, kBKBNetDetail, False)
                                RefreshFlex(True)
                                markDeMarkFixedColForDetailsInGrid(Me.C1FlexGridClassicDetail, kBKBNetDetail_ColNew, My.Resources.flex_newdetail, False)
                            Else
                                MsgBox(Trt("Hier kann keine 'Position' erstellt werden!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "'" & Trt("Position") & "'" & Trt("einfügen"))
                            End If
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            ' Warns that the transfer may be partial. The refresh then shows the positions
            ' inserted before the failure.
            MsgBox(Trt("Vorsicht bei dr Übernahme ist ein Fehler aufgetreten.") & vbCrLf &
                   Trt("Daher kann es sein, dass nicht alles übernommen wurde."), vbExclamation, Trt("AVA Positionsübernahme"))
            RefreshFlex(True)
        Finally
            ' Clearing the clipboard area after success, cancel or error stops the same positions
            ' from being taken twice. Setting clsClip to Nothing makes the next call create a new
            ' clipboard object.
            If (Not IsNothing(clsClip)) Then
                clsClip.Clear(bp_Runtime.enumCLIP_DeleteArea.bp_Clip_AllProjects)
                If Marshal.IsComObject(clsClip) Then Marshal.ReleaseComObject(clsClip)
                clsClip = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Cuts the catalog name before its date. Example: "Kat 05/2021" has "/2" at 7, so Mid(…, 1, 3)
    ''' gives "Kat". Names with "/2" at position 4 or earlier are returned unchanged.
    ''' </summary>
    Private Function getKatalogOhneDatum(sSTLBBauKatalog As String) As String
        If (InStr(sSTLBBauKatalog, "/2") > 4) Then
            sSTLBBauKatalog = Mid(sSTLBBauKatalog, 1, InStr(sSTLBBauKatalog, "/2") - 4).Trim
        End If
        getKatalogOhneDatum = sSTLBBauKatalog
    End Function
    ''' <summary>
    ''' For a "DBD|" value, returns the non-empty second Chr(158) segment if there is one. Otherwise
    ''' it takes text after the prefix: InStr("/2") characters starting at position 5 when "/2"
    ''' occurs, or else the first space-delimited token. Any other prefix yields "STLB-Bau".
    ''' </summary>
    Private Function GetKatalogFromStammkennungBaseLV(sStammkennung As String) As String
        Dim strRückgabe As String
        Dim sKat As String
        If (sStammkennung.Substring(0, 4) = "DBD|") Then
            If (sStammkennung.Contains(Chr(158))) Then
                sKat = sStammkennung.Split(Chr(158))(1)
                If (sKat <> "") Then
                    Return sKat
                End If
            End If
            If Not InStr(sStammkennung, "/2") = 0 Then
                sKat = Trim(Mid(sStammkennung, 5, InStr(sStammkennung, "/2")))
            Else
                Dim tmpPos As Integer = 0
                sKat = FunktionenNET.UParseString(tmpPos, Mid(sStammkennung, 5), " ")
            End If
        Else
            sKat = "STLB-Bau"

        End If
        strRückgabe = sKat
        Return strRückgabe
    End Function

    ''' <summary>
    ''' Returns seven characters starting two before "/2". Example: "DBD|Kat 05/2021" has "/2" at
    ''' 11, giving "05/2021". It returns "" when "/2" is missing or the text is too short.
    ''' </summary>
    Private Function getMonYearFromStammkennungBaseLV(sStammkennung As String) As String
        Dim sSTLBkat As String = ""
        Dim lPos As Integer = 0
        lPos = InStr(sStammkennung, "/2")
        If ((lPos > 0) AndAlso (lPos - 2) >= 0) AndAlso (sStammkennung.Length >= (lPos + 4)) Then
            sSTLBkat = Mid(sStammkennung, lPos - 2, 7)
        Else
            sSTLBkat = ""
        End If
        Return sSTLBkat
    End Function
    ''' <summary>
    ''' Asks how quantities are transferred using four "#"-separated buttons. Defaults to 4, treated
    ''' as cancel by TakeAVAPositionen, if the COM dialog throws.
    ''' </summary>
    Private Function mitMengeAndAufmassOrKeineMengenOrCancel() As Integer
        Dim lRet As Integer = 4
        Dim bpmisc As bp_Runtime.bp_Misc = Nothing
        Try
            bpmisc = New bp_Runtime.bp_Misc
            lRet = bpmisc.Message(
                           Trt("Mengen übernehmen?") &
                           "#" & Trt("Menge") &
                           "#" & Trt("Menge mit Berechnung") &
                           "#" & Trt("Keine Menge") &
                           "#" & Trt("Abbruch"),
                           Trt("Mengenübernahme"),
                           VBA.VbMsgBoxStyle.vbQuestion, "", False)
        Catch ex As Exception
            Debug.Print(ex.Message)
        Finally
            If (Not IsNothing(bpmisc)) Then
                If Marshal.IsComObject(bpmisc) Then Marshal.ReleaseComObject(bpmisc)
            End If
            bpmisc = Nothing
        End Try
        Return lRet
    End Function

    ''' <summary>
    ''' General bp_Misc question wrapper. Buttons 3 and 4 are appended only when non-empty. sChk and
    ''' the ByRef bChecked are passed to the dialog with the message. Returns 4 if the call throws.
    ''' </summary>
    Private Function clsMisc_Message(sMsg As String, sButton1 As String,
                                 sButton2 As String, sButton3 As String,
                                 sButton4 As String, sCaption As String,
            Optional sChk As String = "", Optional ByRef bChecked As Boolean = False) As Integer
        clsMisc_Message = 4
        Dim bpmisc As bp_Runtime.bp_Misc = Nothing
        Try
            bpmisc = New bp_Runtime.bp_Misc
            Dim Buttons As String = "#" & sButton1
            Buttons = Buttons & "#" & sButton2
            If (Not sButton3 = "") Then
                Buttons = Buttons & "#" & sButton3
            End If
            If (Not sButton4 = "") Then
                Buttons = Buttons & "#" & sButton4
            End If
            clsMisc_Message = bpmisc.Message(sMsg & Buttons, sCaption, VBA.VbMsgBoxStyle.vbQuestion, sChk, bChecked)
        Catch ex As Exception
            Debug.Print(ex.Message)
        Finally
            If (Not IsNothing(bpmisc)) Then
                If Marshal.IsComObject(bpmisc) Then Marshal.ReleaseComObject(bpmisc)
            End If
            bpmisc = Nothing
        End Try
        Return clsMisc_Message
    End Function

#End Region
End Class
