' Converts one stored calculation's element list into a new element-based cost estimate of its
' project. ConvertEleKalk checks that the project and calculation exist and belong together, then
' reads the calculation's element records from the project's .BP3EK file, sorted by parent key. It
' creates and loads a new estimate and hands the records to ConvertDetailsRecursiv under the
' estimate's root detail. ConvertDetailsRecursiv walks the flat record list as a tree: for each
' record whose HierParentKey names the current parent, it inserts a detail chosen by BechKZ and,
' for elements, work packages and components, recurses with that record's HierKey. The progress
' form is pumped and polled for abort at each recursive call, and an abort unwinds all levels.
Imports Qualevia.Allgemein.DB

''' <summary>
''' Modul enthält Funktionen zum Konvertieren von Kalkulationselementen in BKBNet-Elemente
''' </summary>
Module modELEOld2ELENew
    ''' <summary>
    ''' Konvertiert ELEKalk in BKBNet
    ''' </summary>
    ''' <param name="parProjektID">Kostenplanungsprojekt</param>
    ''' <param name="parKalkulationsID">Kalkulation</param>
    ''' <param name="parOutBKBNetErstellt">Das erstellte Eleverz als cKoBKBNet-Objekt</param>
    Public Function ConvertEleKalk(ByVal parProjektID As Integer, ByVal parKalkulationsID As Integer, ByRef parOutBKBNetErstellt As cKoBKBNet, ByVal parProgressForm As frmProgress2) As Boolean

        ' Every rejected input returns False; the flag turns True only after the new estimate has
        ' been created.
        Dim blnREturn As Boolean = False

        'Eingabeparameter prüfen, laden
        '**************
        If parProjektID <= 0 Then Return blnREturn
        ' Non-positive IDs are rejected before anything is loaded.
        If parKalkulationsID <= 0 Then Return blnREturn

        'Projekt laden
        '**************
        Dim objPRJ As New cKoProjekt
        objPRJ.ID = parProjektID
        objPRJ.Laden()
        ' A non-positive ID after Laden is taken as "project not found".
        If objPRJ.ID <= 0 Then Return blnREturn

        'Kalkulation laden
        '**************
        Dim objKalk As New cBaseKalkulation
        objKalk.Id = parKalkulationsID
        objKalk.Laden()
        If objKalk.Id <= 0 Then Return blnREturn
        ' A calculation of another project is refused, so records are never copied across
        ' projects.
        If objKalk.ProjektId <> objPRJ.ID Then Return blnREturn


        'Eleverz der Kalklation laden
        '**************
        Dim strFile As String = WinPfad("KALKULATION", False) & objPRJ.ProNr & ".BP3EK"
        ' The element records are kept in a per-project file named after ProNr in the KALKULATION
        ' directory; without that file there is nothing to convert. ConvertDetailsRecursiv
        ' rebuilds the same path for the mass import.
        If UexistNet(strFile, False, True) = False Then Return blnREturn
        Dim strCriteria As String = "KalkulationsID = " & objKalk.Id.ToString
        ' Sorting by HierParentKey keeps the children of one parent next to each other, and
        ' ConvertDetailsRecursiv depends on this grouping to stop scanning a level early.
        ' Sortnumber then fixes the sibling order, which becomes the insert order.
        Dim strSort As String = "HierParentKey, Sortnumber"

        ' The criteria restrict the result to this calculation; the untyped Collection items are
        ' read as cBaseKalk_Ele in the loop of ConvertDetailsRecursiv.
        Dim objRecords As Collection = BPDBEngine.GetObjectResultColl(strFile, GetType(cBaseKalk_Ele), strCriteria, strSort, Nothing, Nothing)

        'Prüfen, ob Records 
        If objRecords.Count() < 1 Then Return blnREturn

        'BKBNet erzeugen
        '**************
        Dim strTyp As String = cKoKostenGrpHead.NachElemente
        ' The calculation number labels the new estimate; a blank number falls back to Bezeichnung
        ' with a fixed suffix appended.
        Dim strKredzeich As String = objKalk.KalkNummer
        If strKredzeich.Trim = "" Then
            strKredzeich = objKalk.Bezeichnung & " (konv. aus v4.x)"
        End If
        Dim blnArbeitsPaket As Boolean = False
        Dim objBKBNet As cKoBKBNet

        ' The new estimate gets the calculation's VAT rate and currency EUR. Only when this call
        ' reports success is the estimate fetched, loaded and filled; otherwise the function
        ' returns False and no estimate is handed out.
        If objPRJ.neuKostenschaetzung(strTyp, strKredzeich, blnArbeitsPaket, "EUR", objKalk.Mwst, 0, True) = True Then
            ' The estimate just created is read back through the project's KoBKBNetAktuell
            ' property.
            objBKBNet = objPRJ.KoBKBNetAktuell
            ' Laden must run before the next line, because the root node is read from the loaded
            ' detail tree.
            objBKBNet.Laden()

            ' The first node of TvDetailTree is taken as the root. Its Tag is cast directly to
            ' cKoBKBNetDetail, and its ID becomes the parent of every top-level record.
            Dim intRootDetailIDInserted As Integer = DirectCast(objBKBNet.TvDetailTree.Nodes.Item(0).Tag, cKoBKBNetDetail).ID

            'Default-Parent-Key setzen (PRJxxxx - ProNr)
            '**************
            Dim strAktParentHierkeyInserted As String = "PRJ" & objPRJ.ProNr

            'Eleverz konvertieren (inkl. Massenimport)
            '**************
            ConvertDetailsRecursiv(objBKBNet, objRecords, intRootDetailIDInserted, strAktParentHierkeyInserted, objPRJ.ProNr, objPRJ.ID, objKalk.Id, parProgressForm)

            ' The Boolean returned by ConvertDetailsRecursiv is not read here, so this flag and
            ' the out parameter are set after the call whether or not the user aborted.
            blnREturn = True
            ' The out parameter is written only here; on every earlier return it keeps the value
            ' the caller passed in.
            parOutBKBNetErstellt = objBKBNet
        End If


        Return blnREturn
    End Function

    ''' <summary>
    ''' Konvertiert Records und deren Unterabschnitte, Massen von EKM
    ''' </summary>
    ''' <param name="parBKBNetZiel"></param>
    ''' <param name="parRecordsKalk_Ele"></param>
    Private Function ConvertDetailsRecursiv(ByVal parBKBNetZiel As cKoBKBNet, _
                                            ByVal parRecordsKalk_Ele As Collection, _
                                            ByVal parBKBNetZielParentID As Integer, _
                                            ByVal parHierParentKey As String, _
                                            ByVal parProNr As String, _
                                            ByVal parProjektID As Integer, _
                                            ByVal parKalkulationsID As Integer, _
                                            ByVal parProgressForm As frmProgress2) As Boolean

        ' Starts as True, so a level with no matching records, or with only leaf records, reports
        ' success. It becomes False only through an abort at this level or a deeper one.
        Dim blnREturn As Boolean = True

        Dim objBKBNetDetail_Parent As cKoBKBNetDetail = DirectCast(parBKBNetZiel.KoBKBNetDetailCol.Item("D" & parBKBNetZielParentID.ToString), cKoBKBNetDetail)
        ' Marks that this parent's group of children has started; after that, the first record
        ' with another parent key ends the loop.
        Dim blnFound As Boolean = False
        ' Holds the detail inserted last at this level and is shared by all BechKZ cases. Its ID
        ' is passed to the next insert as the predecessor, with 0 before the first insert.
        ' Work-package and component inserts do not update it.
        Dim objBKBNetDetail_Insert As cKoBKBNetDetail = Nothing

        ' Counter for generated numbers of positions that have neither Nummer nor StmKey. Because
        ' it is local, it restarts for every parent: the second unnumbered position under any
        ' parent becomes "0002".
        Dim intLfdNrZufall As Integer = 0

        'DoEvents, damit sich FRM-Fortschitt updaten kann
        System.Windows.Forms.Application.DoEvents()

        'Prüfen, ob Abbrechen in FRMProgress gedrückt
        If Not parProgressForm Is Nothing AndAlso parProgressForm.Aborted = True Then
            ' Abort is polled once per call, before the loop, so it takes effect at the next
            ' recursion into a child; the False result then makes every caller leave its loop.
            blnREturn = False
            Return blnREturn
        End If

        Dim objKalkEle As cBaseKalk_Ele

        ' Every call scans the full record list from the start, because the records are only
        ' grouped by parent, not indexed by it.
        For Each objKalkEle In parRecordsKalk_Ele
            ' The comparison ignores case. At the top level, where the key is "PRJ" plus ProNr,
            ' any record whose parent key starts with PRJ matches whatever follows, so parent
            ' "PRJ100" also takes records whose parent key is "prj200".
            If objKalkEle.HierParentKey.ToUpper = parHierParentKey.ToUpper _
            OrElse (parHierParentKey.ToUpper.StartsWith("PRJ") AndAlso objKalkEle.HierParentKey.ToUpper.StartsWith("PRJ")) Then
                'nächste Ebene
                blnFound = True

                ' BechKZ selects the detail kind: E element, P position, T heading, HA_ work
                ' package, HB_ component. Any other code inserts nothing yet still counts as
                ' found. Only E, HA_ and HB_ records get their children converted.
                Select Case objKalkEle.BechKZ
                    Case "E"
                        'Konvertieren in Einzelpositionen
                        '**************
                        Dim objBKBNetDetail_Inserted As cKoBKBNetDetail = Nothing

                        ' Each optional text field is checked for Nothing and replaced by an empty
                        ' string before it is handed on.
                        Dim strTyp As String = ""
                        If Not objKalkEle.ElementTyp Is Nothing Then strTyp = objKalkEle.ElementTyp

                        Dim strStammText As String = ""
                        ' Nummer takes precedence over StmKey as stem text. An element with
                        ' neither gets an empty stem text, whereas a position gets a generated
                        ' number.
                        If Not objKalkEle.Nummer Is Nothing Then
                            strStammText = objKalkEle.Nummer
                        ElseIf Not objKalkEle.StmKey Is Nothing Then
                            strStammText = objKalkEle.StmKey
                        End If

                        Dim strKurzText As String = ""
                        If Not objKalkEle.Kurztext Is Nothing Then strKurzText = objKalkEle.Kurztext

                        ' Unlike positions, elements pass the record's three stored byte texts on
                        ' to the insert.
                        Dim bArrKomplexBeschreibung() As Byte = objKalkEle.Komplexbeschreibung
                        Dim bArrTextEnzfaltet() As Byte = objKalkEle.HinweisText
                        Dim bArrTextPreisHinweis() As Byte = objKalkEle.PreisHinweis
                        Dim strLB As String = ""
                        If Not objKalkEle.StmLBNr Is Nothing Then strLB = objKalkEle.StmLBNr
                        Dim strKG276_06 As String = ""
                        If Not objKalkEle.KG276_06 Is Nothing Then strKG276_06 = objKalkEle.KG276_06
                        Dim strLeer As String = ""
                        Dim strKG As String = ""
                        If Not objKalkEle.KG276 Is Nothing Then strKG = objKalkEle.KG276
                        Dim strKG276Alt As String = ""
                        If Not objKalkEle.KG276alt Is Nothing Then strKG276Alt = objKalkEle.KG276alt
                        Dim decPreis As Decimal = objKalkEle.Preis
                        Dim dblMenge As Double = 1
                        Dim strPosStatus As String = ""
                        If Not objKalkEle.PosStatus Is Nothing Then strPosStatus = objKalkEle.PosStatus
                        Dim strEinheit As String = ""
                        If Not objKalkEle.Einheit Is Nothing Then strEinheit = objKalkEle.Einheit
                        Dim strAuspraegung As String = ""
                        Dim colTextQuelle As New Collection
                        ' Only the areas "SIRADOS" and "DBD" set an Auspraegung and text sources;
                        ' elements of other areas are inserted with an empty Auspraegung and an
                        ' empty source collection.
                        If objKalkEle.Bereich = "SIRADOS" Then 'DBD-SICHW
                            strAuspraegung = "ELEKAT"
                            If strStammText <> "" Then
                                Dim objStammText As New cTextQuelleElKatNeu("", strStammText)
                                colTextQuelle.Add(objStammText)
                            End If
                        End If
                        If objKalkEle.Bereich = "DBD" Then
                            strAuspraegung = "DBD-KOSELE"
                            Dim strStalBau As String = objKalkEle.Stammkennung
                            ' VB string comparison treats a Nothing Stammkennung as empty here, so
                            ' a missing value skips the parsing.
                            If strStalBau <> "" Then
                                Dim arrSTLB = strStalBau.Split(" "c)
                                Dim strStlb1, strStlb2, strStlb3 As String, intSTLBParts As Integer
                                strStlb1 = ""
                                strStlb2 = ""
                                strStlb3 = ""
                                intSTLBParts = 0
                                ' Stammkennung is split at single spaces. Token 1 is cut at its
                                ' first slash into strStlb1 and strStlb2, token 3 becomes
                                ' strStlb3, tokens 0 and 2 add nothing, and the loop ends at token
                                ' 4. For example, "A 012/345 B C" gives "012", "345" and "C".
                                ' Double spaces create empty tokens and shift the positions, and a
                                ' token 1 without a slash leaves both parts empty.
                                For Each ite As String In arrSTLB
                                    Select Case intSTLBParts
                                        Case 0, 2
                                            ite.Trim()
                                        Case 1
                                            Dim strTmpStlb As String = ite.Trim()
                                            If strTmpStlb.Contains("/") = True Then
                                                strStlb1 = strTmpStlb.Substring(0, strTmpStlb.IndexOf("/"))
                                                strStlb2 = strTmpStlb.Substring(strTmpStlb.IndexOf("/") + 1)
                                            End If
                                        Case 3
                                            strStlb3 = ite.Trim()
                                        Case Else
                                            Exit For
                                    End Select
                                    intSTLBParts = intSTLBParts + 1
                                Next
                                Dim strStlbBauIdent As String = objKalkEle.StlbBauIdent
                                Dim strStlbBauIdentZusatz As String = objKalkEle.StlbBauIdentZUSATZ
                                Dim strVersionNr As String = ""

                                ' The second and third arguments are strStlb2 and then strStlb1,
                                ' so the part after the slash comes first. The fourth argument
                                ' joins a fixed prefix, strStlb3 and StlbBauIdent, with Chr(158)
                                ' between the last two.
                                Dim objDBDText As New cTextQuelleSTLBBau("DBD-BT", strStlb2, strStlb1, "DBD|STLB-Bau  " & strStlb3 & Chr(158) & strStlbBauIdent, "", "", "", "", strVersionNr)
                                colTextQuelle.Add(objDBDText)

                            End If
                        End If

                        'Innserion in BKBNet
                        '*************
                        Dim intParentDetailIDInsert As Integer = 0
                        Dim intParentDetailSubIDInsert As Integer = 0

                        ' Passes the ID of the detail this level inserted just before, so each
                        ' insert knows its predecessor; the first insert of a level passes 0.
                        If Not objBKBNetDetail_Insert Is Nothing Then
                            intParentDetailIDInsert = objBKBNetDetail_Insert.ID
                        End If

                        Dim dblGMEFaktor As Double
                        Dim dblMengeAlt As Double

                        ' These prefix tests are case-sensitive, unlike the match test above. A
                        ' parent key starting with PRJ, HA_ or HB_ means the element sits directly
                        ' under the project, a work package or a component; any other key means it
                        ' is nested in another element.
                        If parHierParentKey.StartsWith("PRJ") OrElse parHierParentKey.StartsWith("HA_") OrElse parHierParentKey.StartsWith("HB_") Then
                            'Wenn der Parent eine Baugruppe ist, dann Element als Element mit den Faktoren einfügen

                            dblGMEFaktor = 1
                            ' Here P_Faktor is kept separate as a GME factor. With Menge 10,
                            ' M_Faktor 2 and P_Faktor 3, the call gets 20 as the quantity in the
                            ' later slot, 3 as the factor, 1 in the earlier quantity slot, and the
                            ' flag True.
                            dblMenge = objKalkEle.Menge * objKalkEle.M_Faktor
                            ' Assigning only when P_Faktor is not 1 yields the same value as
                            ' assigning P_Faktor directly.
                            If objKalkEle.P_Faktor <> 1 Then dblGMEFaktor = objKalkEle.P_Faktor
                            dblMengeAlt = 1
                            Dim strVERSIONID = ""


                            objBKBNetDetail_Inserted = _
                                parBKBNetZiel.insElement(parBKBNetZielParentID, intParentDetailIDInsert, intParentDetailSubIDInsert, _
                                                         strTyp, strStammText, strKurzText, bArrKomplexBeschreibung, bArrTextEnzfaltet, bArrTextPreisHinweis, _
                                                         strLeer, strKG276_06, _
                                                         decPreis, dblMengeAlt, True, _
                                                         strPosStatus, strEinheit, dblMenge, colTextQuelle, strAuspraegung, dblGMEFaktor, strVERSIONID)

                            objBKBNetDetail_Insert = objBKBNetDetail_Inserted


                            'Massen importieren
                            '**************
                            If Not objBKBNetDetail_Inserted Is Nothing Then
                                ' Masses are imported only for elements directly under a project,
                                ' work package or component, only when the detail was created, and
                                ' only when M_MassenKZ is "1". The element's own record ID selects
                                ' its masses in the same .BP3EK file, which is read as an EKM
                                ' source.
                                If Not objKalkEle.M_MassenKZ Is Nothing AndAlso objKalkEle.M_MassenKZ = "1" Then
                                    Dim strFilePathProject As String = WinPfad("KALKULATION", False) & parProNr & ".BP3EK"
                                    Dim strDBTypSourceDefault = "EKM" 'EXTMDA, EKM oder EKMDA

                                    objBKBNetDetail_Inserted.MassenImportieren(strFilePathProject, strDBTypSourceDefault, objKalkEle.ID, parProjektID, parKalkulationsID)

                                End If

                            End If
                        Else
                            'Wenn der Verarbeitungspfad erreicht wurde, dann Menge berech-net  
                            '******************
                            dblMenge = objKalkEle.Menge * objKalkEle.M_Faktor * objKalkEle.P_Faktor
                            ' In nested elements, all three factors are multiplied into one
                            ' quantity. The same 10, 2 and 3 give 60 in the earlier slot, with 1
                            ' in both factor slots and the flag False.
                            Dim dblGMEFaktorUmgerechnet As Double = 1
                            Dim dblGMEFaktorAlt As Double = 1
                            Dim strVERSIONID = ""

                            objBKBNetDetail_Inserted = _
                                parBKBNetZiel.insElement(parBKBNetZielParentID, intParentDetailIDInsert, intParentDetailSubIDInsert, _
                                                         strTyp, strStammText, strKurzText, bArrKomplexBeschreibung, bArrTextEnzfaltet, bArrTextPreisHinweis, _
                                                         strLeer, strKG276_06, _
                                                         decPreis, dblMenge, False, _
                                                         strPosStatus, strEinheit, dblGMEFaktorUmgerechnet, colTextQuelle, strAuspraegung, dblGMEFaktorAlt, strVERSIONID)

                            ' A failed insert stores Nothing here, so the next sibling then gets
                            ' predecessor 0.
                            objBKBNetDetail_Insert = objBKBNetDetail_Inserted
                        End If

                        If Not objBKBNetDetail_Inserted Is Nothing Then
                            ' The recursion runs after both branches above, with this record's
                            ' HierKey as the new parent key and the new detail as the parent. A
                            ' False result ends this level's loop and is returned unchanged.
                            blnREturn = ConvertDetailsRecursiv(parBKBNetZiel, parRecordsKalk_Ele, objBKBNetDetail_Inserted.ID, objKalkEle.HierKey, parProNr, parProjektID, parKalkulationsID, parProgressForm)
                            If blnREturn = False Then
                                Exit For
                            End If
                        End If

                    Case "P" 'Positionsebene (Einzelposition im BKB-Netz)
                        '**************
                        Dim strStammText As String = ""
                        If Not objKalkEle.Nummer Is Nothing Then
                            strStammText = objKalkEle.Nummer
                        ElseIf Not objKalkEle.StmKey Is Nothing Then
                            strStammText = objKalkEle.StmKey
                        End If
                        'ggf. fehlende StammtextNummer generieren. Bei Kalkulation erlaubt, bei KoPla nicht
                        '********
                        If strStammText = "" Then
                            ' A missing position number is generated from the counter, padded to
                            ' four digits and prefixed "DBD" for area DBD, so the first such DBD
                            ' position under a parent becomes "DBD0001".
                            intLfdNrZufall = intLfdNrZufall + 1
                            strStammText = intLfdNrZufall.ToString.PadLeft(4, "0"c)
                            If objKalkEle.Bereich = "DBD" Then
                                strStammText = "DBD" & strStammText
                            End If
                        End If

                        Dim strKurzText As String = ""
                        If Not objKalkEle.Kurztext Is Nothing Then strKurzText = objKalkEle.Kurztext
                        ' Positions are inserted without byte texts; their text comes from the
                        ' sources collected below.
                        Dim bArrKomplexBeschreibung() As Byte = Nothing
                        Dim bArrTextEnzfaltet() As Byte = Nothing
                        Dim bArrTextPreisHinweis() As Byte = Nothing
                        Dim bArrTextPreisPosHinweis() As Byte = Nothing
                        Dim strLB As String = ""
                        If Not objKalkEle.StmLBNr Is Nothing Then strLB = objKalkEle.StmLBNr
                        Dim strBuchQuelle As String = ""
                        If Not objKalkEle.StmTextQuelle Is Nothing Then strBuchQuelle = objKalkEle.StmTextQuelle
                        Dim strBuchKennung As String = ""
                        ' The book key combines LB number and text source only when both are
                        ' present: LB "012" and source "X" give "LB:012_X". Area DBD replaces it
                        ' with "STLB-BAU" in every case.
                        If Not strLB = "" AndAlso Not strBuchQuelle = "" Then strBuchKennung = "LB:" & strLB & "_" & strBuchQuelle

                        If objKalkEle.Bereich = "DBD" Then strBuchKennung = "STLB-BAU"

                        Dim strStmKey As String = ""
                        If Not objKalkEle.StmKey Is Nothing Then strStmKey = objKalkEle.StmKey
                        Dim strKG276_06 As String = ""
                        If Not objKalkEle.KG276_06 Is Nothing Then strKG276_06 = objKalkEle.KG276_06
                        Dim strLeer As String = ""
                        Dim strKG As String = ""
                        If Not objKalkEle.KG276 Is Nothing Then strKG = objKalkEle.KG276
                        Dim strKG276Alt As String = ""
                        If Not objKalkEle.KG276alt Is Nothing Then strKG276Alt = objKalkEle.KG276alt
                        Dim strOZ As String = ""
                        Dim strLvText As String = ""
                        Dim decPreis As Decimal = objKalkEle.Preis
                        Dim dblMenge As Double = objKalkEle.Menge * objKalkEle.M_Faktor * objKalkEle.P_Faktor
                        Dim strPosStatus As String = ""
                        If Not objKalkEle.PosStatus Is Nothing Then strPosStatus = objKalkEle.PosStatus
                        Dim strEinheit As String = ""
                        If Not objKalkEle.Einheit Is Nothing Then strEinheit = objKalkEle.Einheit
                        Dim colTextQuelle As New Collection
                        ' The catalogue and LB text sources are added only when a StmKey is
                        ' present, catalogue first and LB second.
                        If Not strStmKey = "" Then
                            Dim objStammText As New cTextQuelleElKatNeu("", strStmKey)

                            Dim preisspalte As Short = 1
                            ' The price column defaults to 1 and takes the stored PreisSpalte when
                            ' that is positive; a non-zero price may then override it.
                            If objKalkEle.PreisSpalte > 0 Then preisspalte = objKalkEle.PreisSpalte

                            ' The price, rounded to two decimals away from zero, is compared with
                            ' VonPreis, MittelPreis and BisPreis rounded the same way, and the
                            ' first equal value picks column 1, 2 or 3. For example, Preis 12.345
                            ' becomes 12.35 and selects column 2 for a MittelPreis of 12.35, but
                            ' only if VonPreis differs. With no match, or with any exception in
                            ' the comparison, the previous column stays.
                            If objKalkEle.Preis <> 0 Then
                                Try
                                    Dim normalP As Decimal = Math.Round(objKalkEle.VonPreis, 2, MidpointRounding.AwayFromZero)
                                    Dim minP As Decimal = Math.Round(objKalkEle.MittelPreis, 2, MidpointRounding.AwayFromZero)
                                    Dim maxP As Decimal = Math.Round(objKalkEle.BisPreis, 2, MidpointRounding.AwayFromZero)
                                    Dim tmpP As Decimal = Math.Round(objKalkEle.Preis, 2, MidpointRounding.AwayFromZero)

                                    If normalP = tmpP Then
                                        preisspalte = 1
                                    ElseIf minP = tmpP Then
                                        preisspalte = 2
                                    ElseIf maxP = tmpP Then
                                        preisspalte = 3
                                    End If

                                Catch ex As Exception

                                End Try
                            End If

                            Dim objLTxt As New cTextQuelleLB(strLB, strLB & "_" & strBuchQuelle, objKalkEle.StmPosID, strStmKey, objKalkEle.StmSelektion, preisspalte, objKalkEle.Zeitwert)
                            colTextQuelle.Add(objStammText)
                            colTextQuelle.Add(objLTxt)
                        End If

                        ' Unlike elements, positions add the STLB-Bau source for any area whenever
                        ' Stammkennung is set, parsed by the same token rules.
                        Dim strStalBau As String = objKalkEle.Stammkennung
                        If strStalBau <> "" Then
                            Dim arrSTLB = strStalBau.Split(" "c)
                            Dim strStlb1, strStlb2, strStlb3 As String, intSTLBParts As Integer
                            strStlb1 = ""
                            strStlb2 = ""
                            strStlb3 = ""
                            intSTLBParts = 0
                            For Each ite As String In arrSTLB
                                Select Case intSTLBParts
                                    Case 0, 2
                                        ite.Trim()
                                    Case 1
                                        Dim strTmpStlb As String = ite.Trim()
                                        If strTmpStlb.Contains("/") = True Then
                                            strStlb1 = strTmpStlb.Substring(0, strTmpStlb.IndexOf("/"))
                                            strStlb2 = strTmpStlb.Substring(strTmpStlb.IndexOf("/") + 1)
                                        End If
                                    Case 3
                                        strStlb3 = ite.Trim()
                                    Case Else
                                        Exit For
                                End Select
                                intSTLBParts = intSTLBParts + 1
                            Next
                            Dim strStlbBauIdent As String = objKalkEle.StlbBauIdent
                            Dim strStlbBauIdentZusatz As String = objKalkEle.StlbBauIdentZUSATZ
                            Dim strVersionNr As String = ""

                            Dim objDBDText As New cTextQuelleSTLBBau("DBD-BT", strStlb2, strStlb1, "DBD|STLB-Bau  " & strStlb3 & Chr(158) & strStlbBauIdent, "", "", "", "", strVersionNr)
                            colTextQuelle.Add(objDBDText)

                        End If

                        'Innserion in BKBNet 
                        '*************
                        Dim intParentDetailIDInsert As Integer = 0
                        Dim intParentDetailSubIDInsert As Integer = 0
                        If Not objBKBNetDetail_Insert Is Nothing Then
                            intParentDetailIDInsert = objBKBNetDetail_Insert.ID
                        End If

                        ' The result replaces the predecessor even when it is Nothing. Positions
                        ' are leaves, so records beneath them are never converted.
                        objBKBNetDetail_Insert = parBKBNetZiel.insELEPosition(parBKBNetZielParentID, intParentDetailIDInsert, intParentDetailSubIDInsert, _
                                        strStammText, strKurzText, bArrKomplexBeschreibung, bArrTextEnzfaltet, bArrTextPreisHinweis, bArrTextPreisPosHinweis, _
                                        strLB, strLeer, strKG276_06, strKG, strKG276Alt, strOZ, strLvText, decPreis, dblMenge, strPosStatus, strEinheit, colTextQuelle, True, strBuchKennung)
                    ' Headings take only Kurztext, become the predecessor for the next sibling and
                    ' have no children converted.
                    Case "T"
                        Dim strStmPosText As String = ""
                        If Not objKalkEle.Kurztext Is Nothing Then
                            strStmPosText = objKalkEle.Kurztext
                        End If
                        Dim intParentDetailIDInsert As Integer = 0
                        Dim intParentDetailSubIDInsert As Integer = 0

                        If Not objBKBNetDetail_Insert Is Nothing Then
                            intParentDetailIDInsert = objBKBNetDetail_Insert.ID
                        End If
                        objBKBNetDetail_Insert = parBKBNetZiel.insELEUeberschrift(parBKBNetZielParentID, intParentDetailIDInsert, intParentDetailSubIDInsert, _
                                                                                  strStmPosText, Nothing)

                    ' Work packages are inserted under the current parent with number and name and
                    ' then filled recursively; they do not become the predecessor for later
                    ' siblings.
                    Case "HA_" 'Arbeitspaket
                        '**************
                        Dim objBKBNetDetail_Inserted As cKoBKBNetDetail = Nothing

                        Dim strHändler_Nummer As String = ""
                        Dim strHändler_Name As String = ""
                        If Not objKalkEle.Nummer Is Nothing Then strHändler_Nummer = objKalkEle.Nummer
                        If Not objKalkEle.Kurztext Is Nothing Then strHändler_Name = objKalkEle.Kurztext


                        objBKBNetDetail_Inserted =
                            parBKBNetZiel.insLos(parBKBNetZielParentID, strHändler_Nummer, strHändler_Name)


                        If Not objBKBNetDetail_Inserted Is Nothing Then
                            blnREturn = ConvertDetailsRecursiv(parBKBNetZiel, parRecordsKalk_Ele, objBKBNetDetail_Inserted.ID, objKalkEle.HierKey, parProNr, parProjektID, parKalkulationsID, parProgressForm)
                            If blnREturn = False Then
                                Exit For
                            End If
                        End If


                    Case "HB_"
                        '**************
                        Dim objBKBNetDetail_Inserted As cKoBKBNetDetail = Nothing

                        ' Components work like work packages but are inserted through insBauteil,
                        ' with zero passed for both predecessor IDs.
                        Dim strBauteil_Nummer As String = ""
                        Dim strBauteil_Name As String = ""
                        If Not objKalkEle.Nummer Is Nothing Then strBauteil_Nummer = objKalkEle.Nummer
                        If Not objKalkEle.Kurztext Is Nothing Then strBauteil_Name = objKalkEle.Kurztext

                        'Konvertieren in Bauteil
                        '**************
                        objBKBNetDetail_Inserted =
                            parBKBNetZiel.insBauteil(parBKBNetZielParentID, 0L, 0L, strBauteil_Nummer, strBauteil_Name)

                        If Not objBKBNetDetail_Inserted Is Nothing Then
                            blnREturn = ConvertDetailsRecursiv(parBKBNetZiel, parRecordsKalk_Ele, objBKBNetDetail_Inserted.ID, objKalkEle.HierKey, parProNr, parProjektID, parKalkulationsID, parProgressForm)
                            If blnREturn = False Then
                                Exit For
                            End If
                        End If

                End Select


            Else
                ' Once this parent's group has been read, the first record with another parent key
                ' ends the scan; records before the group starts are simply skipped.
                If blnFound = True Then
                    'letzt mögliche Ebene, wenn objKalkEle.HierKey <> parHierParentKey
                    Exit For
                End If
            End If


        Next

        ' True unless an abort was seen at this level or reported from a deeper one.
        Return blnREturn
    End Function


End Module
