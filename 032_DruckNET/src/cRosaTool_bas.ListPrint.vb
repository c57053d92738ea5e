' Builds a print job made of one C1PrintDocument per entry in m_ResDruckbeschr and keeps
' mdoc.Items and the PartialDocumentInfo list PartialDocuments in step. A full print first counts
' the records of every list except INHALT-DRUCK to size the progress steps, then renders and
' appends each list. A partial print renders only the list and record range described by a
' PartialDocumentInfo and swaps it into mdoc at the same position. If that part's page count
' changes, the helper subs shift the later start pages, the RTF size info and the INHALT-DRUCK
' cache by the difference, and set InhaltPartialCacheUpdated so that a later INHALT-DRUCK entry in
' the same loop is rendered again. The Find helpers locate partial documents by record id or by
' list id and print number.
Imports BEC = Qualevia.Allgemein.DB

Partial Public Class cRosaTool_bas
    'Hilfsklasse zum Drcuken von Teillisten

    ' ------------------------------------------------------------------
    ' Holt RES-Formular der zu druckenden Listenart
    ' Setzt die Kopfzeile, die Listenzeilen und die Fusszeile
    ' Erzeugt SQL-Statement zur entsprechenden Tabelle
    ' Setzt Von/Bis Seite für das Drucken wenn Option Tatsächliche Seite
    '       bzw. neue Seitennummer versetzt bei manueller Korrektur
    ' Druckt die Liste darauf
    ' ==================================================================

    ' Ergebnisretäte von List_HoleListe()
    '-------------------------------------


    ' Ob vorhandenes oder neue Listen im Druck genutzt werden
    '---------------------------------------------------------

    ' Start-Seitennummer
    '-------------------

    ' Listenart bzw. Sortierung
    '--------------------------

    ' Flags
    '------

    ' SQL-Statement
    '--------------

    ' Spezielle Parameter
    '--------------------


    Public Function List_Print(ByVal sCommandline As String, Optional ByVal PartialPrint As Boolean = False, Optional ByVal Di As PartialDocumentInfo = Nothing) As Boolean

        Dim nListenIndex As Short
        Dim bInhaltKopiert As Boolean = False

        ' PartialNumber is incremented once for each rendered list, so a full print numbers its
        ' documents from 1 upward.
        PartialNumber = 0

        ' Flags
        '------
        bDeckblattPrint = False
        bZusPrint = False
        ' Each rendered list increments both counters before drawing, so in a full print the first
        ' list runs with AktSeite 1 and sSeitenNr "2".
        AktSeite = 0
        sSeitenNr = "1"

        nListenIndex = 0
        RtfObjectsOnPage = 0
        currentPercentage = 0

        If PartialPrint Then
            ' This returns the StartRecord of the first stored part for this list and print
            ' number, or -1 if there is none. Setting lAktDatensatz one lower makes
            ' PartialDocument.StartRecord, which is lAktDatensatz + 1, reproduce that value.
            Dim nStartRec As Integer = FindPartialDocumentFirstRecordIndex(Di.ListId, Di.ListDruckNr) 'Bestimmen des Startdatensatzes und der Startseite für den akt anzudruckenden Teil
            lAktDatensatz = nStartRec - 1
            ' One lower because the loop adds one before rendering. For example, StartPage 5 gives
            ' 4 here and 5 again inside the loop.
            AktSeite = Di.StartPage - 1

            ' A later part of a list that begins with a break moves back one more page.
            If Not Di.IsFirstDocumentInList And Di.StartsWithBreak Then AktSeite -= 1 'Pageoffset aktualisieren

            ' DocNumber minus one is stored because the loop increments PartialNumber, which
            ' restores the part's own DocNumber. If no stored range contains Di.StartRecord,
            ' FindPartialDocument returns Nothing.
            PartialNumber = FindPartialDocument(Di.StartRecord).DocNumber - 1
            ' Keeps sSeitenNr equal to AktSeite so that both counters still match after the loop
            ' increments them.
            sSeitenNr = AktSeite.ToString
            PartialFirstNewDoc = True
        End If
        InhaltPartialCacheUpdated = False
        ' The handler is detached again after NE3. The loop reads bAbbruch after each list to stop
        ' early.
        AddHandler bp_M.AllgMeter.Abbruch, AddressOf AbbruchHandler
        IsPartialPrint = PartialPrint

        Dim lMaxAnzRecs As Integer

        Try
            If Not IsPartialPrint Then
                Dim StopWatch As New Stopwatch

                For Each ResDruck As Hashtable In m_ResDruckbeschr
                    ' INHALT-DRUCK is left out of the count because its rows are taken from the
                    ' contents data rather than from its SQL.
                    If ResDruck.Item("ListTyp".ToUpper) <> "INHALT-DRUCK" Then
                        pSQL = ResDruck.Item("SQLString".ToUpper)
                        ' Each list's SQL is wrapped in a count query, so only the number of rows
                        ' is fetched. RECCOUNT is then added to the total.
                        pSQL = "Select Count(*) as RecCount From (" & pSQL & ")"
                        m_PDS = BEC.BPDBEngine.SetUpSELECT(sCommandline, pSQL)
                        lMaxAnzRecs += m_PDS.First.Item("RECCOUNT")
                    End If
                Next
            Else
                ' The record range is inclusive. For example, records 10 to 19 give 10.
                lMaxAnzRecs = Di.EndRecord - Di.StartRecord + 1
            End If

            ' 75 percent of the progress bar is spread over the records. For example, 300 records
            ' give 0.25 per record.
            ProgressPercentageIncrease = 75 / lMaxAnzRecs
        Catch
            ' Any failure while counting leaves -1 as the record total.
            lMaxAnzRecs = -1
        End Try

        Dim l As New List(Of C1.C1Preview.C1PrintDocument)


        For Each ResDruck As Hashtable In m_ResDruckbeschr
            'Listen-Projekt-Id und -Name übertragen
            lListenNameId = lListenIds(nListenIndex)
            sListenName = sListenNamen(nListenIndex)
            sListenTyp = ResDruck.Item("ListTyp".ToUpper).ToString

            ' A full print renders every entry. A partial print renders only the entry whose list
            ' id and print position (nListenIndex, which counts all entries including skipped
            ' ones) match Di, plus an INHALT-DRUCK entry once the contents cache was updated.
            If (Not PartialPrint OrElse lListenNameId = Di.ListId And nListenIndex = Di.ListDruckNr) Or (InhaltPartialCacheUpdated And UCase(sListenTyp) = "INHALT-DRUCK") Then
                'altes Listing
                If sListenTyp.ToUpper = "LV-LISTE" Then
                    bShowOutline = True
                End If

                AktSeite += 1
                sSeitenNr = (CLng(sSeitenNr) + 1).ToString
                nErste = False
                m_C1DOC = New C1.C1Preview.C1PrintDocument
                InitDoc(m_C1DOC)

                PartialNumber += 1
                ' A new PartialDocumentInfo is created for each rendered list. Its EndRecord is
                ' only set after Generate, from the lAktDatensatz value at that point.
                PartialDocument = New PartialDocumentInfo
                PartialDocument.ListId = lListenNameId
                PartialDocument.StartRecord = lAktDatensatz + 1
                PartialDocument.DocNumber = PartialNumber
                PartialDocument.StartPage = AktSeite
                PartialDocument.IsFirstDocumentInList = True
                PartialDocument.ListDruckNr = nListenIndex

                If b_quer Then
                    m_C1DOC.PageLayout.PageSettings.Landscape = True
                    ' Landscape lists transfer the turned page settings and take the print height
                    ' from the new layout.
                    TransferPageSettings(oPrinterSettings.DefaultPageSettings, True)
                    sgPrintHeightMm = m_C1DOC.PageLayout.PageSettings.Height.Value
                End If

                m_C1DOC.StartDoc()

                Select Case AktSeite
                    Case VonSeite
                End Select

                sDeckblatt = ResDruck.Item("Deckblatt".ToUpper).ToString

                bMitInhalt = ResDruck.Item("bMitInhalt".ToUpper)
                ' The contents template database is copied to a temp file when no m_clsInhalt
                ' object exists. bInhaltKopiert marks the copy so that it is deleted at NE3.
                If bMitInhalt And m_clsInhalt Is Nothing Then
                    sTempInhaltDatei = GetTempFileName("")
                    FunktionenNET.UFileCopyNET(ModBpIniNET.WinPfad("Strukturen", False) & "InhDruck.bp3db", sTempInhaltDatei, 0, True, False, False, False, False)
                    bInhaltKopiert = True
                End If

                sTOCLName = UCase(sListenTyp)
                lListenTypId = List_HoleListTypID(sListenTyp)
                pSQL = ResDruck.Item("SQLString".ToUpper)
                ' INHALT-DRUCK reads its rows either from the saved temp database or, with fast
                ' rendering, from InhaltCache converted to hashtables so that they have the same
                ' shape as SetUpSELECT rows. A partial print does not save the cache again because
                ' UpdateInhaltCache has already adjusted it in memory.
                If UCase(sListenTyp) = "INHALT-DRUCK" AndAlso m_clsInhalt IsNot Nothing Then
                    ' The page count is AktSeite + nStartPageNum - 1. For example, AktSeite 12
                    ' with start page 1 gives "12".
                    m_clsInhalt.sSeitenanzahl = (AktSeite + nStartPageNum - 1).ToString
                    If Not UseFastRendering Then
                        m_clsInhalt.Speichern()

                        m_PDS = BEC.BPDBEngine.SetUpSELECT(sTempInhaltDatei, pSQL)
                    Else
                        If Not PartialPrint Then ListInhaltCacheSpeichern()

                        Dim m_PDS2 As New List(Of Hashtable)
                        For Each Dtb As cDRtblInhalt In InhaltCache
                            m_PDS2.Add(DRtblInhalt2HashTable(Dtb))
                        Next
                        m_PDS = m_PDS2
                    End If

                    If m_PDS.Count > 0 Then
                        ' The contents rows get the remaining 5 percent of the progress bar.
                        ProgressPercentageIncrease = 5 / m_PDS.Count
                    End If

                    iInhaltSeite = AktSeite
                Else
                    m_PDS = BEC.BPDBEngine.SetUpSELECT(sCommandline, pSQL)
                End If
                ' With several lists, an empty one still goes through NE and is ended, generated
                ' and stored. With a single list, the function returns True and jumps to cleanup
                ' without storing a document.
                If m_PDS.Count < 1 Then
                    If m_ResDruckbeschr.Count > 1 Then
                        ' Leere Liste bei mehr als einer Listen trotzdem aufbewahren
                        ' ==========================================================
                        GoTo NE
                    Else
                        'Fehler, keine Datensätze zum Drucken vorhanden
                        List_Print = True
                        GoTo NE3
                    End If
                Else

                    ' Anzahl der Datensätze
                    '----------------------
                    If Not IsDBNull(ResDruck.Item("AnzRecs".ToUpper)) Then
                        Dim lAnzRec As Integer
                        lAnzRec = CInt(ResDruck.Item("AnzRecs".ToUpper))
                    End If

                    ' Titel der Liste holen
                    '----------------------
                    sUeberschrift = ResDruck.Item("Ueberschrift".ToUpper).ToString

                    ' ProjektId
                    '----------
                    If Not IsDBNull(ResDruck.Item("ProjektID".ToUpper)) Then
                        lProjId = ResDruck.Item("ProjektID".ToUpper)

                    End If

                    ' The project row is loaded only once per print and reused by later lists. Its
                    ' id is the lProjId set before the first load.
                    If m_Projekt Is Nothing Then
                        m_Projekt = BEC.BPDBEngine.SetUpSELECT(ModBpIniNET.WinPfad("Projekt", False) & "PROJEKT.BP3DB", "Select * From Projekt where ID = " & lProjId)
                        If m_Projekt.Count > 0 Then
                            bProjOpen = True
                        End If
                    End If

                    ' Adresse
                    '--------
                    If Not IsDBNull(ResDruck.Item("AdressID".ToUpper)) Then
                        ' When this entry's AdressID is DBNull, lAdrId keeps the value from an
                        ' earlier list.
                        lAdrId = ResDruck("AdressID".ToUpper)
                    End If
                    If lAdrId > 0 Then
                        lIsAdr = List_GetAdresse(lAdrId)
                        If lIsAdr > 0 Then
                            bAdrOpen = True
                        Else
                            bAdrOpen = False
                        End If
                    Else
                        lIsAdr = 0
                    End If

                    ' Ist der Listen-Typ übergeben worden
                    '------------------------------------
                    If lListenIds(nListenIndex) = 0 Then
                        MsgBox(TrtCached("Listen-Art nicht vorhanden") & ": " & sListenTyp, MsgBoxStyle.Critical, TrtCached("ListenDrucken"))
                    ElseIf lListenNameId > 0 AndAlso nStartPageNum > 0 Then

                        'List-Controls in die Global-Variablen füllen
                        '---------------------------------------------
                        Dim nListRet As Short
                        ' The form layout is reloaded for the first list, or for every list when
                        ' bAlteListeDrucken is false. Otherwise the header, field and footer
                        ' arrays of the previous list are reused.
                        If nListenIndex = 0 Or Not bAlteListeDrucken Then

                            ' Each array is reset to one element. The loops below start at index
                            ' 1, so element 0 is never used and an empty layout gives empty loops.
                            ReDim TopList(0)
                            ReDim ToplistHead(0)
                            ReDim TopListFoot(0)
                            ReDim Felder(0)
                            ReDim Kopfzeile(0)
                            ReDim Fusszeile(0)

                            ' Schleifen-Index und Array-Counter zurücksetzen
                            nAnzFeld = 0
                            nAnzKopf = 0
                            nAnzFuss = 0

                            'Listenname wird in SrcData.sListenName zurückgegeben
                            nListRet = List_FormularLoad(lListenTypId, sListenName, lListenNameId)

                            If nListRet Then
                                ' Kopfzeilentext ermitteln und auf dem Formular einsetzen
                                ' erst jetzt hier: sListenTyp kann nun sinnvoll eingesetzt werden
                                '----------------------------------------------------------------
                                If ResDruck.Item("Kopfzeile".ToUpper) <> 0 Then
                                    Dim sKopf As String
                                    Dim lKopfIndex As Integer
                                    bForceNewWaterMark = True
                                    sKopf = ResDruck.Item("Kopfzeile".ToUpper)
                                    ' The first header seen is remembered. An INHALT-DRUCK list
                                    ' with InhaltPosition below 1 prints with that first header
                                    ' instead of its own.
                                    If sFirstPageHeader = "" Then
                                        sFirstPageHeader = sKopf
                                    End If

                                    If UCase(sListenTyp) = "INHALT-DRUCK" And InhaltPosition < 1 Then sKopf = sFirstPageHeader

                                    ' The header value goes through an Integer variable because
                                    ' List_FormularInsert works on the index. Afterwards the index
                                    ' is written back into sKopf.
                                    lKopfIndex = sKopf
                                    nListRet = List_FormularInsert(lKopfIndex)
                                    sKopf = lKopfIndex
                                    If nListRet Then
                                        If bHasHeaderDruckStartPos Then
                                            FixHeaderPosition()
                                        End If
                                    End If

                                End If

                                ' Liste füllen
                                ' erst jetzt hier: (Kopfzeile wurde vorher geladen und Kopfzeilentext gesetzt)
                                '-----------------------------------------------------------------------------

                                For Each recPDS In m_PDS
                                    ' für Kopfzeile
                                    '--------------
                                    For nFeldIndex As Integer = 1 To UBound(Kopfzeile)

                                        ' The surrounding record loop exits after its first pass,
                                        ' so every header, field and footer control is tested only
                                        ' against the first record.
                                        List_ControlTest(Kopfzeile(nFeldIndex))

                                    Next

                                    ' für Felder
                                    '-----------
                                    For nFeldIndex As Integer = 1 To UBound(Felder)

                                        List_ControlTest(Felder(nFeldIndex))

                                    Next

                                    ' für Fusszeile
                                    '--------------
                                    For nFeldIndex As Integer = 1 To UBound(Fusszeile)

                                        List_ControlTest(Fusszeile(nFeldIndex))

                                    Next
                                    Exit For
                                Next
                            End If
                        End If

                        'Listenzeilen drucken
                        If (UCase(sListenTyp) = "INHALT-DRUCK") Or (Not PartialPrint) Then
                            ' INHALT-DRUCK and full prints render all their rows. A partial print
                            ' limits rendering to Di.StartRecord through Di.EndRecord.
                            nListRet = List_FormularPrint(False, 0, 0)
                        Else
                            nListRet = List_FormularPrint(PartialPrint, Di.StartRecord, Di.EndRecord)
                        End If
                        ' A result of 2 ends all lists at once and skips storing the current
                        ' document.
                        If nListRet = 2 Then
                            GoTo NE3
                        End If
                    End If

                    If ResDruck("NeueSeitenNummer".ToUpper) = -1 Then
                        ' An entry whose NeueSeitenNummer is -1 sets the page counter back to
                        ' VonSeite for the following list.
                        AktSeite = VonSeite
                    End If

                End If

                'aktuelles listing
                m_PDS = Nothing

