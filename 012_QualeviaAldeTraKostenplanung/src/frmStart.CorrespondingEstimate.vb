' Builds a cost estimate of a different grouping type from an existing one and, for a "DIN81"
' target, moves the source's values onto the matching "DIN81" cost groups.
' erstelleKorrespondingSchaetzung asks whether elements are to be resolved, creates a new estimate
' in the source's project and copies the source into it. It then hands the value transfer to
' addKorresponding_KGsNeuMitPositionen_Akt while recalculation is held off. addDIN81_KGs reads a
' number mapping from the Ref table of DPOOL.BP3DB and walks the source's detail entries. Each
' value either goes to the end of a cost-group path built in the target tree, or is gathered into
' Los/Bauteil sums that are written as free entries before
' berichtigeSchaetzungNachErstellungRekursiv corrects the target tree.
Imports Qualevia.Allgemein.BPNET_MDIEinlesen

Imports System.Windows.Forms
Imports System.IO.Path
Imports Qualevia.Allgemein.DB
Imports Qualevia.AldeTra.BPSAPImport

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Returns the new estimate of type parNachLBoderDIN built from parBKBNetQuelle. It returns
    ''' Nothing when the source is Nothing, already has that type, has no parent project, or the
    ''' user cancels. parPropertyName is passed unchanged to
    ''' addKorresponding_KGsNeuMitPositionen_Akt.
    ''' </summary>
    Private Function erstelleKorrespondingSchaetzung(ByVal parBKBNetQuelle As cKoBKBNet, ByVal parNachLBoderDIN As String, ByVal parPropertyName As String) As cKoBKBNet
        erstelleKorrespondingSchaetzung = Nothing

        With parBKBNetQuelle
            ' The check sits inside the With block but comes before any member access, so a
            ' Nothing source returns here without an exception.
            If parBKBNetQuelle Is Nothing Then
                Return Nothing
            End If

            ' A source that already has the target type yields Nothing, and no estimate is
            ' created.
            If .NachLBoderDIN = parNachLBoderDIN Then
                Return Nothing
            End If

            ' The new estimate is created in, and copied through, this parent project, so nothing
            ' can be built without it.
            Dim myOrgKoProjekt As cKoProjekt = .KoProjektParent
            If myOrgKoProjekt Is Nothing Then
                Return Nothing
            End If

            ' Stays True when the source has no elements, because the question below is only asked
            ' when HasElemente is set.
            Dim bFreieEintraegeMitUebernehmen As Boolean = True
            If .HasElemente Then
                ' The cursor animation is stopped while the system-modal box waits for the user
                ' and restarted right after it.
                EndCursorAnimation()
                ' vbOKCancel plus vbAbortRetryIgnore add up to the value of vbYesNoCancel, which
                ' gives the Yes, No and Cancel buttons handled below. Yes keeps the flag True, No
                ' clears it, and any other answer returns Nothing before anything is created.
                Dim myResponse As MsgBoxResult = MsgBox(Trt("Sollen Elemente bis auf Positionsebene aufgelöst werden?"), vbOKCancel + vbSystemModal + vbAbortRetryIgnore, Trt("Elemente auflösen"))
                StartCursorAnimation(False)
                Select Case myResponse
                    Case vbYes
                        bFreieEintraegeMitUebernehmen = True
                    Case vbNo
                        bFreieEintraegeMitUebernehmen = False
                    Case vbCancel
                        Return Nothing
                    Case Else
                        Return Nothing
                End Select
            End If


            Dim myNewBKBNet As cKoBKBNet = Nothing

            Try
                ' Creates the target estimate in the same project, taking BruttoFlag, Waehrung,
                ' MWStLosBauFre and bVergl from the source and passing an empty second text
                ' argument. The next line reads the result from KoBKBNetAktuell.
                myOrgKoProjekt.neuKostenschaetzung(parNachLBoderDIN, "", .BruttoFlag, .Waehrung, .MWStLosBauFre, .bVergl, True)

                myNewBKBNet = myOrgKoProjekt.KoBKBNetAktuell
                myNewBKBNet.Laden()

                Dim bKorrigiereLinkToID As Boolean = True
                Dim bCopyOnlyErrechneteDetails As Boolean = False
                Dim bMitFreienEintraegen As Boolean = False
                ' Copies the source into the new estimate with link IDs corrected, all details
                ' rather than only computed ones, and without free entries.
                ' bFreieEintraegeMitUebernehmen is given only to the transfer call further down.
                myOrgKoProjekt.copyKostenschaetzung_MIT_INSERT_INTO_UND_CorrectParentIDsModified(parBKBNetQuelle, myNewBKBNet, bKorrigiereLinkToID, bCopyOnlyErrechneteDetails, bMitFreienEintraegen, False)

                ' Reloaded after the copy so the in-memory estimate reflects the copied data
                ' before values are transferred.
                myNewBKBNet.Laden()
                ' bNoNewCalc stays True for the whole transfer and is cleared just before
                ' NewCalcAll, so the GPSCHAETZ recalculation runs once after all values are in
                ' place.
                myNewBKBNet.bNoNewCalc = True

                ' If this call throws, the two following steps are skipped and control goes
                ' straight to the Catch.
                addKorresponding_KGsNeuMitPositionen_Akt(parBKBNetQuelle, myNewBKBNet, "GPSCHAETZ", parPropertyName, bFreieEintraegeMitUebernehmen)

                myNewBKBNet.bNoNewCalc = False
                myNewBKBNet.NewCalcAll("GPSCHAETZ", False)

            Catch ex As Exception
                ' Any failure during creation, copy or transfer is shown with its message and
                ' stack trace rather than rethrown.
                MsgBox("erstelleKorrespondingSchaetzung: " & Trt("Es ist ein Fehler beim erstellen der korrespondierenden Schätzung aufgetreten!") & vbNewLine & ex.Message & vbNewLine & ex.StackTrace, vbCritical + vbSystemModal, Trt("Fehler beim 'Erstellen einer korrespondierenden Schätzung'"))
            End Try
            ' After a caught failure the function still returns whatever was assigned to
            ' myNewBKBNet. It is Nothing only if the failure happened before KoBKBNetAktuell was
            ' read.
            erstelleKorrespondingSchaetzung = myNewBKBNet
        End With
    End Function

    ''' <summary>
    ''' Adds the source's values to the matching "DIN81" cost groups of parBKBNetZiel and creates
    ''' missing groups on the way. Values that cannot be placed are booked as free entries.
    ''' parGPSCHAETZorGPBUDGET chooses which value column is read and written.
    ''' </summary>
    Private Sub addDIN81_KGs(ByVal parBKBNetQuelle As cKoBKBNet, ByVal parBKBNetZiel As cKoBKBNet, ByVal parGPSCHAETZorGPBUDGET As String)
        ' Any string other than "GPSCHAETZ" selects GPBudget everywhere below.
        Dim bGPSCHAETZ As Boolean = (parGPSCHAETZorGPBUDGET = "GPSCHAETZ")

        With parBKBNetQuelle
            With parBKBNetZiel
                ' Only a "DIN81" target fed from a "DIN93", "DIN06" or "DIN18" source is handled,
                ' and every other pairing returns unchanged. This also guarantees that one of the
                ' WHERE clauses below is always appended.
                If Not (.NachLBoderDIN = "DIN81" AndAlso (parBKBNetQuelle.NachLBoderDIN = "DIN93" Or parBKBNetQuelle.NachLBoderDIN = "DIN06" Or parBKBNetQuelle.NachLBoderDIN = "DIN18")) Then
                    Exit Sub
                End If

                ' The "DIN81" catalogue supplies the detail IDs, DIN numbers and node cache used
                ' for building paths. An ID of 0 after Laden means it was not found, and nothing
                ' is done.
                Dim myKoKostenGrpHead As New cKoKostenGrpHead
                myKoKostenGrpHead.Name = "DIN81"
                myKoKostenGrpHead.Laden()
                If myKoKostenGrpHead.ID = 0 Then
                    Exit Sub
                End If

                'alle übergeordneten DIN81 ermitteln z. B. 294 zu den DIN93 KGs
                Dim strSQL As String = ""
                ' Per the aliases, D1 holds the "DIN81" number and D2, D4 or D5 the source number.
                ' Only rows with both columns filled are read, sorted by source number and then
                ' D1, which fixes the order of the ';'-joined lists built below.
                strSQL = "SELECT D1 AS DIN81_NR, D2 AS DIN93_NR, D4 AS DIN06_NR, D5 AS DIN18_NR FROM Ref "
                If parBKBNetQuelle.NachLBoderDIN = "DIN93" Then
                    strSQL = strSQL & "WHERE NOT (D2 IS NULL OR D2 = '') AND NOT (D1 IS NULL OR D1 = '') ORDER BY D2, D1"
                ElseIf parBKBNetQuelle.NachLBoderDIN = "DIN06" Then
                    strSQL = strSQL & "WHERE NOT (D4 IS NULL OR D4 = '') AND NOT (D1 IS NULL OR D1 = '') ORDER BY D4, D1"
                ElseIf parBKBNetQuelle.NachLBoderDIN = "DIN18" Then
                    strSQL = strSQL & "WHERE NOT (D5 IS NULL OR D5 = '') AND NOT (D1 IS NULL OR D1 = '') ORDER BY D5, D1"
                End If

                ' Runs the query against DPOOL.BP3DB in the SYSTEM folder returned by WinPfad.
                ' Each row arrives as a Hashtable keyed by the column aliases.
                Dim myDbHt As List(Of Hashtable) = BPDBEngine.SetUpSELECT(ModBpIniNET.WinPfad("SYSTEM", False) & "DPOOL.BP3DB", strSQL)
                'die übergeordneten DIN81-KGs füllen
                Dim myDINKostenGroup As New Collection
                ' myDINKostenGroup maps each source number to its "DIN81" numbers joined with ';'.
                ' Example: rows (411, 400) and (411, 410) arrive in D1 order and give key "411"
                ' with value "400;410".
                Dim strDINX, strDIN81 As String
                strDINX = ""
                strDIN81 = ""
                For Each myHastable As Hashtable In myDbHt
                    If parBKBNetQuelle.NachLBoderDIN = "DIN93" Then
                        strDINX = myHastable("DIN93_NR").ToString.Trim
                    ElseIf parBKBNetQuelle.NachLBoderDIN = "DIN06" Then
                        strDINX = myHastable("DIN06_NR").ToString.Trim
                    ElseIf parBKBNetQuelle.NachLBoderDIN = "DIN18" Then
                        strDINX = myHastable("DIN18_NR").ToString.Trim
                    End If
                    strDIN81 = myHastable("DIN81_NR").ToString.Trim
                    If strDINX <> "" And strDIN81 <> "" Then
                        ' A Collection item cannot be replaced in place. The existing list is
                        ' therefore removed and re-added under the same key with the new number
                        ' appended.
                        If myDINKostenGroup.Contains(strDINX) Then
                            Dim strAlleDIN81 As String = myDINKostenGroup.Item(strDINX).ToString
                            strAlleDIN81 = strAlleDIN81 & ";" & strDIN81
                            myDINKostenGroup.Remove(strDINX)
                            myDINKostenGroup.Add(strAlleDIN81, strDINX)
                        Else
                            myDINKostenGroup.Add(strDIN81, strDINX)
                        End If
                    End If
                Next

                'wenn BauteilNr mit dabei sind (Baukastenphilosophie)... z. B. ...;300
                Dim myHasBauteil As Boolean = parBKBNetQuelle.HasBauteil
                ' Whether the source has Los and/or Bauteil levels decides how unplaceable values
                ' are grouped and where their free entries are put at the end.
                Dim myHasLos As Boolean = parBKBNetQuelle.HasLos
                Dim myBKBDetailColTree As New Hashtable
                ' Fills myBKBDetailColTree with the source detail entries this transfer works on,
                ' for the chosen value column.
                parBKBNetQuelle.getAllBKBNetDetail_ErrechnetFalse_WertNotNull(parGPSCHAETZorGPBUDGET, myBKBDetailColTree)

                ' myGanzeAllgSumme totals every unplaceable value. myFreieEintraege holds the same
                ' values split by Los/Bauteil key, and is only filled when one of those levels
                ' exists. oldLoestrenn records, as ';'-delimited keys, which DINNR ancestors have
                ' already been taken over for free entries.
                Dim myGanzeAllgSumme As Decimal = 0
                Dim myFreieEintraege As New Collection
                Dim oldLoestrenn As String = ""
                'Denke mal die Sort ist Losnr, Bauteilnr, Position -> dies muss auch eingehalten werden.
                For Each myEintrag As cKoBKBNetDetail In myBKBDetailColTree.Values
                    ' Only DINNR and FRENR entries are processed, and all other Kennung values are
                    ' skipped.
                    Dim DOCONTINUE As Boolean = True
                    If Not (myEintrag.Kennung = "DINNR" Or myEintrag.Kennung = "FRENR") Then
                        DOCONTINUE = False
                    End If
                    If DOCONTINUE Then
                        With myEintrag
                            ' For a DINNR entry, myParent stays the entry itself. The FRENR branch
                            ' below may replace it with an ancestor or set it to Nothing.
                            Dim myParent As cKoBKBNetDetail = myEintrag
                            Dim bContinue1 As Boolean = False

                            'Freie Einträge zuerst in die Tabelle
                            If .Kennung = "FRENR" Then
                                Dim myFrePos_Parent As cKoBKBNetDetail = parBKBNetQuelle.GetParent(myParent)
                                ' When the FRENR's parent yields no DINNR entries, the loop below
                                ' climbs the ancestors until it finds a DINNR entry or runs out.
                                ' If the parent does yield DINNR entries, myParent becomes Nothing
                                ' and the FRENR's own value is booked as unplaceable.
                                If parBKBNetQuelle.getBKBDetailColOfKennung("DINNR", myFrePos_Parent).Count = 0 Then
                                    'wenn eine FRENR so angehängt ist, dass es keinen Parent hat der eine Bauteil- oder DIN Nummer enthält 
                                    'dann... alle Freieinträge absetzen...($297; 397; 797;, ...)
                                    Do Until myParent Is Nothing
                                        myParent = parBKBNetQuelle.GetParent(myParent)
                                        If myParent IsNot Nothing AndAlso myParent.Kennung = "DINNR" Then
                                            Exit Do
                                        End If
                                    Loop

                                    ' If no DINNR ancestor exists, myParent is Nothing and the
                                    ' entry falls through to the unplaceable branch with its own
                                    ' value.
                                    If myParent IsNot Nothing Then
                                    Dim myLoes As String = ""
                                    Dim myBTNR As String = ""
                                    Dim myFreierEintrag As String = ""
                                    ' The key is the ancestor's LosNr and BauteilNr, each followed
                                    ' by Chr(158) when present, then its Nr, all wrapped in ';' to
                                    ' limit matches on partial keys. Example: Los "1", no Bauteil,
                                    ' Nr "300" gives ";1" & Chr(158) & "300;".
                                    If myHasLos Or myHasBauteil Then
                                        myParent.GetLosNr_BTNr(myLoes, myBTNR)
                                        If myHasLos Then
                                            myFreierEintrag = myLoes & Chr(158)
                                        End If
                                        If myHasBauteil Then
                                            myFreierEintrag = myFreierEintrag & myBTNR & Chr(158)
                                        End If
                                    End If
                                    myFreierEintrag = myFreierEintrag & myParent.Nr
                                    myFreierEintrag = ";" & myFreierEintrag & ";"
                                    ' Several FRENR entries can lead to the same DINNR ancestor.
                                    ' Only the first one carries on and adds that ancestor's
                                    ' value. The others set bContinue1 and are skipped, so the
                                    ' ancestor is counted once.
                                    If oldLoestrenn.Contains(myFreierEintrag) Then
                                        bContinue1 = True
                                    Else
                                        oldLoestrenn = oldLoestrenn & myFreierEintrag
                                    End If
                                    End If
                                Else
                                    myParent = Nothing
                                End If
                            End If

                            If bContinue1 Then
                                Continue For
                            End If

                            Dim myLoesNr As String = ""
                            Dim myBauTNR As String = ""
                            'Parent Eintrag ist leer
                            If myParent Is Nothing Then
                                ' With no usable parent, the entry itself is booked as
                                ' unplaceable. It goes under its Los/Bauteil key when those levels
                                ' exist, and always into myGanzeAllgSumme.
                                myParent = myEintrag
                                If myHasLos Or myHasBauteil Then
                                    myParent.GetLosNr_BTNr(myLoesNr, myBauTNR)
                                    Dim strIdentLoesNrBauTNR As String = ""
                                    If myHasLos Then
                                        strIdentLoesNrBauTNR = myLoesNr
                                    End If
                                    If myHasLos And myHasBauteil Then
                                        strIdentLoesNrBauTNR = strIdentLoesNrBauTNR & ";"
                                    End If
                                    If myHasBauteil Then
                                        strIdentLoesNrBauTNR = strIdentLoesNrBauTNR & myBauTNR
                                    End If
                                    ' The key is LosNr, BauteilNr or "LosNr;BauteilNr", and it
                                    ' must match strIDENT built at the end, where the sums are
                                    ' written. A new key starts with this entry's value. An
                                    ' existing key is removed and re-added with the old sum plus
                                    ' this value.
                                    If Not myFreieEintraege.Contains(strIdentLoesNrBauTNR) Then
                                        Dim dec As Decimal = New Decimal(0)
                                        If bGPSCHAETZ Then
                                            dec = myParent.GPSchaetz
                                        Else
                                            dec = myParent.GPBudget
                                        End If
                                        myFreieEintraege.Add(dec, strIdentLoesNrBauTNR)
                                    Else
                                        Dim dec As Decimal = myFreieEintraege.Item(strIdentLoesNrBauTNR)
                                        If bGPSCHAETZ Then
                                            dec = dec + myParent.GPSchaetz
                                        Else
                                            dec = dec + myParent.GPBudget
                                        End If
                                        myFreieEintraege.Remove(strIdentLoesNrBauTNR)
                                        myFreieEintraege.Add(dec, strIdentLoesNrBauTNR)
                                    End If
                                End If

                                myGanzeAllgSumme = myGanzeAllgSumme + If(bGPSCHAETZ, myParent.GPSchaetz, myParent.GPBudget)
                            Else
                                If myHasLos Or myHasBauteil Then
                                    myParent.GetLosNr_BTNr(myLoesNr, myBauTNR)
                                End If

                                Dim strParentNr As String = myParent.Nr.Trim()

                                ' The entry's trimmed Nr is looked up as a source number in the
                                ' Ref mapping. Unmapped numbers go to the unplaceable branch at
                                ' the end.
                                If myDINKostenGroup.Contains(strParentNr) Then
                                    'Parent Eintrag enthält eine vermutete DINNR 
                                    Dim strDINnr As String = myDINKostenGroup.Item(strParentNr).ToString
                                    ' Only the last number of the ';'-list is kept, which is the
                                    ' highest D1 in sort order. For example, "400;410" becomes
                                    ' "410".
                                    If strDINnr.Contains(";") Then
                                        Do Until Not strDINnr.Contains(";")
                                            Dim intPos As Integer = strDINnr.IndexOf(";")
                                            strDINnr = strDINnr.Substring(intPos + 1)
                                        Loop
                                    End If
                                    Dim lngKGID As Long = 0
                                    ' Looks for the catalogue detail whose DINNummer equals that
                                    ' number. lngKGID stays 0 when none matches, and the value is
                                    ' then booked as unplaceable.
                                    For Each myKGD As cKoKostenGrpDetail In myKoKostenGrpHead.KoKostenGrpDetailCol
                                        If strDINnr = myKGD.DINNummer Then
                                            lngKGID = myKGD.ID
                                            Exit For
                                        End If
                                    Next
                                    If lngKGID <> 0 Then
                                        ' Starts at the target tree's root and descends into the
                                        ' child whose Nr equals the entry's LosNr, then into the
                                        ' matching Bauteil child. If no child matches, the search
                                        ' stays at the current level.
                                        Dim myRootNeu As TreeNode = parBKBNetZiel.TvDetailTree.Nodes(0)
                                        If myHasLos Then
                                            For Each myTVN As TreeNode In myRootNeu.Nodes
                                                Dim myEinzelEintrag As cKoBKBNetDetail = myTVN.Tag
                                                If myLoesNr = myEinzelEintrag.Nr Then
                                                    myRootNeu = myTVN
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        If myHasBauteil Then
                                            For Each myTVN As TreeNode In myRootNeu.Nodes
                                                Dim myEinzelEintrag As cKoBKBNetDetail = myTVN.Tag
                                                If myBauTNR = myEinzelEintrag.Nr Then
                                                    myRootNeu = myTVN
                                                    Exit For
                                                End If
                                            Next
                                        End If

                                        ' Builds the catalogue path from the leaf group up to
                                        ' MYROOT, which is excluded, as parallel ';'-lists of IDs
                                        ' and DIN numbers. Example: leaf ID 57 "410" under ID 12
                                        ' "400" under MYROOT gives "57;12" and "410;400".
                                        Dim strPfadID As String = lngKGID.ToString
                                        Dim strPfadKENNUNG As String = strDINnr
                                        Dim tvDinKGs As TreeNode = myKoKostenGrpHead.TvDetailTreeNodeCache.Item("D" & strPfadID)
                                        ' The loop moves to the parent before checking its name.
                                        ' The leaf enters the lists only through the initial
                                        ' values, and MYROOT is never added.
                                        Do Until tvDinKGs.Name = "MYROOT"
                                            tvDinKGs = tvDinKGs.Parent
                                            If Not tvDinKGs.Name = "MYROOT" Then
                                                Dim myEinzelEintrag As cKoKostenGrpDetail = tvDinKGs.Tag
                                                strPfadID = strPfadID & ";" & CStr(myEinzelEintrag.ID)
                                                strPfadKENNUNG = strPfadKENNUNG & ";" & myEinzelEintrag.DINNummer
                                            Else
                                                Exit Do
                                            End If
                                        Loop

                                        Dim myID() As String = strPfadID.Split(";")
                                        Dim myKENNUNG() As String = strPfadKENNUNG.Split(";")
                                        ' The lists run leaf first, so counting down from the
                                        ' upper bound enters or creates groups from the top level
                                        ' down to the leaf. In the example, "400" is handled at i
                                        ' = 1 and "410" at i = 0.
                                        For i As Integer = myID.GetUpperBound(0) To 0 Step -1
                                            Dim certainNode As Integer = 0
                                            Integer.TryParse(myID(i), certainNode)
                                            Dim strCertainKENNUNG As String = myKENNUNG(i)
                                            ' A child whose Nr equals the group's DIN number is
                                            ' entered directly. Otherwise the group is inserted
                                            ' under the current node via insKostengruppen, using
                                            ' the level and parent of the catalogue node, and then
                                            ' searched for again.
                                            Dim FoundExact As Boolean = False
                                            'ein neues Tvn bei myRoot suchen... wenn vorhanden bei myrootneu einsteigen.
                                            For Each myTVN As TreeNode In myRootNeu.Nodes
                                                Dim myEinzelEintrag As cKoBKBNetDetail = myTVN.Tag
                                                'kleine dimension finden
                                                If strCertainKENNUNG = myEinzelEintrag.Nr Then
                                                    myRootNeu = myTVN
                                                    FoundExact = True
                                                    Exit For
                                                End If
                                            Next
                                            If FoundExact = False Then
                                                'neues anhängen.. weil nicht existent
                                                Dim myOtherEinzelEintrag As cKoBKBNetDetail = myRootNeu.Tag
                                                Dim tvDinKGsOne As TreeNode = myKoKostenGrpHead.TvDetailTreeNodeCache.Item("D" & CStr(certainNode))
                                                Dim intLevel As Integer = tvDinKGsOne.Level
                                                Dim tvUEbeKG1 As TreeNode = tvDinKGsOne.Parent
                                                'einfügen..
                                                parBKBNetZiel.insKostengruppen(myOtherEinzelEintrag.ID, tvUEbeKG1, certainNode.ToString, intLevel)
                                                ' After the insert, the children are searched again
                                                ' so myRootNeu moves to the newly added group. If it
                                                ' is not found, the current node stays the insertion
                                                ' point.
                                                For Each myTVN As TreeNode In myRootNeu.Nodes
                                                    Dim myEinzelEintrag As cKoBKBNetDetail = myTVN.Tag
                                                    'kleine dimension finden
                                                    If strCertainKENNUNG = myEinzelEintrag.Nr Then
                                                        myRootNeu = myTVN
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            ' The source value is added only at the leaf (i = 0),
                                            ' on top of the target group's existing value. Several
                                            ' source numbers mapping to the same group therefore
                                            ' accumulate there.
                                            If i = 0 Then
                                                Dim myDerEinzelEintrag As cKoBKBNetDetail = myParent
                                                Dim myNeuerEintrag As cKoBKBNetDetail = myRootNeu.Tag
                                                If bGPSCHAETZ Then
                                                    myNeuerEintrag.GPSchaetz = myNeuerEintrag.GPSchaetz + myDerEinzelEintrag.GPSchaetz
                                                Else
                                                    myNeuerEintrag.GPBudget = myNeuerEintrag.GPBudget + myDerEinzelEintrag.GPBudget
                                                End If

                                                myNeuerEintrag.WertChanged = True
                                                myNeuerEintrag.Speichern()
                                            End If
                                        Next
                                    Else
                                        ' The mapped number has no catalogue group (lngKGID = 0).
                                        ' It is booked as unplaceable exactly like an entry
                                        ' without a parent.
                                        If myHasLos Or myHasBauteil Then
                                            myParent.GetLosNr_BTNr(myLoesNr, myBauTNR)
                                            Dim strIdentLoesNrBauTNR As String = ""
                                            If myHasLos Then
                                                strIdentLoesNrBauTNR = myLoesNr
                                            End If
                                            If myHasLos And myHasBauteil Then
                                                strIdentLoesNrBauTNR = strIdentLoesNrBauTNR & ";"
                                            End If
                                            If myHasBauteil Then
                                                strIdentLoesNrBauTNR = strIdentLoesNrBauTNR & myBauTNR
                                            End If
                                            If Not myFreieEintraege.Contains(strIdentLoesNrBauTNR) Then
                                                Dim dec As Decimal = New Decimal(0)
                                                If bGPSCHAETZ Then
                                                    dec = myParent.GPSchaetz
                                                Else
                                                    dec = myParent.GPBudget
                                                End If
                                                myFreieEintraege.Add(dec, strIdentLoesNrBauTNR)
                                            Else
                                                Dim dec As Decimal = myFreieEintraege.Item(strIdentLoesNrBauTNR)
                                                If bGPSCHAETZ Then
                                                    dec = dec + myParent.GPSchaetz
                                                Else
                                                    dec = dec + myParent.GPBudget
                                                End If
                                                myFreieEintraege.Remove(strIdentLoesNrBauTNR)
                                                myFreieEintraege.Add(dec, strIdentLoesNrBauTNR)
                                            End If
                                        End If
                                        myGanzeAllgSumme = myGanzeAllgSumme + If(bGPSCHAETZ, myParent.GPSchaetz, myParent.GPBudget)
                                    End If
                                Else
                                    ' The entry's Nr is not in the Ref mapping, so it gets the
                                    ' same unplaceable booking.
                                    If myHasLos Or myHasBauteil Then
                                        myParent.GetLosNr_BTNr(myLoesNr, myBauTNR)
                                        Dim strIdentLoesNrBauTNR As String = ""
                                        If myHasLos Then
                                            strIdentLoesNrBauTNR = myLoesNr
                                        End If
                                        If myHasLos And myHasBauteil Then
                                            strIdentLoesNrBauTNR = strIdentLoesNrBauTNR & ";"
                                        End If
                                        If myHasBauteil Then
                                            strIdentLoesNrBauTNR = strIdentLoesNrBauTNR & myBauTNR
                                        End If
                                        If Not myFreieEintraege.Contains(strIdentLoesNrBauTNR) Then
                                            Dim dec As Decimal = New Decimal(0)
                                            If bGPSCHAETZ Then
                                                dec = myParent.GPSchaetz
                                            Else
                                                dec = myParent.GPBudget
                                            End If
                                            myFreieEintraege.Add(dec, strIdentLoesNrBauTNR)
                                        Else
                                            Dim dec As Decimal = myFreieEintraege.Item(strIdentLoesNrBauTNR)
                                            If bGPSCHAETZ Then
                                                dec = dec + myParent.GPSchaetz
                                            Else
                                                dec = dec + myParent.GPBudget
                                            End If
                                            myFreieEintraege.Remove(strIdentLoesNrBauTNR)
                                            myFreieEintraege.Add(dec, strIdentLoesNrBauTNR)
                                        End If
                                    End If
                                    myGanzeAllgSumme = myGanzeAllgSumme + If(bGPSCHAETZ, myParent.GPSchaetz, myParent.GPBudget)
                                End If
                            End If
                        End With
                    End If
                Next

                'alle nicht zuordenbaren Nummern (wegen falscher Auffassung der DIN Norm) auf den hinteren Reiter der Baukosten eintragen.
                If Not myGanzeAllgSumme = 0 Then
                    ' Nothing is written when the overall unplaceable sum is 0. With Los/Bauteil
                    ' sums, one free entry is added per matching target node; without them, the
                    ' whole sum goes into a single free entry. myFreieEintraege is only filled
                    ' when a Los or Bauteil level exists, so MyHashTable is always set when this
                    ' branch runs.
                    If Not myFreieEintraege.Count = 0 Then
                        Dim MyHashTable As Hashtable = Nothing
                        ' Bauteil nodes are used whenever the source has Bauteil, and Los nodes
                        ' only otherwise.
                        If myHasBauteil Then
                            MyHashTable = parBKBNetZiel.getBKBDetailColOfKennung("BAUNR", Nothing)

                        ElseIf myHasLos Then
                            MyHashTable = parBKBNetZiel.getBKBDetailColOfKennung("LOSNR", Nothing)
                        End If
                        For Each myBKBDetail As cKoBKBNetDetail In MyHashTable.Values
                            Dim strIDENT As String = ""
                            ' strIDENT rebuilds the key format used while summing:
                            ' "LosNr;BauteilNr" for a Bauteil under a LOSNR node, otherwise the
                            ' node's own Nr. Sums whose key matches no target node are not
                            ' written.
                            If myHasBauteil Then
                                If myHasLos Then
                                    Dim myParent As cKoBKBNetDetail = parBKBNetZiel.GetParent(myBKBDetail)
                                    If myParent.Kennung = "LOSNR" Then
                                        strIDENT = myParent.Nr & ";" & myBKBDetail.Nr
                                    Else
                                        strIDENT = myBKBDetail.Nr
                                    End If
                                Else
                                    strIDENT = myBKBDetail.Nr
                                End If
                            Else
                                strIDENT = myBKBDetail.Nr
                            End If
                            If myFreieEintraege.Contains(strIDENT) Then
                                Dim myGesamtSumme As Decimal = myFreieEintraege.Item(strIDENT)
                                Dim myNeuerEintrag As cKoBKBNetDetail = Nothing
                                If bGPSCHAETZ Then
                                    ' The free entry's number is "_S_" for GPSCHAETZ or "_B_" for
                                    ' GPBudget, plus the key with ';' replaced by '_'. For
                                    ' example, key "1;300" becomes "_S_1_300".
                                    myNeuerEintrag = parBKBNetZiel.insFreierEintrag(myBKBDetail.ID, "_S_" & strIDENT.Replace(";", "_"), Trt("Summe nicht zuordenbarer DIN-Nummern Schätzwert"))
                                    myNeuerEintrag.GPSchaetz = myGesamtSumme
                                Else
                                    myNeuerEintrag = parBKBNetZiel.insFreierEintrag(myBKBDetail.ID, "_B_" & strIDENT.Replace(";", "_"), Trt("Summe nicht zuordenbarer DIN-Nummern Budget"))
                                    myNeuerEintrag.GPBudget = myGesamtSumme
                                End If
                                myNeuerEintrag.WertChanged = True
                                myNeuerEintrag.Speichern()
                            End If
                        Next
                    Else
                        ' Without Los/Bauteil levels, the full myGanzeAllgSumme goes under the
                        ' first root node of the target tree. Its number is "_S_" or "_B_" plus
                        ' that node's Nr.
                        Dim myTopKennung As cKoBKBNetDetail = parBKBNetZiel.TvDetailTree.Nodes(0).Tag
                        Dim myGesamtSumme As Decimal = myGanzeAllgSumme
                        Dim myNeuerEintrag As cKoBKBNetDetail = Nothing
                        If bGPSCHAETZ Then
                            myNeuerEintrag = parBKBNetZiel.insFreierEintrag(myTopKennung.ID, "_S_" & myTopKennung.Nr, Trt("Summe nicht zuordenbarer DIN-Nummern Schätzwert"))
                            myNeuerEintrag.GPSchaetz = myGesamtSumme
                        Else
                            myNeuerEintrag = parBKBNetZiel.insFreierEintrag(myTopKennung.ID, "_B_" & myTopKennung.Nr, Trt("Summe nicht zuordenbarer DIN-Nummern Budget"))
                            myNeuerEintrag.GPBudget = myGesamtSumme
                        End If

                        myNeuerEintrag.WertChanged = True
                        myNeuerEintrag.Speichern()
                    End If
                End If

                '' RueckKorrigierung der Berichtigten Schaetzung.
                Dim tvRootNode As TreeNode = parBKBNetZiel.TvDetailTree.Nodes(0)
                ' Runs last, after all group values and free entries have been saved, and walks
                ' the target tree recursively from its root for the chosen value column.
                berichtigeSchaetzungNachErstellungRekursiv(tvRootNode, parGPSCHAETZorGPBUDGET)

            End With
        End With
    End Sub

End Class
