' Builds comparison cost estimates from the summed cost-group totals of a stored version, and
' copies values from comparison columns of the detail grid into the unit price or estimate
' columns. erstelleVglSchaetzung prepares a new estimate, queries KG_tblKosSummen grouped by DIN
' or LB number, and passes the rows to addKGsToVglSchaetzung. That method rebuilds each matching
' branch of the cost-group template in the target tree and adds the amount to its leaf. The
' column-takeover handlers read the grid selection, ask for confirmation, and delegate to routines
' that write EP, and optionally DIMENSION, row by row. Both the estimate build and the takeover
' set bNoNewCalc to True during bulk writes, then reset it and run a single
' NewCalcAll("GPSCHAETZ").
Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm


#Region "Grundvariablen"




#End Region 'Grundvariablen

#Region "Vergleichsprojekte"
    ''' <summary>
    ''' Removes every row of one version from five tables in KG_Projekt.BP3DB. The four tables keyed
    ''' by VersionId are cleared first, and the KG_VersionDruck row keyed by Id is cleared last.
    ''' </summary>
    Private Sub deleteFromKG_Projekt(ByVal parVersionId As Integer)
        Dim myDBPath As String = ModBpIniNET.WinPfad("PROJEKT", False) & "KG_Projekt.BP3DB"
        ' Template with two placeholders. Each statement below calls Replace on this unchanged
        ' template, so earlier substitutions never carry over into the next statement. The integer
        ' is appended directly into the SQL text.
        Dim mySQL As String = "DELETE FROM <TABELLE> WHERE <FELD> = " & parVersionId
        Dim mySQLAkt As String = ""

        mySQLAkt = mySQL.Replace("<TABELLE>", "KG_Druckbeschreibung").Replace("<FELD>", "VersionId")
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(myDBPath, mySQLAkt)

        mySQLAkt = mySQL.Replace("<TABELLE>", "KG_tblKosDinZus").Replace("<FELD>", "VersionId")
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(myDBPath, mySQLAkt)

        mySQLAkt = mySQL.Replace("<TABELLE>", "KG_tblKosSummen").Replace("<FELD>", "VersionId")
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(myDBPath, mySQLAkt)

        mySQLAkt = mySQL.Replace("<TABELLE>", "KG_tblPositionen").Replace("<FELD>", "VersionId")
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(myDBPath, mySQLAkt)

        ' Here the version row is matched on its own Id column instead of VersionId.
        mySQLAkt = mySQL.Replace("<TABELLE>", "KG_VersionDruck").Replace("<FELD>", "Id")
        Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(myDBPath, mySQLAkt)
    End Sub
    ''' <summary>
    ''' Returns the ID of the newly created comparison estimate. It returns 0 when the project does
    ''' not load or when the user declines to overwrite. parVersionId selects the source rows.
    ''' parWelcherWert selects both the status word in the caption and the summed column that
    ''' supplies the amounts.
    ''' </summary>
    Private Function erstelleVglSchaetzung(ByVal parProNr As String, ByVal parNachLBoderDin As String, ByVal parBrutto As Boolean, ByVal parVersionId As Integer, ByVal parBezugsgroesse As String, ByVal parBezugsgroessenwert As Double, ByVal parWelcherWert As String) As Integer
        Dim myId As Integer = 0
        Dim lngVersionId As Integer = parVersionId

        Dim myKoPro As New cKoProjekt
        myKoPro.ProNr = parProNr
        ' Loads with the filter bVergl=-1. An ID of 0 afterwards means nothing was loaded, and the
        ' function returns 0.
        myKoPro.LadenTyp = "bVergl=-1"
        myKoPro.Laden()

        If myKoPro.ID = 0 Then
            Return myId
        End If

        ' Set to True when an estimate with the same NachLBoderDIN and bVergl = -1 already exists.
        ' In that case the user is asked before anything is replaced.
        Dim kannNeuAngelegtWerden As Boolean = False
        Dim doIt As Boolean 'False

        For Each vorhandeneKaBKB As cKoBKBNet In myKoPro.KoBKBNetCol
            If vorhandeneKaBKB.NachLBoderDIN = parNachLBoderDin And vorhandeneKaBKB.bVergl = -1 Then
                kannNeuAngelegtWerden = True
                Exit For
            End If
        Next

        ' doIt starts as True, so creation continues without a prompt when no matching estimate
        ' exists. A YesNo box returns only Yes or No.
        doIt = True
        If kannNeuAngelegtWerden Then
            Dim result As MsgBoxResult = 0
            result = MsgBox(Trt("Vergleichsprojekt existiert bereits !!!") & vbCrLf & Trt("Überschreiben ?"), MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, Trt("Vergleichsprojekt erstellen"))

            Select Case result
                Case MsgBoxResult.Yes
                    doIt = True
                Case MsgBoxResult.No
                    doIt = False
            End Select
        End If

        If doIt = False Then
            Return myId
        End If

        ' Every matching old estimate is loaded and deleted, not only the first. Each is passed as
        ' "K" followed by its ID.
        If kannNeuAngelegtWerden Then
            For Each alteKaBKB As cKoBKBNet In myKoPro.KoBKBNetCol
                If alteKaBKB.NachLBoderDIN = parNachLBoderDin And alteKaBKB.bVergl = -1 Then
                    alteKaBKB.Laden()

                    myKoPro.delKostenschaetzung("K" & alteKaBKB.ID, True)
                End If
            Next

        End If

        Dim myStatus As String = ""
        ' Maps the value code to a status caption. For example, "LA" becomes "Auftrag". Unknown
        ' codes fall back to "LV", the same fallback the column selection below uses.
        Select Case parWelcherWert
            Case "LV"
                myStatus = "LV"
            Case "LA"
                myStatus = "Auftrag"
            Case "RP"
                myStatus = "Rechnungsprüfung"
            Case "KA"
                myStatus = "aktueller Kostenstand"
            Case Else
                myStatus = "LV"
        End Select

        Dim myKaBKB As cKoBKBNet = Nothing
        Dim myMWSTSatz As Double = GetMWSTSatz(myKoPro.ProNr)


        ' Creates the estimate with the caption "<status> Vergleichsprojekt <grouping>" and the
        ' project's VAT rate. The estimate is then read back through KoBKBNetAktuell and treated
        ' as the new one.
        myKoPro.neuKostenschaetzung(parNachLBoderDin, Trt(myStatus) & " " & Trt("Vergleichsprojekt") & " " & parNachLBoderDin, False, "EUR", myMWSTSatz,
                                    -1, True)
        myKaBKB = myKoPro.KoBKBNetAktuell
        myKaBKB.Laden()


        ' The ID is taken after Laden, and it is the value returned to the caller.
        myId = myKaBKB.ID

        'Die Kenngrößen alle löschen
        For Each myKaBKBNetKenngroessen As cKoBKBNetKenngroessen In myKaBKB.KoBKBNetKenngroessenCol
            ' Every nonzero quantity is set to 0 and its MengeKZ flag cleared. Only changed
            ' entries are saved. MassenLoeschenAlleKenngroessen then runs on the whole estimate.
            If myKaBKBNetKenngroessen.Menge <> 0 Then
                myKaBKBNetKenngroessen.Menge = 0

                If myKaBKBNetKenngroessen.MengeKZ Then
                    myKaBKBNetKenngroessen.MengeKZ = False
                End If

                myKaBKBNetKenngroessen.Speichern()
            End If
        Next

        myKaBKB.MassenLoeschenAlleKenngroessen()

        Dim mengeFound As Boolean = False
        'Jetzt die Kenngrößen für die Baumaßnahme setzen
        For Each myKaBKBNetKenngroessen As cKoBKBNetKenngroessen In myKaBKB.KoBKBNetKenngroessenCol
            ' Only the first key figure whose Kuerzel equals parBezugsgroesse receives the value,
            ' and only when the value is greater than 0. A value of 0 or below leaves all
            ' quantities at 0.
            If myKaBKBNetKenngroessen.KoKenngroessenKuerzel = parBezugsgroesse And parBezugsgroessenwert > 0 Then
                mengeFound = True
                myKaBKBNetKenngroessen.Menge = parBezugsgroessenwert
                myKaBKBNetKenngroessen.Speichern()
                Exit For
            End If
        Next

        'Jetzt kopieren
        Dim tabKaProjekt As List(Of Hashtable) = Nothing
        Dim dbPath As String = ModBpIniNET.WinPfad("PROJEKT", False) & "KG_Projekt.BP3DB"
        Dim lbOderNichtLb As String = "sDin"
        ' LB-based groupings are summed by sLB and all others by sDin. Both are aliased to SDIN,
        ' so addKGsToVglSchaetzung reads row("SDIN") either way.
        If myKaBKB.NachLBoderDIN.StartsWith("LB") Then
            lbOderNichtLb = "sLB"
        End If
        Dim mySql As String
        ' The uppercase aliases match the uppercase column names chosen for parWelcherWert below.
        ' Those names serve as keys into the row hashtables.
        mySql = "SELECT " & lbOderNichtLb & " AS SDIN, SUM(cyGPSchaetz) AS CYGPSCHAETZ, SUM(cyGPGes) AS CYGPGES, SUM(cyAngGPGes) AS CYANGGPGES, SUM(cyGPRechGes) AS CYGPRECHGES " _
            & ", SUM(cyGPKS) AS CYGPKS "
        mySql = mySql & "FROM KG_tblKosSummen "
        mySql = mySql & "WHERE VersionId = " & lngVersionId & " "
        ' Rows with an empty or NULL group number are excluded. Grouping merges duplicates: two
        ' rows for 330 with 100 and 50 become one row of 150.
        mySql = mySql & "AND NOT (" & lbOderNichtLb & " = '' OR " & lbOderNichtLb & " IS NULL) "
        mySql = mySql & "GROUP BY " & lbOderNichtLb & " "
        mySql = mySql & "ORDER BY " & lbOderNichtLb & " "

        tabKaProjekt = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(dbPath, mySql)

        Dim mySpaltenOfRecordset As String = ""
        ' LV maps to CYGPGES, LA to CYANGGPGES, RP to CYGPRECHGES and KA to CYGPKS. Any other code
        ' falls back to CYGPGES. CYGPSCHAETZ is queried but never selected here.
        Select Case parWelcherWert
            Case "LV"
                mySpaltenOfRecordset = "cyGPGes".ToUpper
            Case "LA"
                mySpaltenOfRecordset = "cyAngGPGes".ToUpper
            Case "RP"
                mySpaltenOfRecordset = "cyGPRechGes".ToUpper
            Case "KA"
                mySpaltenOfRecordset = "cyGPKS".ToUpper
            Case Else
                mySpaltenOfRecordset = "cyGPGes".ToUpper
        End Select

        ' Suppresses recalculation while many nodes are inserted and priced. After the flag is
        ' reset, one full NewCalcAll rebuilds the totals.
        myKaBKB.bNoNewCalc = True
        Me.addKGsToVglSchaetzung(tabKaProjekt, mySpaltenOfRecordset, myKaBKB)
        myKaBKB.bNoNewCalc = False
        myKaBKB.NewCalcAll("GPSCHAETZ", False)


        Return myId
    End Function
    '                                                                                        parSpaltenOfRecordset ist z.b.: cyGPSchaetz   
    '                                                                                        parKGProjektRecordsetQuelle  enthält spaltenArt und cyGPSchaetz
    Private Sub addKGsToVglSchaetzung(ByVal parKGProjektRecordsetQuelle As List(Of Hashtable), ByVal parSpaltenOfRecordset As String, ByVal parBKBNetZiel As cKoBKBNet)
        ' Diagnostic message shown only when IsDesignNET is true.
        If IsDesignNET() Then
            MsgBox("Hier anlegen der KGs für Vergleichsschaetzung: '" & parBKBNetZiel.Bezeichnung & "'; KoID: " & parBKBNetZiel.ID & "; KGArt: '" & parBKBNetZiel.NachLBoderDIN & "'; ProjektNr: '" & parBKBNetZiel.KoProjektParent.ProNr & "'; ProjektID: " & parBKBNetZiel.KoProjektParent.ID, MsgBoxStyle.Information + MsgBoxStyle.SystemModal)
        End If

        With parKGProjektRecordsetQuelle
            'Kostengruppenart rausholen aus der Quelle

            Dim kaBKBHead As New cKoKostenGrpHead
            ' The template header is loaded by the same name as the target's NachLBoderDIN. An ID
            ' of 0 shows a message and returns before anything is created.
            kaBKBHead.Name = parBKBNetZiel.NachLBoderDIN
            kaBKBHead.Laden()

            If kaBKBHead.ID = 0 Then
                MsgBox(Trt("Kostengruppenart nicht vorhanden !!!") & " '" & parBKBNetZiel.NachLBoderDIN & "' " & vbCrLf & Trt("Vergleichsschätzung erstellen nicht möglich !!!"), MsgBoxStyle.SystemModal, Trt("Erstellen Vergleichsschätzung"))
                Exit Sub
            End If

            Dim mySpaltenAusKGProjekt As String = parSpaltenOfRecordset
            ' Several source columns may be passed separated by ";". A single name yields an array
            ' of length 1 and uses direct lookup.
            Dim mySpaltenAusKGProjektArr() As String = mySpaltenAusKGProjekt.Split(";")
            Dim hasMultiColumnMode As Boolean = False
            If (mySpaltenAusKGProjektArr.Length > 1) Then
                hasMultiColumnMode = True
            End If

            Dim vglInvestitionsurmme As Decimal = 0
            Dim totalGPSchaetz As New Microsoft.VisualBasic.Collection
            For Each row As Hashtable In parKGProjektRecordsetQuelle
                Dim myGPSchaetz As Decimal = 0

                ' In multi-column mode the row amount is the largest value, starting from 0.
                ' Columns holding 120, -30 and 200 give 200. If every value is 0 or negative, the
                ' amount stays 0 and the row is skipped.
                If hasMultiColumnMode = True Then
                    For Each oneColumn As String In mySpaltenAusKGProjektArr
                        Dim gpSchaetz As Decimal = 0
                        gpSchaetz = row(oneColumn)
                        If myGPSchaetz < gpSchaetz Then
                            myGPSchaetz = gpSchaetz
                        End If
                    Next
                Else
                    myGPSchaetz = row(mySpaltenAusKGProjekt)

                End If


                Dim kgDinKGPro As String = row("SDIN").ToString


                If myGPSchaetz <> 0 Then 'nur dann anlegen, wenn GP ungleich 0 => sonst versteckt er sich eh
                    ' Holds the ID of the first template detail whose DINNummer equals the row's
                    ' number. It stays 0 when none matches.
                    Dim myKgDetailIdOfVorlageNode As Long = 0
                    For Each kaBKBHeadDetail As cKoKostenGrpDetail In kaBKBHead.KoKostenGrpDetailCol
                        If kgDinKGPro = kaBKBHeadDetail.DINNummer Then
                            myKgDetailIdOfVorlageNode = kaBKBHeadDetail.ID
                            Exit For
                        End If
                    Next

                    If myKgDetailIdOfVorlageNode <> 0 Then


                        Dim myKAPositions As TreeNode
                        ' Descent in the target tree starts at its root node.
                        myKAPositions = parBKBNetZiel.TvDetailTree.Nodes(0)
                        Dim myKaBKBCache As TreeNode

                        Dim myKGIdPath As String = myKgDetailIdOfVorlageNode.ToString
                        Dim myKGDINPath As String = kgDinKGPro
                        ' Template nodes are cached under the key "D" followed by the detail ID.
                        myKaBKBCache = kaBKBHead.TvDetailTreeNodeCache("D" & myKGIdPath)

                        'alle parents holen, die für diesen Node in der kaBKB stehen:
                        Do Until myKaBKBCache.Name = "MYROOT"
                            ' Climbs to MYROOT and appends each ancestor's ID and DIN, so both
                            ' paths run leaf first. For example, leaf 331 under 330 under 300
                            ' gives the DIN path "331;330;300" and an ID path in the same order.
                            myKaBKBCache = myKaBKBCache.Parent

                            If myKaBKBCache.Name = "MYROOT" Then
                                Exit Do
                            Else
                                Dim KgrDetail As cKoKostenGrpDetail = CType(myKaBKBCache.Tag, cKoKostenGrpDetail)
                                myKGIdPath = myKGIdPath & ";" & KgrDetail.ID
                                myKGDINPath = myKGDINPath & ";" & KgrDetail.DINNummer
                            End If
                        Loop

                        Dim collKGIdsArr() As String = myKGIdPath.Split(";")
                        Dim collKGDinsArr() As String = myKGDINPath.Split(";")
                        ' Runs from the top ancestor (the highest index) down to the leaf (index
                        ' 0), moving one level deeper in the target tree on each step.
                        For idx As Integer = collKGIdsArr.GetUpperBound(0) To 0 Step -1
                            Dim myCollKGId As Integer = 0
                            Integer.TryParse(collKGIdsArr(idx), myCollKGId)
                            Dim myCollKGDin As String = collKGDinsArr(idx)

                            Dim hasFound1 As Boolean = False
                            Dim myKaPoDetail As cKoBKBNetDetail = Nothing
                            ' A child of the current target node matches when its Nr equals the
                            ' DIN at this level.
                            For Each myKaPoNode As TreeNode In myKAPositions.Nodes
                                myKaPoDetail = myKaPoNode.Tag

                                If myCollKGDin = myKaPoDetail.Nr Then
                                    myKAPositions = myKaPoNode
                                    hasFound1 = True
                                    Exit For
                                End If
                            Next

                            ' Missing level: insKostengruppen inserts the template detail under
                            ' the current target node. It receives the parent's detail ID, the
                            ' template parent node, the ID as text and the template level. The
                            ' children are then scanned again to step into the new node.
                            If hasFound1 = False Then
                                Dim myKaBKBDetail As cKoBKBNetDetail = myKAPositions.Tag
                                Dim myKgTreeNodeOfKAPos As TreeNode = kaBKBHead.TvDetailTreeNodeCache("D" & myCollKGId)
                                Dim myKaPoLevel As Integer = myKgTreeNodeOfKAPos.Level
                                Dim myKAPosOfNode As TreeNode = myKgTreeNodeOfKAPos.Parent
                                parBKBNetZiel.insKostengruppen(myKaBKBDetail.ID, myKAPosOfNode, myCollKGId.ToString, myKaPoLevel)

                                For Each myKaPoNode As TreeNode In myKAPositions.Nodes
                                    Dim neuerKaPoDetail As cKoBKBNetDetail = myKaPoNode.Tag

                                    If myCollKGDin = neuerKaPoDetail.Nr Then
                                        myKAPositions = myKaPoNode
                                        Exit For
                                    End If
                                Next
                            End If

                            'Wenn das der letzte/unterste Node ist, dann: GP anpassen
                            If idx = 0 Then
                                ' The amount is added rather than assigned, so several source rows
                                ' that map to the same leaf accumulate. WertChanged is set before
                                ' Speichern.
                                Dim myKaBkbDetail As cKoBKBNetDetail = myKAPositions.Tag

                                myKaBkbDetail.GPSchaetz += myGPSchaetz
                                myKaBkbDetail.WertChanged = True
                                myKaBkbDetail.Speichern()
                            End If
                        Next

                    Else
                        ' Numbers with no template match are kept in a keyed Collection. An
                        ' existing value cannot be changed in place, so it is read, increased,
                        ' removed and re-added under the same key. For example, 100 and then 50
                        ' for one number leaves 150.
                        If Not totalGPSchaetz.Contains(kgDinKGPro) Then
                            'Den allerersten Wert zuweisen
                            Dim myGPSchaetzGrp As Decimal = 0
                            myGPSchaetzGrp = myGPSchaetz

                            totalGPSchaetz.Add(myGPSchaetzGrp, kgDinKGPro)
                        Else
                            Dim myGPSchaetzGrp As Decimal = totalGPSchaetz(kgDinKGPro)

                            myGPSchaetzGrp += myGPSchaetz

                            totalGPSchaetz.Remove(kgDinKGPro)

                            totalGPSchaetz.Add(myGPSchaetzGrp, kgDinKGPro)
                        End If
                    End If
                End If

            Next

            If vglInvestitionsurmme <> 0 Then
                Dim myCnt As Integer = totalGPSchaetz.Count()
            End If


            Dim kaPositions As TreeNode

            kaPositions = parBKBNetZiel.TvDetailTree.Nodes(0)

            ' After all inserts, the recursive correction pass runs from the root for the
            ' GPSCHAETZ value.
            berichtigeSchaetzungNachErstellungRekursiv(kaPositions, "GPSCHAETZ")
        End With
    End Sub

    ''' <summary>
    ''' The range defaults to the current row with no prompt. A multi-row selection asks for
    ''' confirmation, and the wording depends on whether averaging is active. Answering No aborts
    ''' before anything is written.
    ''' </summary>
    Private Sub mnuSpalteAlsEPUebernehmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpalteAlsEPUebernehmen.Click
        With C1FlexGridClassicDetail

            Dim vonRow As Integer = .Row
            Dim bisRow As Integer = .Row

            Dim Col1 As Integer = 0
            Dim Col2 As Integer = 0
            Dim Row1 As Integer = 0
            Dim Row2 As Integer = 0
            ' Only the selection's rows are used. The target column is always the current column,
            ' read later in spalteAlsEPUebernehmen.
            .GetSelection(Row1, Col1, Row2, Col2)
            If Row1 <> Row2 Then
                vonRow = Row1
                bisRow = Row2

                If takeMittelwertDerVergleichsprojekte Then
                    Dim res As MsgBoxResult = MsgBox(Trt("Es wird der Mittelwert der kompletten Selektion als EP übernommen. Fortfahren?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("Mittelwert als EP übernehmen"))

                    If res = MsgBoxResult.No Then
                        Exit Sub
                    End If
                Else
                    Dim res As MsgBoxResult = MsgBox(Trt("Es wird der Wert der aktuellen Spalte der kompletten Selektion als EP übernommen. Fortfahren?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("Mittelwert als EP übernehmen"))

                    If res = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

            Else
                vonRow = .Row
                bisRow = .Row
            End If

            spalteAlsEPUebernehmen(takeMittelwertDerVergleichsprojekte, vonRow, bisRow)
        End With


    End Sub
    ''' <summary>
    ''' Runs only when the current column key starts with $GPSCHAETZVGL. For each visible row in the
    ''' range, the cell value, or the average of all comparison columns, is written to EP.
    ''' flexDetailAfterEdit then processes the cell as if the user had edited it.
    ''' </summary>
    Private Sub spalteAlsEPUebernehmen(ByVal parMittelwert As Boolean, ByVal parVonRow As Integer, ByVal parBisRow As Integer)
        Dim kaBKB As cKoBKBNet = modGlobal.KoProjektAktuell.KoBKBNetAktuell

        With C1FlexGridClassicDetail
            If Not .ColKey(.Col).StartsWith("$GPSCHAETZVGL") Then Exit Sub

            Dim colsStr As String = ""

            If parMittelwert Then
                For i As Integer = .FixedCols To .Cols - 1
                    If .ColKey(i).StartsWith("$GPSCHAETZVGL") Then
                        colsStr &= i.ToString & ","
                    End If
                Next
            Else
                colsStr = .Col.ToString
            End If
            ' Strips the trailing comma from the average list. For example, columns 7 and 9 give
            ' "7,9," and then "7,9". The single-column form has no comma.
            If colsStr.EndsWith(",") Then colsStr = colsStr.Substring(0, colsStr.Length - 1)

            kaBKB.bNoNewCalc = True

            For row As Integer = parVonRow To parBisRow
                ' Hidden rows are skipped here. The estimate-value variant does not skip them.
                If .RowHidden(row) Then Continue For

                Dim ep As Decimal = 0
                ' Text that is not a number counts as 0. In average mode this parsed value is
                ' replaced by the mean.
                If Not Decimal.TryParse(.TextMatrix(row, .Col), ep) Then
                    ep = 0
                End If

                If parMittelwert Then
                    ep = Me.getMittelwertOfColsNoCountZeros(colsStr, row)
                End If

                ' A zero value, including unparsable text, leaves that row's EP unchanged.
                If ep = 0 Then Continue For

                .TextMatrix(row, .ColIndex("EP")) = ep.ToString
                flexDetailAfterEdit(row, .ColIndex("EP"), False, True)

            Next

            ' Recalculation is re-enabled and runs once for the whole estimate, then the grid is
            ' redrawn.
            kaBKB.bNoNewCalc = False
            kaBKB.NewCalcAll("GPSCHAETZ", False)
            RefreshFlex(True)

        End With

    End Sub
    ''' <summary>
    ''' Same selection and confirmation flow as the EP handler, but it delegates to the
    ''' estimate-value routine.
    ''' </summary>
    Private Sub mnuSpalteAlsSchaetzwertUebernehmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpalteAlsSchaetzwertUebernehmen.Click
        With C1FlexGridClassicDetail

            Dim vonRow As Integer = .Row
            Dim bisRow As Integer = .Row

            Dim Col1 As Integer = 0
            Dim Col2 As Integer = 0
            Dim Row1 As Integer = 0
            Dim Row2 As Integer = 0
            .GetSelection(Row1, Col1, Row2, Col2)
            If Row1 <> Row2 Then
                vonRow = Row1
                bisRow = Row2

                If takeMittelwertDerVergleichsprojekte Then
                    Dim res As MsgBoxResult = MsgBox(Trt("Es wird der Mittelwert der kompletten Selektion als Schätzwert übernommen. Fortfahren?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("Mittelwert als EP übernehmen"))

                    If res = MsgBoxResult.No Then
                        Exit Sub
                    End If
                Else
                    Dim res As MsgBoxResult = MsgBox(Trt("Es wird der Wert der aktuellen Spalte der kompletten Selektion als Schätzwert übernommen. Fortfahren?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("Mittelwert als EP übernehmen"))

                    If res = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

            Else
                vonRow = .Row
                bisRow = .Row
            End If

            spalteAlsSchaetzwertUebernehmen(takeMittelwertDerVergleichsprojekte, vonRow, bisRow)
        End With

    End Sub
    ''' <summary>
    ''' Works like the EP routine but can also set the row's dimension. This happens when the
    ''' current estimate has a key figure whose Kuerzel matches the column header. Hidden rows are
    ''' not skipped here.
    ''' </summary>
    Private Sub spalteAlsSchaetzwertUebernehmen(ByVal parMittelwert As Boolean, ByVal parVonRow As Integer, ByVal parBisRow As Integer)
        Dim kaBKB As cKoBKBNet = modGlobal.KoProjektAktuell.KoBKBNetAktuell

        With C1FlexGridClassicDetail
            If Not .ColKey(.Col).StartsWith("$GPSCHAETZVGL") Then Exit Sub

            Dim colsStr As String = ""

            If parMittelwert Then
                For i As Integer = .FixedCols To .Cols - 1
                    If .ColKey(i).StartsWith("$GPSCHAETZVGL") Then
                        colsStr &= i.ToString & ","
                    End If
                Next
            Else
                colsStr = .Col.ToString
            End If
            If colsStr.EndsWith(",") Then colsStr = colsStr.Substring(0, colsStr.Length - 1)

            ' The key figure is the header text before "/". For example, "BGF / EUR" gives "BGF".
            ' The header must contain "/", because IndexOf returns -1 otherwise and Substring then
            ' raises an exception.
            Dim kenngroesse As String = .TextMatrix(0, .Col)
            Dim idx As Integer = kenngroesse.IndexOf("/")
            kenngroesse = kenngroesse.Substring(0, idx).Trim

            Dim hasObjektKenngroesse As Boolean = False
            For Each kenngrObj As cKoBKBNetKenngroessen In kaBKB.KoBKBNetKenngroessenCol
                If kenngrObj.KoKenngroessenKuerzel = kenngroesse Then
                    hasObjektKenngroesse = True
                    Exit For
                End If
            Next

            kaBKB.bNoNewCalc = True
            For row As Integer = parVonRow To parBisRow

                Dim EP As Decimal = 0
                If Not Decimal.TryParse(.TextMatrix(row, .Col), EP) Then
                    EP = 0
                End If

                If parMittelwert Then
                    EP = getMittelwertOfColsNoCountZeros(colsStr, row)
                End If

                If EP = 0 Then Continue For

                ' For each row, DIMENSION is written and processed before EP is written and
                ' processed.
                If hasObjektKenngroesse Then
                    .TextMatrix(row, .ColIndex("DIMENSION")) = kenngroesse
                    flexDetailAfterEdit(row, .ColIndex("DIMENSION"), False, True)
                End If

                .TextMatrix(row, .ColIndex("EP")) = EP.ToString
                flexDetailAfterEdit(row, .ColIndex("EP"), False, True)

            Next

            kaBKB.bNoNewCalc = False
            kaBKB.NewCalcAll("GPSCHAETZ", False)
            RefreshFlex(True)

        End With
    End Sub
    ''' <summary>
    ''' Averages the nonzero numeric cells of the listed columns in one row. Zero and unparsable
    ''' cells are left out of both the sum and the count. Cells 100, 0 and 200 give 300 / 2 = 150.
    ''' </summary>
    Private Function getMittelwertOfColsNoCountZeros(ByVal parSpaltenGPSCHAETZVGLIdxeSepByKomma As String, ByVal parAktRow As Integer) As Decimal
        Try
            With C1FlexGridClassicDetail
                Dim MW_SummeGesamt As Double = 0
                Dim MW_SummeInsgesamtVorhanden As Double = 0


                'mittelwert:
                Dim idxeStrArr() As String = parSpaltenGPSCHAETZVGLIdxeSepByKomma.Split(",")

                For Each idx As String In idxeStrArr
                    Dim idxSpalte As Integer = 0
                    If Integer.TryParse(idx, idxSpalte) Then
                        Dim myWert As Decimal = 0
                        If Decimal.TryParse(.TextMatrix(parAktRow, idxSpalte), myWert) Then

                            If myWert <> 0 Then
                                MW_SummeInsgesamtVorhanden += 1
                                MW_SummeGesamt += myWert
                            End If
                        End If
                    End If
                Next
                ' With no counted cell, the divisor becomes 1, so the result is 0 instead of a
                ' division by zero.
                If MW_SummeInsgesamtVorhanden = 0 Then MW_SummeInsgesamtVorhanden = 1
                Dim mittelWert As Decimal = MW_SummeGesamt / MW_SummeInsgesamtVorhanden
                Return mittelWert

            End With

        Catch ex As Exception
            ' Any exception during reading or conversion yields 0, which callers treat as "leave
            ' the row unchanged".
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Does nothing when no current project or estimate exists. Element-based estimates are refused
    ''' with a message, and any other current estimate is printed.
    ''' </summary>
    Private Sub mnuSchnelldruckInvestitionsgenehmigung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSchnelldruckInvestitionsgenehmigung.Click
        If Not modGlobal.KoProjektAktuell Is Nothing Then
            If Not modGlobal.KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                If modGlobal.KoProjektAktuell.KoBKBNetAktuell.IsSchaetzungNachELEMENTE Then
                    MsgBox(Trt("Bitte positionieren Sie sich auf eine Schätzung nach LB bzw.KG"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Investitionsgenehmigung"))
                    Exit Sub
                End If

                doSchnelldruckInvestitionsgenehmigung(modGlobal.KoProjektAktuell.KoBKBNetAktuell)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs only in the cost-estimate view with a current project and estimate. All dialog settings
    ''' are copied into local variables before the dialog is closed.
    ''' </summary>
    Private Sub mnuSchaetzpreisanpassung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSchaetzpreisanpassung.Click
        Try
            If bIsKostenschaetzungView AndAlso Not modGlobal.KoProjektAktuell Is Nothing AndAlso Not modGlobal.KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                Dim frmPreise As New frmPreiseAendern
                frmPreise.Bemerkung = Trt("Preisanpassung") & " " & Trt("am") & ": " & Date.Now.ToShortDateString
                frmPreise.ShowDialog()
                If frmPreise.OkPressed Then
                    Dim tmpPreisGewinnung As Integer = frmPreise.PreisGewinnung
                    Dim tmpPreisspalte As Short = frmPreise.Preisspalte
                    Dim tmpBezugsdatum As String = frmPreise.Bezugsdatum
                    Dim tmpIndexpreisAusStamm As Boolean = frmPreise.IndexpreisAusStamm
                    ' -1 means no rounding. The dialog value is used only when rounding is
                    ' checked.
                    Dim tmpRundung As Integer = -1
                    If frmPreise.PreisRundung Then
                        tmpRundung = frmPreise.PreisRundungValue
                    End If
                    Dim tmpGesamteSchaetzung As Boolean = frmPreise.GesamteSchaetzung
                    ' Converts the percentage into a factor: 5 gives 1.05 and -10 gives 0.9.
                    Dim tmpPrzSatzZuAb As Double = (100 + frmPreise.PrzSatzZuAb) / 100
                    Dim tmpTextPosition As String = ""
                    Dim tmpTextPositionWhere As Byte = 0
                    ' The remark text and where it goes are passed only when the dialog asks to
                    ' store the text. Otherwise an empty text and 0 are passed.
                    If frmPreise.TextInBemerkungSpeichern Then
                        tmpTextPosition = frmPreise.Bemerkung
                        tmpTextPositionWhere = frmPreise.TextBemerkungWo
                    End If

                    frmPreise.Close()

                    StartCursorAnimation(False)

                    ' Runs the adjustment exactly once.
                    For x As Integer = 1 To 1
                        doThePreisAnpassung(tmpPreisGewinnung, tmpGesamteSchaetzung, tmpPrzSatzZuAb, tmpPreisspalte, tmpBezugsdatum, tmpIndexpreisAusStamm, tmpRundung, tmpTextPosition, tmpTextPositionWhere, False)
                    Next x

                End If

                frmPreise.Close()
                frmPreise.Dispose()
            End If
        Catch ex As Exception
            ' Any exception is reported with its message. The Finally block still ends the cursor
            ' animation, and it also runs when the guard condition is false.
            MsgBox(Trt("Falsche Positionierung!") & vbCrLf & "mnuSchaetzpreisanpassung_Click: " & ex.Message, MsgBoxStyle.Information + MsgBoxStyle.SystemModal)
        Finally
            EndCursorAnimation()
        End Try

    End Sub
    ''' <summary>
    ''' When the tree receives focus, the type-to-search helper is bound to it with an empty buffer
    ''' and FromBeginning set to False, and its timer is started.
    ''' </summary>
    Private Sub tvProjekte_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvProjekte.Enter
        clsSearchInTreeView.TreeView = tvProjekte
        clsSearchInTreeView.ClearBuffer()
        clsSearchInTreeView.FromBeginning = False
        clsSearchInTreeView.StartTimer()
    End Sub
#End Region

End Class