NE:
                m_C1DOC.EndDoc()

                ' The page count used below is only available after Generate.
                m_C1DOC.Generate()
                PartialDocument.EndRecord = lAktDatensatz
                ' The INHALT-DRUCK document is placed in front when InhaltPosition is 0 and at the
                ' end otherwise. A partial print replaces the existing first or last item instead
                ' of adding one.
                If UCase(sListenTyp) = "INHALT-DRUCK" Then
                    iInhaltCount = m_C1DOC.Pages.Count
                    If PartialPrint Then
                        If InhaltPosition = 0 Then
                            mdoc.Items.RemoveAt(0)
                            mdoc.Items.Insert(0, m_C1DOC)
                            ' After the contents pages, numbering of the first list item restarts
                            ' at nStartPageNum.
                            mdoc.Items(1).PageNumberingChange = New C1.C1Preview.PageNumberingChange(C1.C1Preview.PageNumberingChangeModeEnum.ResetTo, nStartPageNum)
                        Else
                            mdoc.Items.RemoveAt(mdoc.Items.Count - 1)
                            mdoc.Items.Add(m_C1DOC)
                        End If
                    Else
                        If InhaltPosition = 0 Then
                            PartialDocuments.Insert(0, PartialDocument)
                            mdoc.Items.Insert(0, m_C1DOC)
                            mdoc.Items(1).PageNumberingChange = New C1.C1Preview.PageNumberingChange(C1.C1Preview.PageNumberingChangeModeEnum.ResetTo, nStartPageNum)
                        Else
                            PartialDocuments.Add(PartialDocument)
                            mdoc.Items.Add(m_C1DOC)
                        End If
                    End If

                ElseIf PartialPrint Then
                    'Dokument inhalt akutalisieren
                    Dim PartialDocIndex As Integer = FindPartialDocumentIndex(Di.StartRecord)
                    ' If no stored part contains Di.StartRecord, nothing is replaced and only the
                    ' cleanup runs.
                    If PartialDocIndex < 0 Then GoTo NE2

                    'aktualisierung nur bei abweichung der erwarteten seitenzahl laut c1preview

                    Dim ExpectedPageCount As Integer = mdoc.Items(PartialDocIndex).PageCount
                    ' If the stored item reports a negative page count, the count recorded in Di
                    ' is used instead.
                    If ExpectedPageCount < 0 Then ExpectedPageCount = Di.PageCount

                    ' The difference is applied to everything after this part. For example, 4
                    ' expected pages and 6 rendered pages shift later RTF info, later contents
                    ' entries and later start pages by +2.
                    If m_C1DOC.Pages.Count <> ExpectedPageCount Then

                        UpdateRtfSizeInfoForSubsequentPartialDocuments(m_C1DOC.Pages.Count - ExpectedPageCount, PartialNumber)

                        UpdateInhaltCache(Di.EndRecord, m_C1DOC.Pages.Count - ExpectedPageCount)
                        UpdatePartialDocStartPages(m_C1DOC.Pages.Count - ExpectedPageCount, PartialNumber)
                        'inhalt abteil updaten
                        InhaltPartialCacheUpdated = True
                    End If

                    ' The index found in PartialDocuments is used directly on mdoc.Items. Both
                    ' lists are always inserted into or appended to together, so their positions
                    ' match.
                    mdoc.Items.RemoveAt(PartialDocIndex)
                    mdoc.Items.Insert(PartialDocIndex, m_C1DOC)

                    ' When the contents list sits in front, the first list item gets its numbering
                    ' reset, and the current part's RTF info is moved by the contents page count.
                    If InhaltPosition = 0 And bMitInhalt Then
                        If PartialDocIndex = 1 Then 'first page of content
                            mdoc.Items(1).PageNumberingChange = New C1.C1Preview.PageNumberingChange(C1.C1Preview.PageNumberingChangeModeEnum.ResetTo, nStartPageNum)
                        End If

                        UpdateRtfSizeInfoForCurrentPartialDocument(mdoc.Items(0).PageCount, Di.DocNumber)
                    End If

                Else
                    'Dokument an liste hinzufügen
                    PartialDocuments.Add(PartialDocument)
                    mdoc.Items.Add(m_C1DOC)
                End If

