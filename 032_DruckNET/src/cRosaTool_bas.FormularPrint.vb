' Prints a dynamic form as a list by walking every record of m_PDS in one pass and laying out the
' form's fields record by record. The header is printed first and SPrintHeight then starts below
' it; after that, each record goes through several steps: its field values are read, the changed
' group level is found, a forced page break is checked, the collect list is marked, and the
' controls are measured and printed. The helpers share class state with this method: Felder,
' Pagesatz, CollectList, CollectGrup, AktSeite, lAktDatensatz, bAbbruch and the temp file arrays.
' Once the loop ends, temp files are deleted, the footer is printed, and any temp files it created
' are deleted too.
Partial Public Class cRosaTool_bas

#Region "RosaTool"

#Region "Programmvariablen"

    'CollectFill
    'Drucken
#End Region

#Region "List_FormularPrint"

    Public Function List_FormularPrint(Optional ByVal PartialPrint As Boolean = False, Optional ByVal PartialRecStartId As Integer = 0, Optional ByVal PartialRecEndId As Integer = 0) As Short

        '*************************************************************************************
        'Aufgabe:     Druck eines dynamischen Formulars
        'Rückgabe:    Druck/nicht Druck
        'Aufruf:
        '             Druck = List_FormularPrint
        '
        'Datum:       07.06.99
        '*************************************************************************************

        On Error GoTo L1
        ' Defaults to 1; the cancel path returns 2, and an error jumps to L1, cleans up and
        ' returns 0.
        List_FormularPrint = 1
        Dim OldSeite As Double
        Dim bNewPage As Short
        Dim nAbbruch As Short
        Dim ifld As Short
        Dim n As Integer
        Dim nsum As Short
        Dim SinglePageHight As Double
        Dim aktTopPos As Single
        Dim aktBehind As Single
        Dim BehindSum As Single
        Dim CountSeite As Integer
        Dim OldPageCount As Integer
        Dim SPrintHeight As Double
        Dim OldSPrintHeight As Double
        Dim sgSeitenHoehe As Single
        ' Every field loop runs from 1 to this upper bound, so element 0 of Felder is never
        ' handled as a field.
        Dim nAnzFelder As Short = UBound(Felder)

        ' With no data the method returns the default 1 before the wait cursor is set.
        If m_PDS.Count = 0 Then
            MsgBox(TrtCached("Keine DruckDaten gefunden"), MsgBoxStyle.Critical)
            Exit Function
        End If
        frmPreview.Cursor = Cursors.WaitCursor

        Dim sPageRec() As String
        Dim sGROUP2Rec() As String
        ReDim sPageRec(UBound(Felder))
        ReDim sGROUP2Rec(UBound(Felder))
        ReDim Pagesatz(UBound(Felder))
        Dim FromPositions() As Short
        Dim SaveFrom() As Short
        Dim SaveTo() As Short
        ReDim FromPositions(UBound(Felder))
        ReDim SaveFrom(UBound(Felder))
        ReDim SaveTo(UBound(Felder))
        Dim nPage As Short
        Dim Break As Boolean
        Dim lblGesOnSite As String
        Dim nZe As Short

        lblGesOnSite = TrtCached("Seite")
        PartialMerkId = PartialRecStartId
        bErstesMal = False
        'Felddefinitionen lesen

        For ifld = 1 To UBound(Felder)
            ' MaxGruppe only grows here and is not reset first; for field type 10 the text length
            ' is added, so Gruppe 2 with a three-character FeldText gives 5.
            If Felder(ifld).Used <> 0 Then
                SaveFrom(ifld) = 0
                If Felder(ifld).FeldTyp = 10 Then
                    MaxGruppe = IIf(Felder(ifld).Gruppe + Len(Felder(ifld).FeldText) > MaxGruppe, Felder(ifld).Gruppe + Len(Felder(ifld).FeldText), MaxGruppe)
                Else
                    MaxGruppe = IIf(Felder(ifld).Gruppe > MaxGruppe, Felder(ifld).Gruppe, MaxGruppe)
                End If
            End If
        Next

        n = 1
        SPrintHeight = 0
        nsum = -1
        lZaehler = 0
        If m_PDS.Count = 0 Then
            Exit Function
        End If
        ' lAktDatensatz is advanced once before the loop and again at the end of each pass, and
        ' the partial-print range is checked against it.
        lAktDatensatz += 1
        List_HeaderDruck(recPDS, SPrintHeight)
        SPrintHeight = sgHeaderHeight ' Startposition nach Kopf
        ' List_FooterDruck is called here with SinglePageHight, which nothing else in this method
        ' reads.
        List_FooterDruck(recPDS, SinglePageHight)
        nErste = True
        CountSeite = 0
        For Each recPDS In m_PDS
            If nAbbruch Then
                ' If the progress call returns True, the temp files of both lists are deleted and
                ' their arrays are cut back to element 0 before returning.
                If bp_M.AllgMeterUpdateMitLabel(n, TrtCached("Listen drucken..."), TrtCached("Seite:") & " " & AktSeite.ToString) Then
                    frmPreview.Cursor = Cursors.Default
                    List_FormularPrint = 2
                    For ifld = 1 To UBound(sTempFiles)
                        UnserKillNET((sTempFiles(ifld)).ToString, False, False, False)
                    Next ifld
                    ReDim sTempFiles(0)
                    For ifld = 1 To UBound(sTempFilesKopfFuss)
                        UnserKillNET((sTempFilesKopfFuss(ifld)).ToString, False, False, False)
                    Next
                    ReDim sTempFilesKopfFuss(0)
                    Exit Function
                End If
            End If
            n = n + 1
            nBisZuGruppedrucken = 0
            For ifld = 1 To nAnzFelder
                SaveFrom(ifld) = 0
                ' Unused fields keep the value they had for an earlier record, since only used
                ' fields are read.
                If Felder(ifld).Used <> 0 Then sPageRec(ifld) = List_ControlRead(Felder(ifld), recPDS)
                SaveFrom(ifld) = 0
            Next ifld
            nBisZuGruppedrucken = List_GetBisGrup(Felder, sPageRec, sGROUP2Rec)
            nZe = List_LookAheadChange(Felder, sPageRec, FromPositions, CountSeite)
            Break = False
            ' The first record has no previous values to compare, so it only fills Pagesatz and
            ' can never trigger a break.
            If nPage = 0 Then
                nPage = -1
                For ifld = 1 To UBound(Felder)
                    Pagesatz(ifld) = sPageRec(ifld)
                Next
            Else
                For ifld = 1 To UBound(Felder)
                    If Felder(ifld).ForcePageBreak Then
                        ' A break is set when a forced-break field changes from a non-empty value,
                        ' or when it has group 0 or a data field containing SEITENWECHSEL (with
                        ' bRechtext off) and its previous value was not empty.
                        If (((sPageRec(ifld) <> Pagesatz(ifld)) And Pagesatz(ifld) <> "") Or ((Felder(ifld).Gruppe = 0 Or (InStr(UCase(Felder(ifld).DataFeld), "SEITENWECHSEL") > 0 And Not bRechtext)) And Pagesatz(ifld) <> "")) Then Break = True
                        If (sPageRec(ifld) <> Pagesatz(ifld) And Pagesatz(ifld) <> "") Then
                            ' The exact check is true only when the level equals Gruppe; for
                            ' Gruppe 2, level 2 breaks, while the non-exact check also breaks on
                            ' level 3.
                            If Felder(ifld).PrintGruppExact Then
                                If (nBisZuGruppedrucken >= Felder(ifld).Gruppe And nBisZuGruppedrucken <= Felder(ifld).Gruppe) Then Break = True
                            Else
                                If Felder(ifld).Gruppe <= nBisZuGruppedrucken Then Break = True
                            End If
                        End If
                        ' Pagesatz is updated after the checks, so the next record is compared
                        ' against this one.
                        Pagesatz(ifld) = sPageRec(ifld)
                    End If
                Next
            End If

            'Ziellise bauen
            For ifld = 0 To UBound(CollectList, 1) - 1
                ' Column 0 marks active collect entries as -1 or 0; for example, with MinGruppe 1,
                ' MaxGruppe 2 and level 3, an exact entry gets 0 but a non-exact one is active
                ' because 1 <= 3.
                If Felder(CollectList(ifld, 1)).PrintGruppExact Then
                    If (nBisZuGruppedrucken >= CollectGrup(ifld).MinGruppe And nBisZuGruppedrucken <= CollectGrup(ifld).MaxGruppe) Then
                        CollectList(ifld, 0) = -1
                    Else
                        CollectList(ifld, 0) = 0
                    End If
                Else
                    CollectList(ifld, 0) = IIf(CollectGrup(ifld).MinGruppe <= nBisZuGruppedrucken, True, False)
                End If
            Next

            List_CollectFill(Felder, CollectGrup, CollectList, sPageRec, TopList, SaveFrom)
            If List_GetControls2BePrint(Felder, sPageRec, nBisZuGruppedrucken, SaveFrom, nZe, nsum) Then
                lZaehler += 1
                nsum = 0
                sgAktUnten = 0

                ' The page height and margin values are worked out for every record, even ones
                ' that the partial-print range below skips.
                sgSeitenHoehe = Val(m_C1DOC.PageLayout.PageSettings.Height)
                List_GetRand(Felder, SaveFrom, TopList, nBisZuGruppedrucken, sgSeitenHoehe, sgAktUnten, aktTopPos, aktBehind, BehindSum)
                List_GetConst(Felder, SaveFrom, sgSeitenHoehe, sgAktUnten)
                If (PartialPrint = False) Or (lAktDatensatz >= PartialRecStartId And lAktDatensatz <= PartialRecEndId) Then
                    ' Example: SPrintHeight 200, sgSeitenHoehe 10, sgAktUnten 60, aktTopPos 5
                    ' gives 245; with sgPrintHeightMm 280 and sgFooterHeight 30 the limit is 250,
                    ' so no new page.
                    If Break Or (SPrintHeight - sgSeitenHoehe + sgAktUnten - aktTopPos) > (sgPrintHeightMm - sgFooterHeight) Then 'PrintHight=SeitenGrenze
                        ' When sRoedelText ends in EASYKALK (any case), aktBehind is positive and
                        ' no break was forced, the overflow is checked again with aktBehind minus
                        ' BehindSum, and a new page is started only if that also overflows.
                        If aktBehind > 0 And Break = False And UCase(Right(sRoedelText, 8)) = "EASYKALK" Then
                            If (SPrintHeight - sgSeitenHoehe + aktBehind - BehindSum) > (sgPrintHeightMm - sgFooterHeight) Then
                                List_PrinterNewPage(SPrintHeight, AktSeite, recPDS, CShort(0), Break, False)
                            End If
                        Else
                            List_PrinterNewPage(SPrintHeight, AktSeite, recPDS, CShort(0), Break Or ForceRestart, Break)
                        End If
                    End If
                    Dim posTo As Single = sgAktUnten
                    aktTopPos = 0
                    OldSPrintHeight = SPrintHeight
                    ' List_ControlsPrint returns the new running height, and the next record's
                    ' overflow check uses it.
                    SPrintHeight = List_ControlsPrint(Felder, sPageRec, aktTopPos, SaveFrom, SPrintHeight, sgSeitenHoehe, posTo, nBisZuGruppedrucken)
                    currentPercentage = currentPercentage + ProgressPercentageIncrease
                    bp_M.AllgMeterUpdate2(currentPercentage)
                End If
                sLFDNrPos = ""

                ' The five remembered slots are cleared after each printed record, so they only
                ' carry values within one record.
                For nMerk As Integer = 1 To 5
                    sMerkHierT(nMerk) = ""
                    sMerkHierNr(nMerk) = ""
                    sMerkHierB(nMerk) = ""
                Next

                OldSeite = SPrintHeight  'Sichern der Grenze vorher
                ' Passing BisSeite sets bAbbruch, which ends the record loop after the page label
                ' update below.
                If AktSeite > BisSeite Then
                    bAbbruch = True
                End If
                bNewPage = True
            Else
                ' When a record prints nothing but a break is pending, only one new page is
                ' started; bNewPage stays False until a record is printed again.
                If Break And bNewPage = True Then
                    bNewPage = False
                    List_PrinterNewPage(SPrintHeight, AktSeite, recPDS, CShort(0), Break, False)
                    currentPercentage = currentPercentage + ProgressPercentageIncrease
                    bp_M.AllgMeterUpdate2(currentPercentage)
                End If
            End If

            ' The page label is refreshed only when AktSeite changes.
            If OldPageCount <> AktSeite Then
                bp_M.SetSeite(lblGesOnSite & " " & AktSeite.ToString)
                OldPageCount = AktSeite
            End If

            CountSeite += 1
            If bAbbruch Then
                Exit For
            End If
            lAktDatensatz += 1
        Next
        ' These temp files are deleted before the final footer is printed; the footer may create
        ' new ones, which are handled in the block below.
        For ifld = 1 To UBound(sTempFiles)
            UnserKillNET(sTempFiles(ifld), False, False, False)
        Next ifld
        ReDim sTempFiles(0)
        Dim nZ As Short = List_FooterDruck(recPDS, SPrintHeight)
        ' Comparing the Short result with True matches only -1; this cleanup loop also starts at
        ' element 0.
        If nZ = True Then
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            For ifld = 0 To UBound(sTempFiles)
                UnserKillNET(sTempFiles(ifld), False, False, False)
                Application.DoEvents()
            Next
            ReDim sTempFiles(0)
        End If
        Exit Function
L1:
        ' The error path resets the cursor and deletes only the sTempFiles files, not those in
        ' sTempFilesKopfFuss.
        frmPreview.Cursor = Cursors.Default
        List_FormularPrint = 0
        For ifld = 1 To UBound(sTempFiles)
            UnserKillNET((sTempFiles(ifld)).ToString, False, False, False)
        Next ifld
        ReDim sTempFiles(0)
    End Function

#End Region

#End Region

End Class
