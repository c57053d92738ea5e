' Decides which fields of a list report print for each record and places them on a C1 preview
' document, breaking pages and attaching footers as it goes. List_GetBisGrup and
' List_LookAheadChange compare the field texts of the current record with the previous or next
' record and give the highest group level that changed. The marking methods
' (List_GetControls2BePrint, List_GetConst, List_CollectFill) set Printed flags, and List_GetRand
' measures the band those flags cover. List_ControlsPrint prints only flagged entries of TopList
' through List_Control2OutDev, which adjusts the text before List_Control2Print draws it. When a
' field would run past the footer area, it calls List_PrinterNewPage, which renders the footer
' with List_FooterDruck, sharing recPDS, m_C1DOC, AktSeite, sgHeaderHeight, sgFooterHeight and the
' bFixPage/dFixPage pair.
Imports System.Text.RegularExpressions
Imports C1.C1Preview

Partial Public Class cRosaTool_bas

    'Variables für prt_List.bas:


    Public Function List_GetBisGrup(ByRef PicVar() As FeldType, ByRef Inhalt() As String, ByRef Altsatz() As String) As Short
        ' Gives the highest group level whose text changed from the previous record (0 if none).
        ' Fields of type 10 are compared character by character from the end, and a difference at
        ' position p counts as Gruppe + (Len - p), so earlier characters give higher levels:
        ' Gruppe 2, text length 3, a difference at position 2 gives 3, at position 3 gives 2.
        Dim nGruppe, nGruppeAkt As Short
        Dim j As Short

        nGruppeAkt = 0
        For j = 1 To UBound(PicVar)
            ' Only ungrouped-negative, used, non-referencing fields that are neither sum nor
            ' look-ahead fields take part in the comparison.
            If ((PicVar(j).Gruppe >= 0) And PicVar(j).Used And (PicVar(j).FeldRefNr = 0) And Not (PicVar(j).IstSummenFeld Or PicVar(j).LookGrupAhead)) Then      '*****
                If PicVar(j).FeldTyp = 10 Then
                    For nGruppe = Len(PicVar(j).FeldText) To 1 Step -1
                        If Mid(Inhalt(j), nGruppe, 1) <> Mid(Altsatz(j), nGruppe, 1) Then
                            nGruppeAkt = IIf(nGruppeAkt >= PicVar(j).Gruppe + (Len(Inhalt(j)) - nGruppe), nGruppeAkt, PicVar(j).Gruppe + (Len(Inhalt(j)) - nGruppe))
                        End If
                    Next
                Else
                    If Inhalt(j) <> Altsatz(j) Then nGruppeAkt = IIf(nGruppeAkt >= PicVar(j).Gruppe, nGruppeAkt, PicVar(j).Gruppe) '************
                End If
            End If
            ' Runs for every field, taking part or not, so Altsatz always holds this record's text
            ' for the next call.
            Altsatz(j) = Inhalt(j)
        Next j
        List_GetBisGrup = nGruppeAkt
    End Function

    ''' <summary>
    ''' Like List_GetBisGrup, but compares the current record with the next entry of m_PDS without
    ''' changing IstSatz, and marks each changed field with -1 in NextSatzChange. Unlike
    ''' List_GetBisGrup, it does not require Gruppe &gt;= 0.
    ''' </summary>
    Function List_LookAheadChange(ByRef PicVar() As FeldType, ByRef IstSatz() As String, ByRef NextSatzChange() As Short, ByVal nHashItem As Integer)
        Dim j, nGruppe As Short
        Dim Inhalt(UBound(Felder)) As String
        Dim PicVarOrg(UBound(Felder)) As FeldType
        Dim nGruppeAkt As Short

        nGruppeAkt = 0
        ' On the last record there is no next one, so every field counts as changed and the
        ' highest level, MaxGruppe, is returned.
        If nHashItem = m_PDS.Count - 1 Then
            For j = 1 To UBound(IstSatz)
                NextSatzChange(j) = -1
            Next j
            Return Me.MaxGruppe
        Else
            Dim tempPDS As Hashtable

            tempPDS = m_PDS(nHashItem + 1)
            ' The field entries are saved before the next record is read and put back by the loop
            ' at the end, so the look-ahead leaves PicVar as it found it. Sum fields are not read.
            For j = 1 To UBound(PicVar)
                PicVarOrg(j) = PicVar(j)
                If PicVar(j).IstSummenFeld = 0 Then Inhalt(j) = List_ControlRead(PicVar(j), tempPDS)
            Next j
            For j = 1 To UBound(PicVar)
                NextSatzChange(j) = 0
                If ((PicVar(j).Used) And (PicVar(j).FeldRefNr = 0) And Not (PicVar(j).IstSummenFeld Or PicVar(j).LookGrupAhead)) Then      '*****
                    If PicVar(j).FeldTyp = 10 Then
                        For nGruppe = Len(PicVar(j).FeldText) To 1 Step -1
                            If Mid(Inhalt(j), nGruppe, 1) <> Mid(IstSatz(j), nGruppe, 1) Then
                                nGruppeAkt = IIf(nGruppeAkt >= PicVar(j).Gruppe + (Len(Inhalt(j)) - nGruppe), nGruppeAkt, PicVar(j).Gruppe + (Len(Inhalt(j)) - nGruppe))
                                NextSatzChange(j) = -1
                            End If
                        Next nGruppe
                    Else
                        If Inhalt(j) <> IstSatz(j) Then NextSatzChange(j) = -1 : nGruppeAkt = IIf(nGruppeAkt >= PicVar(j).Gruppe, nGruppeAkt, PicVar(j).Gruppe) '************  
                    End If
                End If
            Next j

            For j = 1 To UBound(PicVar)
                PicVar(j) = PicVarOrg(j)
            Next
            Return nGruppeAkt
        End If

    End Function

    ''' <summary>
    ''' Merges the fields listed in each active row of CollectList into the field in column 1 and
    ''' clears the texts of the other fields in the row. Column 0 is the row's active flag. Columns
    ''' are walked from the highest down, prepending each text, so the result reads in column order.
    ''' </summary>
    Public Sub List_CollectFill(ByRef PicVar() As FeldType, ByRef CollectGrup() As CollectMaxMin, ByRef CollectList(,) As Integer, ByRef Inhalt() As String, ByRef TopList() As Integer, ByRef Printed() As Short)
        Dim i As Short
        Dim j As Short
        Dim bInhaltCpy As Short
        Dim sInhaltCpy As String

        ' -1 means no field of the row has contributed yet. Example: "Hans" (type 2), " " (type
        ' 1), "" (type 2): the empty last field clears the flag, so the separator is dropped and
        ' the result is "Hans".
        bInhaltCpy = -1
        For j = 0 To UBound(CollectList, 1) - 1
            If CollectList(j, 0) <> 0 Then
                sInhaltCpy = ""
                bInhaltCpy = -1
                For i = UBound(PicVar) To 1 Step -1
                    If (CollectList(j, i) > 0) And PicVar(CollectList(j, i)).Used Then
                        If PicVar(CollectList(j, i)).FeldTyp = 1 Then
                            ' A FeldTyp 1 field is kept only if text follows it, or if it is the
                            ' first contributing field of the row.
                            If (sInhaltCpy <> "") Or bInhaltCpy Then
                                sInhaltCpy = Inhalt(CollectList(j, i)) & Trim(sInhaltCpy)
                            End If
                        Else
                            sInhaltCpy = Trim(Inhalt(CollectList(j, i))) & sInhaltCpy
                        End If
                        bInhaltCpy = 0
                        Printed(CollectList(j, i)) = True
                    End If
                    ' Runs even for unused fields and for empty columns (index 0), so every listed
                    ' text is cleared before the merged text is stored.
                    Inhalt(CollectList(j, i)) = "" '***************
                Next i

                Inhalt(CollectList(j, 1)) = sInhaltCpy
            Else
                ' Inactive rows are not merged, but their fields' texts are still cleared, up to
                ' nAnzFeld columns.
                For i = 1 To nAnzFeld
                    Inhalt(CollectList(j, i)) = ""
                Next i
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Sets Printed for fields whose group is due and returns True if any was set. It never resets
    ''' a flag. Look-ahead fields are measured against nNextGrup, others against
    ''' nBisZuGruppedrucken. Fields with a negative group take part only when bFirstTime is set.
    ''' </summary>
    Public Function List_GetControls2BePrint(ByRef PicVar() As FeldType, ByRef Inhalt() As String, ByRef nBisZuGruppedrucken As Short, ByRef Printed() As Short, ByRef nNextGrup As Short, ByRef bFirstTime As Short) As Short
        Dim j As Short


        List_GetControls2BePrint = 0
        For j = 1 To UBound(PicVar)
            If (PicVar(j).Used And Not PicVar(j).IstNull And ((PicVar(j).Gruppe >= 0) Or bFirstTime) And PicVar(j).FeldRefNr = 0) Then ' *****
                If PicVar(j).LookGrupAhead Then
                    If PicVar(j).Gruppe <= nNextGrup Then
                        ' A group at or below the limit prints. With PrintGruppExact it must equal
                        ' the limit: Gruppe 1, limit 3 prints only without PrintGruppExact.
                        If ((PicVar(j).PrintGruppExact And (PicVar(j).Gruppe = nNextGrup)) Or Not PicVar(j).PrintGruppExact) Then
                            Printed(j) = True
                            List_GetControls2BePrint = True
                        End If
                    End If
                Else
                    If PicVar(j).Gruppe <= nBisZuGruppedrucken Then
                        If ((PicVar(j).PrintGruppExact And (PicVar(j).Gruppe = nBisZuGruppedrucken)) Or Not PicVar(j).PrintGruppExact) Then
                            Printed(j) = True
                            List_GetControls2BePrint = True
                        End If
                    End If
                End If
            End If
        Next j

        ' Referencing fields follow the flag of the field they reference, unless they are null. A
        ' reference to a later referencing field sees that field's flag only if the first pass
        ' already set it.
        For j = 1 To UBound(PicVar)
            If PicVar(j).FeldRefNr <> 0 Then
                If Printed(PicVar(j).FeldRefNr) And Not PicVar(j).IstNull Then
                    Printed(j) = True
                    List_GetControls2BePrint = True
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Widens sgAktOben/sgAktUnten, starting from the caller's values, to cover every printed used
    ''' field in TopList. It then sums into sgVersatz the heights of unprinted LineDelete fields
    ''' lying strictly inside that band, which is the space that collapses.
    ''' </summary>
    Public Sub List_GetRand(ByRef PicVar() As FeldType, ByRef Printed() As Short, ByRef TopList() As Integer, ByRef nBisZuGruppedrucken As Object, ByRef sgAktOben As Single, ByRef sgAktUnten As Single, ByRef sgVersatz As Single, Optional ByRef sgLangtext As Single = 0, Optional ByRef sgVersatzLt As Single = 0)
        Dim j As Short

        sgVersatz = 0 : sgLangtext = 0 : sgVersatzLt = 0
        For j = 0 To UBound(TopList)
            If PicVar(TopList(j)).Used <> 0 Then
                If Printed(TopList(j)) <> 0 Then
                    If sgAktOben > PicVar(TopList(j)).Top Then sgAktOben = PicVar(TopList(j)).Top
                    If sgAktUnten < (PicVar(TopList(j)).Top + PicVar(TopList(j)).Height) Then sgAktUnten = (PicVar(TopList(j)).Top + PicVar(TopList(j)).Height)
                    ' sgLangtext takes the running bottom at the first printed field with DataType
                    ' 11, not that field's own bottom.
                    If PicVar(TopList(j)).DataType = 11 And sgLangtext = 0 Then sgLangtext = sgAktUnten
                End If
            End If
        Next j

        For j = 0 To UBound(TopList)
            If (((PicVar(TopList(j)).Used = True) And (PicVar(TopList(j)).LineDelete = True)) AndAlso (Not Printed(TopList(j))) AndAlso (PicVar(TopList(j)).Top > sgAktOben And PicVar(TopList(j)).Top + PicVar(TopList(j)).Height < sgAktUnten)) Then
                ' sgVersatzLt is the collapse above the long-text point. With sgLangtext 30 and
                ' deletable fields of height 5 at Top 20 and height 4 at Top 40, it becomes 5 and
                ' sgVersatz becomes 9.
                If sgLangtext > 0 And PicVar(TopList(j)).Top > sgLangtext And sgVersatzLt = 0 Then sgVersatzLt = sgVersatz
                sgVersatz = sgVersatz + PicVar(TopList(j)).Height
            End If
        Next j
        ' If no deletable field lies below the long-text point, the whole collapse counts as above
        ' it.
        If sgLangtext > 0 And sgVersatzLt = 0 Then sgVersatzLt = sgVersatz
    End Sub

    ''' <summary>
    ''' Marks constant fields (negative group) that lie fully between sgOben and sgUnten as printed,
    ''' so they repeat with the band.
    ''' </summary>
    Public Sub List_GetConst(ByRef PicVar() As FeldType, ByRef Printed() As Short, ByRef sgOben As Single, ByRef sgUnten As Single)
        Dim j As Short

        For j = 1 To UBound(PicVar)
            If PicVar(j).Gruppe < 0 AndAlso PicVar(j).Top >= sgOben And PicVar(j).Top + PicVar(j).Height <= sgUnten Then Printed(j) = True
        Next j
    End Sub

    Public Sub List_PrinterNewPage(ByRef sgPageRefY As Double, ByRef nAktSeite As Short, pds As Hashtable, ByRef bOhneSeitenwechsel As Short, bForceNewMultiDoc As Boolean, Optional StartsWithBreak As Boolean = False)
        Dim sgLok As Short

        On Error GoTo Err_Printer_NewPage

        ' The current bottom is kept as a Short across the footer and page break and restored
        ' afterwards, so any fraction is rounded away.
        sgLok = CShort(sgAktUnten)
        ' List_FooterDruck sets the reference to page height minus footer height. The reference is
        ' then overwritten with the header height for the new page.
        List_FooterDruck(pds, sgPageRefY) 'Fusszeile in allen Fällen drucken
        System.Windows.Forms.Application.DoEvents()
        ' With bOhneSeitenwechsel nonzero, only the footer is drawn and no new page is started.
        If bOhneSeitenwechsel = 0 Then
            PrevNewPage(vbNullString, bForceNewMultiDoc, StartsWithBreak)
            System.Windows.Forms.Application.DoEvents()
        End If

        sgPageRefY = 0
        sgPageRefY = sgHeaderHeight
        sgAktUnten = sgLok

        Exit Sub