NE2:
                ' Cached page metafiles are disposed and binary data is cleared after each list. A
                ' collection is forced so that memory does not build up across lists.
                While PageImagesChache.Count > 0
                    Dim PicData As Imaging.Metafile = PageImagesChache(0)
                    PageImagesChache.RemoveAt(0)
                    PicData.Dispose()
                End While

                BinaryDataCol.Clear()
                GC.Collect()

                If bAbbruch Then GoTo NE3 'Schleife raus, wenn Abbrucht im Fortschritt gefunden wurde
            End If

            nListenIndex += 1
        Next
NE3:

        ' The temp contents database is deleted whenever a contents list was used or the template
        ' was copied.
        If bMitInhalt OrElse bInhaltKopiert Then
            UnserKillNET((sTempInhaltDatei), False, False, False)
        End If

        RemoveHandler bp_M.AllgMeter.Abbruch, AddressOf AbbruchHandler
    End Function

    Private Sub UpdateRtfSizeInfoForSubsequentPartialDocuments(ByVal PagesDelta As Integer, ByVal PartialDocIndex As Integer)
        ' Only parts numbered after the given one are moved. For example, with delta +2 and number
        ' 3, the entries of parts 4 and later move two pages.
        For Each Cri As ClassRtfSizeInfo In _RtfSizeInfo
            If Cri.MultiDocNumber > PartialDocIndex Then
                Cri.StartPage += PagesDelta
                Cri.EndPage += PagesDelta
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike the subsequent variant, this shifts only the entries of exactly this part number.
    ''' </summary>
    Private Sub UpdateRtfSizeInfoForCurrentPartialDocument(ByVal PagesDelta As Integer, ByVal PartialDocIndex As Integer)

        For Each Cri As ClassRtfSizeInfo In _RtfSizeInfo
            If Cri.MultiDocNumber = PartialDocIndex Then
                Cri.StartPage += PagesDelta
                Cri.EndPage += PagesDelta
            End If
        Next
    End Sub

    Private Sub UpdatePartialDocStartPages(ByVal PagesDelta As Integer, ByVal PartialDocIndex As Integer)
        For Each PartialDoc As PartialDocumentInfo In PartialDocuments
            ' Start pages of all parts numbered after the changed one move by the delta, which
            ' keeps later page lookups in line.
            If PartialDoc.DocNumber > PartialDocIndex Then
                PartialDoc.StartPage += PagesDelta
            End If
        Next
    End Sub

    Private Sub UpdateInhaltCache(ByVal StartRecord As Integer, ByVal PagesDelta As Integer)

        ' AktSeite is reset here, so a following INHALT-DRUCK pass in List_Print counts its pages
        ' again from 1.
        AktSeite = 0

        For Each Dinh As cDRtblInhalt In InhaltCache

            ' List_Print passes Di.EndRecord here. Entries with a higher Id move by the delta,
            ' while entries at or below it keep their page.
            If Dinh.Id > StartRecord Then
                Dinh.sSeite = CInt(Dinh.sSeite) + PagesDelta
            End If

            ' Every entry with a positive total page count gets the delta, whatever its Id.
            If CInt(Dinh.sSeitenanzahl) > 0 Then
                Dinh.sSeitenanzahl = CInt(Dinh.sSeitenanzahl) + PagesDelta
            End If
        Next


    End Sub

    Public Sub RemovetRtfSizeInfoForPartialDocument(ByVal PartialDocIndex As Integer)
        ' Drops every RTF size entry that belongs to the given part number.
        Me._RtfSizeInfo.RemoveAll(Function(x) x.MultiDocNumber = PartialDocIndex)
    End Sub

    ''' <summary>
    ''' Returns the position of the first part whose inclusive record range contains RecId, or -1 if
    ''' none does.
    ''' </summary>
    Public Function FindPartialDocumentIndex(ByVal RecId As Integer) As Integer
        For Each Di As PartialDocumentInfo In PartialDocuments
            If Di.StartRecord <= RecId And Di.EndRecord >= RecId Then
                Return PartialDocuments.IndexOf(Di)
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Uses the same inclusive range test as FindPartialDocumentIndex, but returns the part itself,
    ''' or Nothing if none matches.
    ''' </summary>
    Public Function FindPartialDocument(ByVal RecId As Integer) As PartialDocumentInfo
        For Each Di As PartialDocumentInfo In PartialDocuments
            If Di.StartRecord <= RecId And Di.EndRecord >= RecId Then
                Return Di
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the StartRecord of the first part with this list id and print number, or -1 if no
    ''' part matches.
    ''' </summary>
    Public Function FindPartialDocumentFirstRecordIndex(ByVal ListId As Integer, ByVal DruckNr As Integer) As Integer
        For Each Di As PartialDocumentInfo In PartialDocuments
            If Di.ListId = ListId And Di.ListDruckNr = DruckNr Then
                Return Di.StartRecord
            End If
        Next
        Return -1
    End Function

End Class
