' Takes construction data positions from an external source, supplied as one text string, and
' inserts them into the current cost estimate tree. It also relays events from the quantity
' component `clsMassen` into the detail grid and the data objects, exposes view and column state
' read from the project tree and from grid column keys, and sets up the form. The import parses
' the string with a parser object that may be COM, inserts each usable entry into
' `KoProjektAktuell.KoBKBNetAktuell`, then refills `C1FlexGridClassicDetail` and marks the new
' rows. Quantity saves write back to both the grid row and the detail object, then recalculate.
' The parser is released on every exit path.
#Region "Imports"

Imports OleDbStandIn
Imports BpGlobalFunc.clsGlobalContext_Data_Access
Imports Qualevia.AldeTra.Kostenplanung.CKostenBerechnung
Imports Qualevia.AldeTra.Kostenplanung.ModKostenblatt
Imports Qualevia.AldeTra.Kostenplanung.ModKoFunc
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Qualevia.AldeTra.Kostenplanung.ModGlobal
Imports Qualevia.AldeTra.Kostenplanung.cTranslate
Imports Qualevia.AldeTra.Kostenplanung.ModAllgTranNet
Imports Qualevia.AldeTra.Kostenplanung.ModMain
Imports Qualevia.AldeTra.Kostenplanung.CKoBKBNetDetails
Imports Qualevia.AldeTra.Kostenplanung.ModDebug
Imports bpDBDElemente.modGlobalFunc
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.Persistence.Classic
Imports BpWpfCoreCBezTz
Imports BpWpfCoreCBezTz.ModGlobal
Imports Qualevia.AldeTra.Kostenplanung.cProjektData
Imports Qualevia.AldeTra.Kostenplanung.CProjekteDATASource

#End Region

Public Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Membervariables"

#End Region