' Any error ends the routine quietly: the page number is read into a local and nothing more is
' done.
Err_Printer_NewPage:
        Dim lseite As Integer
        lseite = AktSeite
    End Sub

    ''' <summary>
    ''' Prints the flagged fields of TopList, in list order, at sgPosY shifted by sgOben and by the
    ''' height of lines collapsed so far, and returns the Y where the next band starts. Printed
    ''' fields are read from Felder; skipped ones from PicVar.
    ''' </summary>
    Public Function List_ControlsPrint(ByRef PicVar() As FeldType, ByRef Inhalt() As String, ByRef sgVersatz As Single, ByRef Printed() As Short, ByRef sgPosY As Double, ByRef sgOben As Single, ByRef sgUnten As Single, ByRef nBisZuGruppedrucken As Short) As Single
        Dim j As Short
        Dim sgVersatzLog As Single     '*****
        Dim sgNeuY As Single

        sgVersatz = 0
        sgVersatzLog = CSng(sgPosY)

        System.Windows.Forms.Application.DoEvents()
        For j = 1 To UBound(TopList)
            If Printed(TopList(j)) Then
                ' Checks the field's bottom, placed relative to the band, against the printable
                ' height less the footer and ldiffPageHeight / 56.7.
                If (sgPosY - (sgOben + sgVersatz) + Felder(TopList(j)).Height + Felder(TopList(j)).Top > sgPrintHeightMm - sgFooterHeight - ldiffPageHeight / 56.7) Then  'bis hierher geht's noch
                    'nicht mehr Textfeld vor Seitenende, sonst in neue Seite schreiben:
                    List_PrinterNewPage(sgPosY, AktSeite, recPDS, 0, False, False)
                    sgVersatz = 0
                    ' Chosen so the field's Top lands exactly at sgHeaderHeight on the new page,
                    ' because (sgHeaderHeight - Top + sgOben) - sgOben + Top = sgHeaderHeight.
                    sgPosY = sgHeaderHeight - Felder(TopList(j)).Top + sgOben
                End If

                ' A field that ended past the page height less the footer leaves a pending shift
                ' of one footer height, applied once here to the next printed field.
                If bFixPage Then
                    sgPosY = sgPosY + dFixPage
                    bFixPage = False
                End If

                Dim eAktSeite As Integer = AktSeite
                ' Inhalt is passed by reference, so truncation or replacement done while printing
                ' also changes the caller's array element.
                sgNeuY = List_Control2OutDev(Felder(TopList(j)), sgPosY - (sgOben + sgVersatz), Inhalt(TopList(j)))
                If sgNeuY > m_C1DOC.PageLayout.PageSettings.Height.Value - sgFooterHeight Then
                    dFixPage = sgFooterHeight
                    bFixPage = True
                End If

                If Felder(TopList(j)).IstNull = False Then
                    Select Case Felder(TopList(j)).FeldTyp
                        Case 4, 9
                            ' Growing fields (types 4 and 9) move the base so later fields keep
                            ' their designed gap. With sgOben 10, Top 20, Height 5 and output
                            ' ending at 60, sgPosY becomes 45, and a field at Top 30 is placed at
                            ' 45 - 10 + 30 = 65, five below 60 as designed.
                            sgPosY = sgNeuY - Felder(TopList(j)).Top - Felder(TopList(j)).Height + sgOben + sgVersatz
                    End Select
                End If
            Else
                ' A skipped LineDelete field strictly inside the band collapses its height,
                ' pulling later fields up.
                If ((PicVar(TopList(j)).LineDelete <> 0) And (PicVar(TopList(j)).Top > sgOben And PicVar(TopList(j)).Top + PicVar(TopList(j)).Height < sgUnten)) Then sgVersatz = sgVersatz + PicVar(TopList(j)).Height
            End If
        Next j

        ' Advances by the band height less the collapsed lines: sgPosY 100, sgOben 10, sgUnten 30
        ' and sgVersatz 4 give 116.
        sgPosY = sgPosY - sgVersatz - sgOben + sgUnten  '*** 
        List_ControlsPrint = CSng(sgPosY)  '****
    End Function

    Public Function List_FooterDruck(qds As Hashtable, ByRef sgFootRefY As Single) As Short
        Dim j As Short

        Dim CollectBuf(UBound(Fusszeile)) As Short
        Dim Inhalt(UBound(Fusszeile)) As String

        On Error GoTo FooterDruck_Err

        ' The footer is laid out from the fixed position one footer height above the page bottom.
        sgFootRefY = m_C1DOC.PageLayout.PageSettings.Height.Value - sgFooterHeight

        With frmPreview.C1Preview
            ' The result is False when the current record is empty.
            If recPDS.Count = 0 Then
                List_FooterDruck = False 'keine DATENSÄTZE
            Else
                ' True stored in a Short is -1.
                List_FooterDruck = True
            End If
            For j = 1 To UBound(TopListFoot)
                If Fusszeile(TopListFoot(j)).Used Then
                    Inhalt(TopListFoot(j)) = List_ControlRead(Fusszeile(TopListFoot(j)), recPDS)
                End If
            Next j
            '***** COLLECT
            For j = 0 To UBound(CollectListFoot) - 1
                ' Every collect row is forced active, so all footer collect fields are merged.
                ' CollectBuf only receives the Printed flags, which are not used afterwards.
                CollectListFoot(j, 0) = -1
            Next
            List_CollectFill(Fusszeile, CollectGrupFoot, CollectListFoot, Inhalt, TopListFoot, CollectBuf)

            Dim ra = New RenderArea()
            'Top etc:
            For j = 1 To UBound(Fusszeile)
                ' A footer field whose referenced field is used and null becomes null too. The
                ' bound check keeps out-of-range references from indexing past the array.
                If Fusszeile(j).FeldRefNr <> 0 And Fusszeile(j).FeldRefNr <= UBound(Fusszeile) Then
                    If (Fusszeile(Fusszeile(j).FeldRefNr).Used And (Fusszeile(Fusszeile(j).FeldRefNr).IstNull = True)) Then Fusszeile(j).IstNull = True
                End If
            Next j

            '***** COLLECT
            For j = 0 To UBound(CollectListFoot) - 1
                If CollectListFoot(j, 0) <> 0 Then
                    List_Header2OutDev(Fusszeile(CollectListFoot(j, 1)), sgFootRefY, Inhalt(CollectListFoot(j, 1)), True, ra, False)
                    ' The collect target is marked null after being rendered, so the TopListFoot
                    ' loop below does not render it a second time.
                    Fusszeile(CollectListFoot(j, 1)).IstNull = True
                End If
            Next j

            'für alle unterschiedlichen Felder mit den gleichen Daten:
            For j = 1 To UBound(TopListFoot)
                If Fusszeile(TopListFoot(j)).IstNull = False Then '***
                    List_Header2OutDev(Fusszeile(TopListFoot(j)), sgFootRefY, Inhalt(TopListFoot(j)), True, ra, False)
                End If
            Next
            Dim rtLeer As New RenderText()
            rtLeer.Height = New Unit(5, UnitTypeEnum.Mm)

            ' The first footer becomes the document's page footer. Later footers are attached
            ' through a layout change so pages already laid out keep theirs.
            If m_C1DOC.PageLayout.PageFooter Is Nothing Then
                m_C1DOC.PageLayout.PageFooter = ra
            Else
                ' With no body content or no stored break, an empty render object carries the
                ' layout change carrying the new footer. Otherwise the break created when the new
                ' page started takes it.
                If m_C1DOC.Body.Children.Count = 0 Or lBreak Is Nothing Then                'Fusszeile nicht in einen Bereich mit multiDoc=true drucken
                    Dim RenderBreak As New RenderEmpty()
                    Dim lc As New LayoutChangeNoBreak
                    lc.PageLayout = New PageLayout()                                        'Multi-Doc=true
                    lc.PageLayout.Clone()
                    lc.PageLayout.PageFooter = ra
                    RenderBreak.LayoutChangeAfter = lc
                    m_C1DOC.Body.Children.Add(RenderBreak)
                Else                                                                        'durch PrintNewPage angelegtes break wird verwendet 
                    Dim lc As New LayoutChangeNoBreak()
                    lc.PageLayout = New PageLayout
                    lc.PageLayout.Clone()
                    lc.PageLayout.PageFooter = ra
                    lBreak.LayoutChangeAfter = lc
                End If
            End If

        End With

        Exit Function

FooterDruck_Err:

    End Function
    ''' <summary>
    ''' Returns the Y after the field. Null fields and empty texts (except types 3, 8 and 11, which
    ''' may fill their own text) leave Y unchanged and draw nothing. A text that is Nothing is not
    ''' treated as empty.
    ''' </summary>
    Public Function List_Control2OutDev(ByRef FeldVar As FeldType, ByRef sgLokRefY As Double, ByRef Inhalt As String, Optional ByRef bIsFooter As Boolean = 0) As Single
        System.Windows.Forms.Application.DoEvents()

        If FeldVar.IstNull Then
            Return CSng(sgLokRefY)
        Else
            If Inhalt IsNot Nothing Then
                If Inhalt = "" And Not (FeldVar.FeldTyp = 3) And Not (FeldVar.FeldTyp = 8) And Not (FeldVar.FeldTyp = 11) Then
                    Return CSng(sgLokRefY)
                End If
            End If

            Dim sLokInhalt As String
            ' And binds tighter than Or, so any DataFeld matching HIER.BEZ (where the dot matches
            ' any character) enters here, whatever its type.
            If (FeldVar.FeldTyp = 2) And (FeldVar.DataType = 10) And (FeldVar.Collect = 0) Or Regex.IsMatch(FeldVar.DataFeld, "HIER.BEZ") Then
                If UCase(FeldVar.DataFeld) = "LFDNRSTR" Then
                    sLFDNrPos = Trim(Inhalt)
                    ' Only the first running number seen for a record is kept. The module-level
                    ' position is overwritten on every call.
                    If Not cDatensatz2Lfd.ContainsKey(lAktDatensatz) Then
                        cDatensatz2Lfd.Add(lAktDatensatz, sLFDNrPos)
                    End If
                End If

                sLokInhalt = Inhalt
                ' The printed text is cut to the length of FeldText. The remembered text keeps the
                ' full value only for a HIER.BEZ field with an empty FeldText.
                Inhalt = ModBpIniNET.Left(Inhalt, Len(FeldVar.FeldText))
                If Not (Regex.IsMatch(FeldVar.DataFeld, "HIER.BEZ") And Len(FeldVar.FeldText) = 0) Then
                    sLokInhalt = Inhalt
                End If

                If sLokInhalt <> "" And bMitInhalt Then List_Inhalt_Merken(sLokInhalt, FeldVar)
            End If

            If FeldVar.FeldTyp = 11 Then
                Select Case FeldVar.Gruppe
                    Case -4
                        ' Str puts a leading space before a non-negative number. With AktSeite 3
                        ' and nStartPageNum 1 it gives " 3".
                        Inhalt = Str(AktSeite + nStartPageNum - 1)
                    Case -3
                        ' A print date of exactly one space suppresses the date. Any other blank
                        ' value prints today's date, and a non-blank value prints trimmed.
                        If Trim(sDruckDatum) = "" Then
                            If sDruckDatum = " " Then
                                Inhalt = ""
                            Else
                                Inhalt = Format(Today, "dd.MM.yyyy")
                            End If
                        Else
                            Inhalt = Trim(sDruckDatum)
                        End If
                End Select

                ' Applies to a field named Datum (any case) whatever its group, overriding the
                ' result above.
                If FeldVar.DataFeld.ToUpper = "Datum".ToUpper Then
                    If Trim(sDruckDatum) = "" Then
                        If sDruckDatum = " " Then
                            Inhalt = ""
                        Else
                            Inhalt = Format(Today, "dd.MM.yyyy")
                        End If
                    Else
                        Inhalt = Trim(sDruckDatum)
                    End If
                End If

                If FeldVar.DataFeld.ToUpper = "SEITEN" Then
                    ' The total page count is not known yet, so the literal [PageCount] text is
                    ' passed on instead of a number.
                    Inhalt = "[PageCount]"
                End If
            End If

            Return List_Control2Print(FeldVar, sgLokRefY, Inhalt, bIsFooter)
        End If
    End Function

End Class
