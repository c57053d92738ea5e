' Imports the first worksheet of an Excel file into a project as a new cost estimate and returns
' that estimate's ID, or 0. The file name picks the cost group system, and the header row maps
' column titles to column numbers. The project then creates the estimate, and each visible data
' row is inserted into its tree. Row grouping (outline level) decides the parent: a Collection
' keyed "LEVEL"n remembers the last node saved at each depth. Excel is always quit and released
' before the final recalculation of the estimate.
Imports BauForms

Module modExcelImport

    ''' <summary>
    ''' Returns 0 in these cases: the file does not exist, the cost group system is unknown,
    ''' required headers are missing, or an exception occurs before the estimate is created. Once
    ''' the estimate exists its ID is kept, even if later rows abort the loop or throw.
    ''' </summary>
    Public Function doTheExcelImport(ByVal parExcelFileName As String, ByVal parKoProjektZiel As cKoProjekt) As Integer
        Dim retBKBNetID As Integer = 0
        ' Same object reference as parKoProjektZiel; the final lookup at the end uses the
        ' parameter name.
        Dim tmpKoProjekt As cKoProjekt = parKoProjektZiel
        ' Passed to neuKostenschaetzung and used as each row's MWSt when the sheet has no MWST %
        ' column.
        Dim Mwst As Double = 19
        Dim strWaherung As String = "EUR"

        ' Row 1 holds the column titles; rows are read from row 2 on.
        Dim ErsteDatenZeile As Integer = 1
        Dim ErsteExcelZeile As Integer = 2
        ' Column variables hold 1-based Excel column numbers; 0 means the title was not found, and
        ' every cell read below is guarded by a check for 0.
        Dim SpaltenNummer As Integer = 0
        Dim SpaltenBez As Integer = 0
        Dim SpaltenDim As Integer = 0
        Dim SpaltenMenge As Integer = 0
        Dim SpaltenEP As Integer = 0
        Dim SpaltenEPf As Integer = 0
        Dim SpaltenEPz As Integer = 0
        Dim SpaltenGP As Integer = 0
        Dim SpaltenBudget As Integer = 0
        Dim SpaltenMWSt As Integer = 0
        Dim SpaltenBemerk As Integer = 0
        Dim SpaltenArt As Integer = 0

        Const conSNummer As String = "Nummer"
        Const conSBez As String = "Bezeichnung"
        Const conSDim As String = "Dim./KW"
        Const conSMenge As String = "Menge"
        Const conSEP As String = "EP"
        Const conSEPf As String = "EP-Faktor"
        Const conSEPz As String = "EP-Zuschlag"
        Const conSSchaetz As String = "Schätzwert"
        Const conSGP As String = "Netto"
        Const conSBrutto As String = " Brutto"
        Const conSBudget As String = "Budget"
        Const conSMWSt As String = "MWST"
        Const conSBemerk As String = "Bemerkung"
        Const conSArt As String = "Zeilenart"

        ' Titles are matched by exact equality after ToUpper, so a header cell with extra spaces
        ' or other wording does not match.
        Dim conSNummerTrans As String = Trt(conSNummer).ToUpper
        Dim conSBezTrans As String = Trt(conSBez).ToUpper
        Dim conSDimTrans As String = Trt(conSDim).ToUpper
        Dim conSMengeTrans As String = Trt(conSMenge).ToUpper
        Dim conSEPTrans As String = Trt(conSEP).ToUpper
        Dim conSEPfTrans As String = Trt(conSEPf).ToUpper
        Dim conSEPzTrans As String = Trt(conSEPz).ToUpper
        ' The Netto title is two words joined by one space, Trt(Schätzwert) and Trt(Netto), both
        ' upper-cased; the Brutto title is built the same way from conSBrutto.
        Dim conSGPTrans As String = Trt(conSSchaetz).ToUpper & " " & Trt(conSGP).ToUpper
        Dim conSBruttoTrans As String = Trt(conSSchaetz).ToUpper & " " & Trt(conSBrutto).ToUpper
        Dim conSBudgetTrans As String = Trt(conSBudget).ToUpper
        ' The MWSt title only matches with the " %" suffix appended.
        Dim conSMWStTrans As String = Trt(conSMWSt).ToUpper & " %"
        Dim conSBemerkTrans As String = Trt(conSBemerk).ToUpper
        Dim conSArtTrans As String = Trt(conSArt).ToUpper

        'für DEBUG-Zwecke 
        Dim TraceInfoDimReplaceText As Boolean = False

        ' A missing file shows no message; the function simply returns 0.
        If System.IO.File.Exists(parExcelFileName) Then
            Dim myAppObj As Object = Nothing
            Try

                ' Excel is late-bound through COM; DisplayAlerts is turned off so Excel dialogs
                ' cannot block the import or the Quit in Finally.
                myAppObj = CreateObject("Excel.Application")
                myAppObj.DisplayAlerts = False
                'hier werden die Daten gelesen und in das DB-Feld geschrieben
                Dim myWorkbook As Object = myAppObj.Workbooks.Open(parExcelFileName)
                ' Only the first worksheet is read; other sheets are ignored.
                Dim intBlattNr As Integer = 1

                With myWorkbook.Worksheets(intBlattNr)
                    Dim intAnzahlExcelRows As Integer = .UsedRange.Rows.Count
                    Dim intAnzahlExcelSpalten As Integer = .UsedRange.Columns.Count


                    Dim newKoGrpHead As New cKoKostenGrpHead
                    Dim PfadNameOhneDat As String = ""
                    Dim PfadNameOnlyDat As String = ""
                    'ermittle den Namen des übergebenen Kostengruppensystems
                    FunktionenNET.TrennLvDat(parExcelFileName, PfadNameOhneDat, PfadNameOnlyDat)
                    newKoGrpHead.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(PfadNameOnlyDat)
                    newKoGrpHead.Laden()
                    If newKoGrpHead.ID = 0 Then
                        ' Fallback matches substrings of the file name, and the first matching
                        ' branch wins. Example: "DIN276-2018.xlsx" fails every DIN276 check before
                        ' the 2018 branch and gets DIN18. An ELEMENT name keeps the earlier name,
                        ' so the reload repeats the first lookup.
                        FunktionenNET.TrennLvDat(parExcelFileName, PfadNameOhneDat, PfadNameOnlyDat)
                        If InStr(PfadNameOnlyDat, "DIN276-08") > 0 OrElse InStr(PfadNameOnlyDat, "DIN276-2008") > 0 Then
                            newKoGrpHead.Name = "DIN06"
                        ElseIf InStr(PfadNameOnlyDat, "DIN276-93") > 0 OrElse InStr(PfadNameOnlyDat, "DIN276-1993") > 0 Then
                            newKoGrpHead.Name = "DIN93"
                        ElseIf InStr(PfadNameOnlyDat, "DIN276-81") > 0 OrElse InStr(PfadNameOnlyDat, "DIN276-1981") > 0 Then
                            newKoGrpHead.Name = "DIN81"
                        ElseIf InStr(PfadNameOnlyDat, "DIN276-18") > 0 OrElse InStr(PfadNameOnlyDat, "DIN276-2018") > 0 Then
                            newKoGrpHead.Name = "DIN18"
                        ElseIf InStr(PfadNameOnlyDat, "ELEMENT") > 0 Then
                            'nix tun
                        ElseIf InStr(PfadNameOnlyDat, "AKS") > 0 Then
                            newKoGrpHead.Name = "AKS"
                        ElseIf InStr(PfadNameOnlyDat, "LB") > 0 Then
                            newKoGrpHead.Name = "LB"
                        End If
                        newKoGrpHead.Laden()
                    End If

                    'sicherstellen, dass der Import von Elementen nicht versehentlich aufgerufen wird
                    Dim bStartImport As Boolean = False
                    ' Only a loaded cost group system (ID > 0) lets the import go on; otherwise
                    ' the user is told and nothing is created.
                    If newKoGrpHead.ID > 0 Then
                        bStartImport = True
                    Else
                        'Wenn keine Kostengruppen ID gefunden wurde, dann Message und Ende
                        MsgBox(Trt("Import fehlgeschlagen, da Kostengruppenart unbekannt.") & " ('" & PfadNameOnlyDat & "')" & vbLf & Trt("Dateiname enthält keine Kostengruppeninformation!"), MsgBoxStyle.Information, Trt("Excelimport"))
                    End If

                    'Brutto oder Neuto Annahme setzen
                    Dim bisNetto As Boolean = True

                    'Vorbedingung CONST-Text aus der Definition entspricht dem der Exceltabelle 
                    If bStartImport Then

                        'als erstes Spalten Nummern aus der Exceltabelle ermitteln 
                        Dim bInhaltOk As Boolean = False
                        ' Despite its name, zeile walks the columns of header row 1. Each title is
                        ' tested against every name independently, so if a title repeats, the
                        ' rightmost column wins.
                        For zeile = 1 To intAnzahlExcelSpalten
                            Dim strUeberschrift As String = CStr(.Cells(ErsteDatenZeile, zeile).FormulaR1C1).ToUpper
                            If strUeberschrift <> "" Then
                                If strUeberschrift = conSNummerTrans Then SpaltenNummer = zeile
                                If strUeberschrift = conSBezTrans Then SpaltenBez = zeile
                                If strUeberschrift = conSDimTrans Then SpaltenDim = zeile
                                If strUeberschrift = conSMengeTrans Then SpaltenMenge = zeile
                                If strUeberschrift = conSEPTrans Then SpaltenEP = zeile
                                If strUeberschrift = conSEPfTrans Then SpaltenEPf = zeile
                                If strUeberschrift = conSEPzTrans Then SpaltenEPz = zeile

                                ' The Netto and Brutto checks accept an exact title or any title
                                ' containing the word. The rightmost matching column sets both
                                ' SpaltenGP and bisNetto; if one cell matches both checks, the
                                ' Brutto check runs last and wins.
                                If strUeberschrift = conSGPTrans Or InStr(strUeberschrift, Trt("NETTO").ToUpper) > 0 Then
                                    bisNetto = False
                                    SpaltenGP = zeile
                                End If

                                If strUeberschrift = conSBruttoTrans Or InStr(strUeberschrift, Trt("BRUTTO").ToUpper) > 0 Then
                                    bisNetto = True
                                    SpaltenGP = zeile
                                End If

                                If strUeberschrift = conSBudgetTrans Then SpaltenBudget = zeile
                                If strUeberschrift = conSMWStTrans Then SpaltenMWSt = zeile
                                If strUeberschrift = conSBemerkTrans Then SpaltenBemerk = zeile
                                If strUeberschrift = conSArtTrans Then SpaltenArt = zeile
                            End If
                        Next

                        ' Nummer, Bezeichnung, a total column and Zeilenart are required; all
                        ' other columns are optional.
                        If SpaltenNummer <> 0 And SpaltenBez <> 0 And SpaltenGP <> 0 And SpaltenArt <> 0 Then
                            bInhaltOk = True
                        Else
                            MsgBox(Trt("Falsches Exceldateiformat!!!") & vbLf & Trt("Spaltenüberschriften") & " " & Trt("fehlen") & ":" & vbLf & conSNummerTrans & "; " & conSBezTrans & "; " & conSGPTrans & "; " & conSArtTrans, MsgBoxStyle.Information, "Excelimport")
                        End If

                        If bInhaltOk Then


                            Dim newBKBNet As cKoBKBNet = Nothing


                            Dim strBKBNetBez As String = ""
                            ' Name of the new estimate: the project's standard description for the
                            ' current time, plus "aus  EXCEL".
                            strBKBNetBez = tmpKoProjekt.GetStandardBezForBKBNet(Date.Now, False) & " " & Trt("aus") & "  EXCEL"

                            ' neuKostenschaetzung creates the estimate, which is then read back as
                            ' the project's current estimate. Its ID is stored immediately so the
                            ' final recalculation runs even if the row loop stops early.
                            tmpKoProjekt.neuKostenschaetzung(newKoGrpHead.Name, strBKBNetBez, bisNetto, strWaherung, Mwst, 0, True)
                            newBKBNet = tmpKoProjekt.KoBKBNetAktuell
                            newBKBNet.Laden()
                            retBKBNetID = newBKBNet.ID

                            ' beneueEbene maps "LEVEL"n to the last node saved at outline level n.
                            ' LEVEL1 is seeded with the tree's root node, so ungrouped rows belong
                            ' to the root.
                            Dim beneueEbene As New Collection
                            Dim root = CType(newBKBNet.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
                            beneueEbene.Add(root, "LEVEL" & 1)

                            'Daten aus dem Excel einlesen und übergeben
                            For zeile = ErsteExcelZeile To intAnzahlExcelRows
                                'Ermittle den relativen Indize für den Baum
                                Dim aktDetailLevel As Integer = .Cells(zeile, SpaltenNummer).EntireRow.OutlineLevel

                                'nur Daten einlesen, wenn nicht als versteckt angegeben
                                'ansonsten ignorieren und nicht übernehmen
                                If Not CBool(.Cells(zeile, SpaltenNummer).EntireRow.Hidden) Then


                                    Dim stNummer As String = ""
                                    Dim stBez As String = ""
                                    Dim stDim As String = ""
                                    Dim dMenge As Double = 0.0
                                    Dim decEP As Decimal = 0.0#
                                    Dim decEPZuschlag As Decimal = 0.0#
                                    Dim dEPz As Double = 0.0

                                    Dim decGPSchaetz As Decimal = 0.0#
                                    Dim decGPBudget As Decimal = 0.0#
                                    Dim dMWSt As Double = Mwst
                                    Dim stBemerk As String = ""
                                    Dim stOBArtTrans As String = ""


                                    ' FormulaR1C1 returns the formula text for formula cells, so a
                                    ' computed cell reads as "=..." and numeric parsing fails.
                                    ' Only the number is trimmed.
                                    If SpaltenNummer <> 0 Then stNummer = CStr(.Cells(zeile, SpaltenNummer).FormulaR1C1).Trim
                                    If SpaltenBez <> 0 Then stBez = .Cells(zeile, SpaltenBez).FormulaR1C1
                                    If SpaltenDim <> 0 Then stDim = .Cells(zeile, SpaltenDim).FormulaR1C1
                                    ' On failure TryParse sets the target to 0. Under a German
                                    ' current culture, "1.234,5" parses to 1234.5.
                                    If SpaltenMenge <> 0 Then Double.TryParse(.Cells(zeile, SpaltenMenge).FormulaR1C1, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, dMenge)
                                    If SpaltenEP <> 0 Then Decimal.TryParse(.Cells(zeile, SpaltenEP).FormulaR1C1, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, decEP)
                                    ' The EP-Faktor value is stored in dEPz and is only used when
                                    ' a POS row is inserted.
                                    If SpaltenEPf <> 0 Then Double.TryParse(.Cells(zeile, SpaltenEPf).FormulaR1C1, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, dEPz)
                                    If SpaltenEPz <> 0 Then Decimal.TryParse(.Cells(zeile, SpaltenEPz).FormulaR1C1, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, decEPZuschlag)
                                    If SpaltenGP <> 0 Then
                                        ' These styles leave out the currency symbol and
                                        ' parentheses, so a value such as "1.234,50 €" fails and
                                        ' gives 0.
                                        Decimal.TryParse(.Cells(zeile, SpaltenGP).FormulaR1C1, Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowTrailingSign Or Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowExponent Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.CurrentCulture, decGPSchaetz)
                                        ' Development-only comparison against FunktionenNET.ToVal
                                        ' for non-formula, non-empty cells; the flag limits the
                                        ' message to one per import.
                                        If FunktionenNET.bIstEntwicklungNET() Then


                                            Dim tmpstring As String = .Cells(zeile, SpaltenGP).FormulaR1C1

                                            If InStr(tmpstring, "=") = 0 And tmpstring <> "" AndAlso (decGPSchaetz <> FunktionenNET.ToVal(tmpstring) And Not TraceInfoDimReplaceText) Then
                                                MsgBox("toVal bringt anderen Wert", MsgBoxStyle.SystemModal, "bIstEntw")
                                                TraceInfoDimReplaceText = True
                                            End If

                                        End If
                                    End If
                                    If SpaltenBudget <> 0 Then Decimal.TryParse(.Cells(zeile, SpaltenBudget).FormulaR1C1, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, decGPBudget)
                                    ' If the MWST % column exists, an empty or non-numeric cell
                                    ' makes TryParse set dMWSt to 0, so the default from Mwst only
                                    ' holds when the column is absent.
                                    If SpaltenMWSt <> 0 Then Double.TryParse(.Cells(zeile, SpaltenMWSt).FormulaR1C1, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, dMWSt)
                                    If SpaltenBemerk <> 0 Then
                                        stBemerk = .Cells(zeile, SpaltenBemerk).FormulaR1C1
                                        ' Remarks are cut to their first 255 characters.
                                        If stBemerk.Length > 255 Then stBemerk = stBemerk.Substring(0, 255)
                                    End If
                                    If SpaltenArt <> 0 Then stOBArtTrans = .Cells(zeile, SpaltenArt).FormulaR1C1


                                    ' From row 3 on, a numbered row at outline level 1 or less
                                    ' stops the loop with a message. Rows already inserted stay in
                                    ' the estimate, and it is still recalculated.
                                    If zeile > 2 And aktDetailLevel <= 1 And stNummer <> "" Then
                                        'bedeutet: Gruppierung fehlt 
                                        MsgBox(Trt("Falsches Exceldateiformat!!!") & vbLf & Trt("Gruppierung fehlt"), MsgBoxStyle.Information, "Excelimport")
                                        Exit For
                                    End If

                                    ' The first data row, and every PRO row, writes its values
                                    ' onto the root node. At outline level 1, the lookup of LEVEL0
                                    ' below fails, so such a row is not also inserted.
                                    If zeile = ErsteExcelZeile Or stOBArtTrans = "PRO" Then
                                        Dim usedProBKBDetail = CType(beneueEbene.Item("LEVEL" & 1), cKoBKBNetDetail)
                                        If Not usedProBKBDetail Is Nothing Then
                                            usedProBKBDetail.Dimension = stDim
                                            usedProBKBDetail.Menge = dMenge
                                            usedProBKBDetail.EP = decEP
                                            usedProBKBDetail.EPZuschlag = decEPZuschlag
                                            usedProBKBDetail.GPSchaetz = decGPSchaetz
                                            usedProBKBDetail.GPBudget = decGPBudget
                                            usedProBKBDetail.MWSt = dMWSt
                                            usedProBKBDetail.Bemerkung = stBemerk
                                            usedProBKBDetail.Speichern()
                                        End If
                                    End If

                                    'immer den nächf. höheren index
                                    Dim iHich As Integer = aktDetailLevel - 1
                                    Dim hich As String = "LEVEL" & iHich
                                    If beneueEbene.Contains(hich) Then
                                        Dim uebergeorbeneBZ = CType(beneueEbene.Item("LEVEL" & iHich), cKoBKBNetDetail)
                                        Dim neuesBZ As cKoBKBNetDetail = Nothing
                                        ' Zeilenart is compared exactly: LOS, BT and POS insert
                                        ' those node kinds, and any other value is treated as a
                                        ' cost group number.
                                        Select Case stOBArtTrans

                                            Case "LOS"
                                                neuesBZ = newBKBNet.insLos(uebergeorbeneBZ.ID, stNummer, stBez)
                                            Case "BT"
                                                neuesBZ = newBKBNet.insBauteil(uebergeorbeneBZ.ID, 0, 0, stNummer, stBez)
                                            Case "POS"


                                                Dim NeubussUnterID As String = ""

                                                Dim tmpDetailOBj As cKoBKBNetDetail
                                                Dim neueID As Long = 0


                                                tmpDetailOBj = newBKBNet.GetDetailWithMAXLfdNrOfParent(uebergeorbeneBZ)

                                                If Not tmpDetailOBj Is Nothing Then
                                                    Dim vorherigesBZ = tmpDetailOBj
                                                    neueID = vorherigesBZ.ID
                                                    Dim NachBZnext As cKoBKBNetDetail = newBKBNet.GetNachbarNext(vorherigesBZ)
                                                    If Not NachBZnext Is Nothing Then
                                                        Dim naechstesBZid As Long = NachBZnext.ID
                                                    End If
                                                End If

                                                ' The position is inserted under the parent with its
                                                ' number, text and EP-Faktor; every other argument
                                                ' is passed as an empty or zero value.
                                                neuesBZ = newBKBNet.insPosition(uebergeorbeneBZ.ID, 0, 0, stNummer, stBez, Nothing, "", "", "", "", "", "", "", NeubussUnterID, 0D, "", 0.0, "", Nothing, dEPz, 0.0)
                                            Case Else
                                                'hier wird eine Kostengruppe vermutet, die es zu finden gilt, um sie dann an die Stelle im bkb Tree einzubauen
                                                'über ihre KG-Nummer .
                                                'wenn gefunden,
                                                'hole Kostengruppe
                                                'hole Oberkostengruppe und füge nach, in die Nummer ist im stNummertext verborgen
                                                'hole DetailBKBNetdetail über Kostengruppendetail und füge nach
                                                Dim intKoGrpDetailID As Integer = 0
                                                ' The first cost group detail whose DINNummer equals
                                                ' the trimmed number is used; if none matches,
                                                ' neuesBZ stays Nothing and the row is ignored.
                                                For Each newKoGrpDetail As cKoKostenGrpDetail In newKoGrpHead.KoKostenGrpDetailCol
                                                    If newKoGrpDetail.DINNummer = stNummer Then
                                                        intKoGrpDetailID = newKoGrpDetail.ID
                                                        Exit For
                                                    End If
                                                Next

                                                If intKoGrpDetailID > 0 Then
                                                    ' Tree nodes are keyed "D" plus the detail ID. If no
                                                    ' node exists, indexing the empty Find result
                                                    ' throws, and the outer Catch ends the import.
                                                    Dim tmpKGtvKoGrpDetailNode As TreeNode = newKoGrpHead.TvDetailTree.Nodes.Find("D" & intKoGrpDetailID, True)(0)
                                                    ' After insertion, the new node is located by
                                                    ' scanning for a child of the same parent with the
                                                    ' same number.
                                                    newBKBNet.insKostengruppen(uebergeorbeneBZ.ID, tmpKGtvKoGrpDetailNode.Parent, CStr(intKoGrpDetailID), tmpKGtvKoGrpDetailNode.Level)

                                                    For Each tmpKoBKBDetail As cKoBKBNetDetail In newBKBNet.KoBKBNetDetailCol.Values
                                                        If tmpKoBKBDetail.ParentID = uebergeorbeneBZ.ID AndAlso tmpKoBKBDetail.Nr = stNummer Then
                                                            neuesBZ = tmpKoBKBDetail
                                                            Exit For
                                                        End If
                                                    Next

                                                End If
                                        End Select

                                        ' The row's values are copied onto the new node and saved.
                                        ' The node then replaces the LEVEL entry for its depth, so
                                        ' following deeper rows attach to it.
                                        If Not neuesBZ Is Nothing Then
                                            neuesBZ.Dimension = stDim
                                            neuesBZ.Menge = dMenge
                                            neuesBZ.EP = decEP
                                            neuesBZ.EPZuschlag = decEPZuschlag
                                            neuesBZ.GPSchaetz = decGPSchaetz
                                            neuesBZ.GPBudget = decGPBudget
                                            neuesBZ.MWSt = dMWSt
                                            neuesBZ.Bemerkung = stBemerk

                                            neuesBZ.Speichern()

                                            Dim MitKey As String = "LEVEL" & aktDetailLevel
                                            ' Collection.Add throws on an existing key, so the old
                                            ' entry at this level is removed first.
                                            If beneueEbene.Contains(MitKey) Then beneueEbene.Remove(MitKey)
                                            beneueEbene.Add(neuesBZ, MitKey)
                                        End If

                                    End If
                                End If

                            Next

                        End If
                    End If
                End With
            Catch ex As Exception
                ' Any COM or data error ends the whole import with one message; Trt is given the
                ' joined text including ex.Message.
                MsgBox(Trt("Fehler beim Erstellen des Excelobjektes bzw. falsches Exceldateiformat!!!" & vbNewLine & ex.Message), MsgBoxStyle.Critical, "KPL -> doTheExcelImport")
            Finally
                ' Runs on success and failure alike. Excel is quit and its COM object released so
                ' no Excel process stays running. With alerts off, Quit does not prompt.
                If Not myAppObj Is Nothing Then
                    myAppObj.Quit()
                    If Runtime.InteropServices.Marshal.IsComObject(myAppObj) Then Runtime.InteropServices.Marshal.ReleaseComObject(myAppObj)
                End If
                myAppObj = Nothing
            End Try
        End If

        ' Recalculation happens after Excel is released. The estimate is fetched from the project
        ' by key "K" plus its ID, and totals are recomputed with "GPSCHAETZ".
        If retBKBNetID > 0 Then
            Dim tmpKoBKBNet As cKoBKBNet = CType(parKoProjektZiel.KoBKBNetCol("K" & retBKBNetID), cKoBKBNet)
            If Not tmpKoBKBNet Is Nothing Then tmpKoBKBNet.NewCalcAll("GPSCHAETZ")
        End If

        Return retBKBNetID
    End Function
End Module