#Region "Form some things which are used in several places"
	''' <summary>
	''' Runs on the UI thread: a call from another thread is passed to `Invoke` with `parData` as
	''' its only argument, and `Invoke` waits until the UI thread has finished. On that path the
	''' local parser stays Nothing, so the final release does nothing. An empty `parData` does
	''' nothing. Work is done only in the Kostenschaetzung view and only when a current detail is
	''' selected.
	''' </summary>
	Private Sub AddSiradosBaudatenPositionen(ByVal parData As String)
        Dim clsBaudaten As bp_GetBaudaten.clsGetBaudaten
        Dim ff As int32
        Dim anzahl As int32
        Dim KoKoBKBNet As CKoBKBNet
        Dim sirAdosIncomplete As Boolean
        Dim bBruttoFlag As Boolean
        Dim mwstsatz As Double
        Dim PreisSpalte As Int16
        Dim PreisSpalte_KalkPreis As Boolean
        Dim ParentBKBNetDetail As cKoBKBNetDetail
        Dim clsBaudatenCollection As Collection
        Dim bUebernahme As Boolean
        Dim newKoBKBNetDetail As CKoBKBNetDetail
        Dim ParentNode As TreeNode
        Dim sFehlertext As String


        ' Argument array for `Invoke`, holding only `parData`.
        Dim objects(0) As Object


        If parData = "" Then
            Exit Sub
        End If

        clsBaudaten = Nothing
        ff = 0
        anzahl = 0

        If Me.InvokeRequired Then

            objects(0) = parData
            Me.Invoke(New AddSiradosBaudatenPositionens(AddressOf AddSiradosBaudatenPositionen), objects)
        Else


            If bIsKostenschaetzungView AndAlso Not (KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing) Then
                sirAdosIncomplete = False

                KoKoBKBNet = KoProjektAktuell.KoBKBNetAktuell

                bBruttoFlag = KoKoBKBNet.BruttoFlag
                mwstsatz = KoKoBKBNet.MWStLosBauFre
                ' A zero VAT rate on the BKBNet falls back to the project's rate.
                If mwstsatz = 0 Then mwstsatz = GetMWSTSatz(KoProjektAktuell.ProNr)


                ParentBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell

                ' `sirAdosIncomplete` becomes True, meaning the import may proceed, when the
                ' target has no children, or has children of Kennung DINNR, FRENR or ELENR. A
                ' target whose children are all of other kinds gets the "no position can be
                ' created here" message.
                If Not KoKoBKBNet.bHasChildren(ParentBKBNetDetail) Then
                    sirAdosIncomplete = True
                Else

                    If KoKoBKBNet.bHasChildrenOfKennung(ParentBKBNetDetail, "DINNR") _
                        Or
                        KoKoBKBNet.bHasChildrenOfKennung(ParentBKBNetDetail, "FRENR") _
                        Or
                        KoKoBKBNet.bHasChildrenOfKennung(ParentBKBNetDetail, "ELENR") Then
                        sirAdosIncomplete = True
                    End If
                End If

                If sirAdosIncomplete Then

                    ' If parsing throws, the error box is shown and the flag is cleared, so the
                    ' user then also sees the "cannot create" message from the Else branch. A
                    ' parse that returns False leaves `anzahl` at 0, which leads to the same
                    ' message.
                    Try
                        clsBaudaten = New bp_GetBaudaten.clsGetBaudatenClass

                        sFehlertext = Nothing
                        If clsBaudaten.GetBaudatenFromString(parData, sFehlertext) Then
                            anzahl = clsBaudaten.colSirBaudaten.Count
                        End If
                    Catch
                        MsgBox(Trt("Fehler bei der Übernahme von SirAdos-Position(en)"), MsgBoxStyle.Critical, Trt("Fehler"))
                        sirAdosIncomplete = False
                    End Try

                    If anzahl = 0 Then
                        sirAdosIncomplete = False
                    End If
                End If

                If sirAdosIncomplete Then

                    ' The price column and the calculation-price preference come from the INI,
                    ' read once per import.
                    PreisSpalte = getPreisSpalteFromINI()
                    PreisSpalte_KalkPreis = getKalkPreisWantedFromINI()

                    ParentBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell

                    'Collection der sir'Adosbaudaten erstellen
                    clsBaudatenCollection = New Collection

                    ' `bUebernahme` limits the LB question to at most one confirmed mismatch per
                    ' import. After the user confirms, later entries are no longer checked.
                    bUebernahme = True
                    ' Each new position is the place of the next, so the positions keep their order.
                    Dim AnkerBKBNetDetail As cKoBKBNetDetail = ParentBKBNetDetail

                    Try
                    ' Entries without a Dimension are skipped and not counted in `ff`. That makes
                    ' `ff` smaller than `anzahl` and triggers the summary message at the end.
                    For Each sirAdos As bp_GetBaudaten.clsGetBaudaten In clsBaudaten.colSirBaudaten

                        If sirAdos.Dimension = "" Then
                            Continue For
                        End If

                        Dim LVNr As String
                        LVNr = sirAdos.LBNr

                        ' Asked only when the BKBNet is arranged by LB, the target is a DINNR
                        ' node, and the entry's LBNr differs from that node's number.
                        If (KoKoBKBNet.NachLBoderDIN.StartsWith("LB")) And bUebernahme Then

                            If ParentBKBNetDetail.Kennung = "DINNR" Then
                                If ParentBKBNetDetail.Nr <> LVNr Then

                                    'Positionen aus 'andere' LVNr
                                    Dim IsTimerEnabled As Boolean
                                    ' The cursor animation is paused while the modal boxes are
                                    ' open and restarted only if it was running before.
                                    IsTimerEnabled = timerCursorAnimation.Enabled
                                    If IsTimerEnabled Then
                                        EndCursorAnimation()
                                    End If
                                    If MsgBox(Trt("Wollen Sie die Positionen aus LB: '") & LVNr & Trt("' unter dem LB: '") & ParentBKBNetDetail.Nr & " " _
                                     & ParentBKBNetDetail.Bezeichnung & Trt("' einfügen?") _
                                  , MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("Stammtextpositionsübernahme")) = MsgBoxResult.No Then
                                        If IsTimerEnabled Then
                                            StartCursorAnimation(False)
                                        End If
                                        If Marshal.IsComObject(clsBaudaten) Then Marshal.ReleaseComObject(clsBaudaten)
                                        ' Answering No leaves at once after releasing the parser.
                                        ' The grid refresh below is not reached.
                                        Exit Sub
                                    End If
                                    'originaLBNr?
                                    If MsgBox(Trt("Original LBNr beibehalten?"), _
                                              MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("Stammtextpositionsübernahme")) <> MsgBoxResult.Yes Then
                                        ' This replaces only the current entry's number. `LVNr` is
                                        ' read fresh from `LBNr` on each pass, and with
                                        ' `bUebernahme` now False, later entries keep their own
                                        ' LBNr.
                                        LVNr = ParentBKBNetDetail.Nr
                                    End If

                                    If IsTimerEnabled Then
                                        StartCursorAnimation(False)
                                    End If
                                    bUebernahme = False
                                End If

                            End If
                        End If


                        'Bestimmung des Preises, der übernommen werden soll
                        Dim uebernahmePreis As Decimal
                        ' `PreisSpalte` 2 takes the middle price, 3 the upper price, and any other
                        ' value the lower price. A non-zero calculation price then overrides this
                        ' when the INI asks for it.
                        Select Case PreisSpalte
                            Case 2
                                uebernahmePreis = sirAdos.Mittelpreis
                            Case 3
                                uebernahmePreis = sirAdos.BisPreis
                            Case Else
                                uebernahmePreis = sirAdos.VonPreis
                        End Select
                        If sirAdos.Kalkulationspreis <> 0 And PreisSpalte_KalkPreis Then
                            uebernahmePreis = sirAdos.Kalkulationspreis
                        End If

                        'MWST hinzufügen
                        If bBruttoFlag Then
                            ' Gross mode adds VAT to the price, for example 100 with a rate of 19
                            ' gives 100 + 100 / 100 * 19 = 119.
                            uebernahmePreis = uebernahmePreis + uebernahmePreis / 100 * mwstsatz
                        End If

                        'Bestimmung der ParentID
                        Dim ParentID As Integer
                        Dim ID As Integer, newlID As Integer


                        'Suchen des Parents
                        If AnkerBKBNetDetail.DetailIsPOSITION Or AnkerBKBNetDetail.DetailIsUEBERSCHRIFT Or AnkerBKBNetDetail.DetailIsROOTELEMENT Then

                            ParentID = AnkerBKBNetDetail.KoBKBNetParent.GetParent(AnkerBKBNetDetail).ID
                            ID = AnkerBKBNetDetail.ID
                            'suchen eines nach AnkerBKBNetDetail befindlichen Nachbarn
                            Dim insertBefore As CKoBKBNetDetail
                            insertBefore = AnkerBKBNetDetail.KoBKBNetParent.GetNachbarNext(AnkerBKBNetDetail)
                            If Not insertBefore Is Nothing Then
                                newlID = insertBefore.ID
                            Else
                                newlID = 0
                            End If
                        Else
                            ParentID = AnkerBKBNetDetail.ID
                            ID = 0
                            Dim insertBefore As CKoBKBNetDetail
                            insertBefore = AnkerBKBNetDetail.KoBKBNetParent.GetFirstChild(AnkerBKBNetDetail)
                            If Not insertBefore Is Nothing Then
                                newlID = insertBefore.ID
                            Else
                                newlID = 0
                            End If
                        End If

                        Dim texteQueue As Collection
                        Dim tq As cTextQuelleSIRADOS

                        texteQueue = New Collection

                        ' Each position gets a queue with one text source keyed by its position
                        ' number. The queue was just created, so `sTexteDefZv` is always "sirAdos
                        ' " plus that number.
                        tq = New cTextQuelleSIRADOS(sirAdos.PositionsNummer)
                        texteQueue.Add(tq)

                        Dim sTexteDefZv As String
                        sTexteDefZv = ""

                        If Not texteQueue Is Nothing Then
                            sTexteDefZv = "sirAdos " & sirAdos.PositionsNummer
                        End If


                        Dim sKonstArt As String
                        sKonstArt = ""

                        Dim dblAufmassfaktor As Double
                        dblAufmassfaktor = 1

                        'einfügen 
                        newKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.insPosition(ParentID, ID, newlID _
                                                                            , sirAdos.PositionsNummer, sirAdos.Kurztext, ModBpIniNET.TextStringToByteArray(sirAdos.Langtext) _
                                                                            , LVNr, sTexteDefZv, "", "" _
                                                                            , sirAdos.DIN276, sirAdos.DIN276_18, "", sKonstArt _
                                                                            , uebernahmePreis _
                                                                            , sirAdos.Dimension, 0, "" _
                                                                            , texteQueue, dblAufmassfaktor, 1)


                        ' A Nothing result neither advances the anchor nor counts. The next entry
                        ' is placed after the last successful one.
                        If Not newKoBKBNetDetail Is Nothing Then
                            clsBaudatenCollection.Add(newKoBKBNetDetail)
                            AnkerBKBNetDetail = newKoBKBNetDetail
                            ff = ff + 1
                        End If


                    Next sirAdos

                    ' The grid is refilled for the tree parent of the last inserted detail, found
                    ' in the node cache under "D" & ID. The highlight of the current row is
                    ' cleared first, and afterwards every new detail is marked with the new-detail
                    ' icon.
                    If ff > 0 Then
                    newKoBKBNetDetail = CType(clsBaudatenCollection(clsBaudatenCollection.Count), CKoBKBNetDetail)
                    ParentNode = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache.Item("D" & newKoBKBNetDetail.ID), TreeNode).Parent


                    If C1FlexGridClassicDetail.Row > 0 Then
                        zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                    End If
                    fillFlexNeu(ParentNode, newKoBKBNetDetail, False)



                    markDeMarkFixedColForDetailsInGrid(C1FlexGridClassicDetail, clsBaudatenCollection, My.Resources.flex_newdetail, False)
                    End If

                    ' For example, 5 parsed entries of which 2 have no Dimension give 3 inserted,
                    ' and the message reports 3 positions and says preliminary remarks were not
                    ' taken over.
                    If ff < anzahl Then

                        MsgBox(Trt("Übernahme") & " " & ff.ToString & " " & Trt("Positionen") & "!" & vbNewLine & _
                                 Trt("Vorbemerkungen") & " " & Trt("werden nicht übernommen") & "!", _
                                0 + vbInformation + vbSystemModal, _
                                "'" & Trt("Position") & "'" & Trt("einfügen"))

                    End If
                    Catch
                        ' Any exception during insertion releases the parser and is rethrown to
                        ' the caller.
                        If Marshal.IsComObject(clsBaudaten) Then Marshal.ReleaseComObject(clsBaudaten)
                        Throw
                    End Try
                Else
                    Dim IsTimerEnabled As Boolean
                    IsTimerEnabled = timerCursorAnimation.Enabled
                    If IsTimerEnabled Then
                        EndCursorAnimation()
                    End If
                    MsgBox(Trt("Hier kann keine 'Position' erstellt werden!"), 0 + vbInformation + vbSystemModal, "'" & Trt("Position") & "'" & Trt("einfügen"))
                    If IsTimerEnabled Then
                        StartCursorAnimation(False)
                    End If

                    If Not clsBaudaten Is Nothing Then
                        If Marshal.IsComObject(clsBaudaten) Then Marshal.ReleaseComObject(clsBaudaten)
                    End If
                    ' The "cannot create" path releases the parser itself and returns here, before
                    ' the common release at the end.
                    Exit Sub
                End If
            End If
        End If

        ' Releases the local parser variable, not any member of the same name.
        ' `BaudatenSirAdosdDestroy` handles the member.
        If Not clsBaudaten Is Nothing Then
            If Marshal.IsComObject(clsBaudaten) Then Marshal.ReleaseComObject(clsBaudaten)
        End If
        clsBaudaten = Nothing
    End Sub



    Private Sub popmnuPositionStammtexteEinfuegen_Click(sender As Object, e As EventArgs) Handles popmnuPositionStammtexteEinfuegen.Click
        StammtexteCreate()

        clsStammtexte.bShowLb(False)

    End Sub


    ''' <summary>
    ''' Hands the change-position request to a new thread, so the handler returns at once. The ByRef
    ''' arguments are copied into a 1-based Collection in the order that `MassenChangePos2` reads
    ''' them, so changes to them never reach the raiser of the event.
    ''' </summary>
    Private Sub clsMassen_MassenChangePos(ByRef lId As Integer, ByRef sPosNr As String, ByRef bVorwaerts As Boolean, ByRef bRueckwaerts As Boolean) Handles clsMassen.MassenChangePos
        Dim t As Thread

        t = New Thread(AddressOf MassenChangePos2)
        Dim co As Collection
        co = New Collection
        co.Add(lId)
        co.Add(sPosNr)
        co.Add(bVorwaerts)
        co.Add(bRueckwaerts)

        t.Start(co)


    End Sub

    ''' <summary>
    ''' Runs on the worker thread and unpacks items 1 to 4 in the order they were added.
    ''' </summary>
    Private Sub MassenChangePos2(ByVal obj As Object)
        Dim co As Collection
        co = CType(obj, Collection)
        Dim lId As Integer = CInt(co(1))
        Dim sPosNr As String = CStr(co(2))
        Dim bVorwaerts As Boolean = CBool(co(3))
        Dim bRueckwaerts As Boolean = CBool(co(4))
        MassenChangePos(lId, sPosNr, bVorwaerts, bRueckwaerts)
    End Sub

    Private Sub clsMassen_MassenClosed() Handles clsMassen.MassenClosed
        bMassenClosed = True

    End Sub

    ''' <summary>
    ''' The window handle argument is not used; `SetFocus` runs on a new thread.
    ''' </summary>
    Private Sub clsMassen_MassenFocusBack(ByRef lHWND_MassenFenster As Integer) Handles clsMassen.MassenFocusBack

        Dim t As Thread

        t = New Thread(AddressOf SetFocus)
        t.Start()

    End Sub


    ''' <summary>
    ''' Finds the grid row under the key "D" &amp; `lIdVon`, then uses that row's RowData as the key
    ''' into `KoBKBNetDetailCol`. Any failure is swallowed, and a message appears only at design
    ''' time.
    ''' </summary>
    Private Sub clsMassen_MassenSaved(ByRef dMassenSumme As Double, ByRef bMitMassen As Boolean) Handles clsMassen.MassenSaved
        Try
            With C1FlexGridClassicDetail

                Dim i As Integer
                i = clsMassen.lIdVon
                Dim iRow As Integer
                iRow = .FindRow("D" & i)

                Dim bkbnetDetailKey As String
                bkbnetDetailKey = CStr(.RowData(iRow))

                Dim KoBKBNetDetail As cKoBKBNetDetail
                KoBKBNetDetail = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(bkbnetDetailKey), cKoBKBNetDetail)


                .TextMatrix(iRow, .ColIndex("MENGEKZ")) = bMitMassen.ToString
                ' Format "#,###,###,##0.000" always shows three decimals with group separators, so
                ' 1234.5 shows as "1,234.500" or "1.234,500" depending on the current culture.
                .TextMatrix(iRow, .ColIndex("MENGE")) = dMassenSumme.ToString("#,###,###,##0.000")

                'und in KoBKBNetDetail
                KoBKBNetDetail.MengeKZ = bMitMassen
                KoBKBNetDetail.Menge = dMassenSumme


                Dim bEPChanged As Boolean
                bEPChanged = False

                ' With a non-zero EP, EPZuschlag = EP * EPFaktor and GPSchaetz = Menge *
                ' EPZuschlag. For example, EP 50, factor 1.1 and Menge 1234.5 give 55 and 67897.5.
                ' With EP 0 these stay as they are, and the full grid refresh is skipped.
                If KoBKBNetDetail.EP <> 0 Then
                    bEPChanged = True
                    KoBKBNetDetail.EPZuschlag = KoBKBNetDetail.EP * KoBKBNetDetail.EPFaktor
                    KoBKBNetDetail.GPSchaetz = KoBKBNetDetail.Menge * KoBKBNetDetail.EPZuschlag
                End If


                ' Marked as changed and as not calculated before saving, so that `NewCalc`
                ' starting from GPSCHAETZ works out the dependent totals.
                KoBKBNetDetail.WertChanged = True


                KoBKBNetDetail.GPSchaetzErrechnet = False
                KoBKBNetDetail.Speichern()
                KoProjektAktuell.KoBKBNetAktuell.NewCalc(KoBKBNetDetail, "GPSCHAETZ", Nothing, False)

                If bEPChanged Then
                    RefreshFlex(True)
                End If

                ' When the construction was changed, every detail shown in the grid is updated.
                ' `DoMassenAktualisieren` ends with its own `RefreshFlex`.
                If clsMassen.bKonstChanged Then
                    DoMassenAktualisieren()
                End If

            End With
        Catch ex As Exception
            If IsDesignNET() Then
                MsgBox("clsMassen_MassenSaved Exception: " & ex.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Releases the member parser object if it is a COM object and clears the reference. Calling it
    ''' a second time does nothing.
    ''' </summary>
    Private Sub BaudatenSirAdosdDestroy()
        If Not clsBaudaten Is Nothing Then
            If Marshal.IsComObject(clsBaudaten) Then Marshal.ReleaseComObject(clsBaudaten)
            clsBaudaten = Nothing
        End If
    End Sub
#End Region


    Private Sub changeMengenFaktorOfBKBNetDetailsOfSchaetzung(ByVal parBKBNetID As Integer, ByVal parListOfBKBNetDetailIDsSepByComma As String, ByVal parNewFactor As Double)

    End Sub


#Region "Neue Konstaufmass-Version"
    ''' <summary>
    ''' Unsaved quantity changes are saved with `Save(True)` before the component is hidden. Does
    ''' nothing when `clsMassen` is Nothing.
    ''' </summary>
    Private Sub MassenHide()
        If Not clsMassen Is Nothing Then
            If clsMassen.bMasChanged Then
                clsMassen.Save(True)
            End If
            clsMassen.bHide()
        End If
    End Sub

    ''' <summary>
    ''' Maps each grid row key to its row index, then calls `MassenAktualisieren` only for details
    ''' that have a grid row. `Hashtable.Add` throws on a repeated key, so row keys must be unique.
    ''' </summary>
    Private Sub DoMassenAktualisieren()


        'Hashtable für alle Positionen, durch hashtable prüfen ob klappt

        Dim htZeilen As Hashtable
        htZeilen = New Hashtable


        With C1FlexGridClassicDetail

        'Optimierung, finden und eintragen der Zeilen in liste:

            Dim iRow As Integer

            For iRow = .FixedRows To .Rows - 1
                If Not .RowData(iRow) Is Nothing Then
                    If Not .RowData(iRow).ToString = "" Then
                        htZeilen.Add(.RowData(iRow).ToString, iRow)
                    End If
                End If
            Next
        End With

        For Each node As DictionaryEntry In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol

            ' A detail with no grid row looks up Nothing, which `CInt` turns into 0, so it is
            ' skipped.
            If CInt(htZeilen.Item(node.Key)) < 1 Then
                Continue For
            End If

            CType(node.Value, cKoBKBNetDetail).MassenAktualisieren()

        Next
            RefreshFlex(True)
    End Sub

#End Region


    ''' <summary>
    ''' Index 0 means no filter. Any other index, including -1 for no selection, counts as filtered.
    ''' </summary>
    Private ReadOnly Property bProFilterIsOn As Boolean
        Get
            If cmbProFilter.SelectedIndex = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' True as soon as any non-fixed column key starts with "$GPSCHAETZVGL".
    ''' </summary>
    Private ReadOnly Property bVergleichsprojekteSindEingeblendet As Boolean
        Get
            Dim colIndexOfOneVergleichspreisColumn As Integer
            bVergleichsprojekteSindEingeblendet = False
            With C1FlexGridClassicDetail
                For colIndexOfOneVergleichspreisColumn = .FixedCols To .Cols - 1
                    If .ColKey(colIndexOfOneVergleichspreisColumn).StartsWith("$GPSCHAETZVGL") Then
                        bVergleichsprojekteSindEingeblendet = True
                        Exit For
                    End If
                Next

            End With
        End Get
    End Property

    ''' <summary>
    ''' Builds a new 1-based Collection on each access, holding the indexes of the columns whose key
    ''' starts with "$EPPROKENNWERT_AKTUELLE", in ascending order.
    ''' </summary>
    Private ReadOnly Property iColEPPROKENNWERT As Collection
        Get
            iColEPPROKENNWERT = New Collection
            Dim colIndexOfProKennwertcolumn As Integer

            With C1FlexGridClassicDetail

                For colIndexOfProKennwertcolumn = .FixedCols To .Cols - 1


                    If .ColKey(colIndexOfProKennwertcolumn).StartsWith("$EPPROKENNWERT_AKTUELLE") Then
                        iColEPPROKENNWERT.Add(colIndexOfProKennwertcolumn)

                    End If
                Next colIndexOfProKennwertcolumn
            End With
        End Get
    End Property

    ''' <summary>
    ''' The view is taken from the first letter of the selected node's Name: "P" for project, "K"
    ''' for cost estimate, "X" for summary. With no node selected, only this property returns True.
    ''' </summary>
    Private ReadOnly Property bIsProjektView As Boolean
        Get
            If tvProjekte.SelectedNode IsNot Nothing Then

                Select Case tvProjekte.SelectedNode.Name.Substring(0, 1)
                    Case "P"
                        Return True
                End Select
                Return False

            Else
                Return True
            End If
        End Get
    End Property


    Private ReadOnly Property bIsKostenschaetzungView As Boolean
        Get

            If tvProjekte.SelectedNode IsNot Nothing Then

                Select Case tvProjekte.SelectedNode.Name.Substring(0, 1)


                    Case "K"
                        Return True

                End Select

                Return False

            Else
                Return False
            End If
        End Get
    End Property

    Private ReadOnly Property bIsZusammenfassungView As Boolean
        Get


            If tvProjekte.SelectedNode IsNot Nothing Then

                Select Case tvProjekte.SelectedNode.Name.Substring(0, 1)


                    Case "X"
                        Return True

                End Select

                Return False

            Else
                Return False
            End If
        End Get
    End Property

#Region "FormStuff"

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        PanelPro.Dock = DockStyle.Fill
        TabControlTrees.Dock = DockStyle.Fill
        tvHierarchie.Dock = DockStyle.Fill
        PanelKo.Dock = DockStyle.Fill


        Axbp_Projekt1.Dock = DockStyle.Fill


        C1FlexGridClassicDetail.Dock = DockStyle.Fill
        C1FlexGridClassicNachDINNR.Dock = DockStyle.Fill

        PanelKoVgl.Dock = DockStyle.Fill
        C1FlexGridClassicVgl.Dock = DockStyle.Fill
        ' Docking follows the z-order from the back: the caption labels go behind their grids, so
        ' they take the top edge first and the grids fill the space below them, not beneath them.
        lblUeberschriftGridDetail.SendToBack()
        lblUeberschriftGridNachDINNR.SendToBack()
        lblUeberschriftGridVgl.SendToBack()


        ' Runs after the docking layout: animated cursors, menu and image lists first, then the
        ' project tree and the three grids. The first root node is selected last if nothing is
        ' selected, and setting `SelectedNode` raises the tree's selection events.
        fill_animatedCursors()
        'alleblattarten bereitstellen: 

        fill_MainMenu(mnuKostenschaetzungEigene)
        fill_imlTvProjekte(0)
        fill_imlTvHierarchie()

        fill_tvProjekte("")
        fill_imlFlex()

        init_Flex()

        init_FlexNachDINNR()

        init_FlexVgl(C1FlexGridClassicVgl)

        If tvProjekte.Nodes.Count > 0 Then
            If tvProjekte.SelectedNode Is Nothing Then
                tvProjekte.SelectedNode = tvProjekte.Nodes.Item(0)
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' The sort list is read only when the customer number equals 3595, with "1,7,33,6,3" as the
    ''' default entry.
    ''' </summary>
    Private Sub fill_AxctListBar1(parKundennummer As Long)


        Dim sSortValue As String
        sSortValue = ""


        If parKundennummer = 3595 Then

            'sort vorhandenen Eintrag
            sSortValue = ModBpIniNET.Bechwin_Eintrag("Startmenü\AppList", "SortAppID", "1,7,33,6,3")
            If sSortValue <> "" Then
                Dim sortArray() As String
                sortArray = sSortValue.Split(","c)
                ' Adding a leading and a trailing comma lets ",n," match whole IDs only. For
                ' example, "1,7,33" becomes ",1,7,33,", which contains ",3," nowhere even though
                ' it contains 33.
                If Not sSortValue.StartsWith(",") Then
                    sSortValue = "," & sSortValue
                End If
                If Not sSortValue.EndsWith(",") Then
                    sSortValue += ","
                End If
            End If
        End If

        Dim bIsElementeOnly As Boolean
        bIsElementeOnly = GlobalIsElementeOnly

        Dim bIsKostenplanungOnly As Boolean
        bIsKostenplanungOnly = GlobalIsKostenplanungOnly

        If parKundennummer = 3595 Then
            Dim sTest As String
            sTest = ""

            sTest = "," & 1 & ","
            If sSortValue.Contains(sTest) Then

            End If

            sTest = "," & 7 & ","
            If sSortValue.Contains(sTest) Then

            End If

            sTest = "," & 5 & ","
            If sSortValue.Contains(sTest) Then

            End If


            sTest = "," & 4 & ","
            If sSortValue.Contains(sTest) Then

            End If

            sTest = "," & 3 & ","
            If sSortValue.Contains(sTest) Then

            End If

            sTest = "," & 6 & ","
            If sSortValue.Contains(sTest) Then

            End If

            sTest = "," & 8 & ","
            If sSortValue.Contains(sTest) Then

            End If


        End If

        Dim bIsKostenplanungOnlyTemp As Boolean
        bIsKostenplanungOnlyTemp = GlobalIsKostenplanungOnly

        Dim bHatEigeneKGs As Boolean
        bHatEigeneKGs = HatEigeneKGs()

        Dim bHatKGtAllg As Boolean
        ' True unless the global Kostenplanung-only flag is set.
        bHatKGtAllg = CType(IIf(GlobalIsKostenplanungOnly, False, True), Boolean)

        If IsLicensed(3, False, True) Then


        End If

        Dim bIsElementeOnly3 As Boolean
        bIsElementeOnly3 = GlobalIsElementeOnly

    End Sub

End Class
