' Keeps a project's cost estimates (BKBNet rows) in memory and creates, deletes and copies them
' together with their detail trees, key figures and measurements. The Laden overloads rebuild
' KoBKBNetCol from PROJEKT.BP3DB, keyed "K" plus the row ID, and reset KoBKBNetAktuell; LadenTyp
' selects the bVergl filter most of them apply. neuKostenschaetzung, delKostenschaetzung and the
' copy methods all work through that shared collection, so an estimate must be loaded before it is
' deleted or overwritten. Copying first writes the target root values, then bulk-inserts the
' source detail rows and rewires their ParentID columns from source IDs to target IDs.
Imports Qualevia.Allgemein.DB
Imports Qualevia.AldeTra.BPMassen

Public Class cKoProjekt
    Inherits Qualevia.AldeTra.Allgemein.BPKoGrpCrea.cBaseProjekt

    '20.08.2010 KG Kostenplanung Vergleich
    Private mvarLadenTyp As String = "" 'local copy  z.B. bVergl = -1, wenn es nicht leer ist, werden nur die angezeigt bzw. nur das eine Va, wenn es eine ID ist
    ''' <summary>
    ''' Holds cKoBKBNet objects under the key "K" &amp; ID, for example "K42"; every Laden overload
    ''' clears and refills it, and delKostenschaetzung looks estimates up by this key.
    ''' </summary>
    Public KoBKBNetCol As New Collection
    ''' <summary>
    ''' Set to Nothing by every Laden overload; neuKostenschaetzung sets it to the newly created
    ''' estimate after reloading.
    ''' </summary>
    Public KoBKBNetAktuell As cKoBKBNet

    ''' <summary>
    ''' Cache for CollOfKPLPhasen; it is filled on first read and never reset here, so later changes
    ''' to the phase table are not picked up by this instance.
    ''' </summary>
    Private mvarCollOfKPLPhasen As Collection
    Public Pro4KonvertierungDB As String = ""

    Public ReadOnly Property CollOfKPLPhasen() As Collection
        '31.05.2013
        Get
            ' Filled lazily: every cBaseKPLPhase row is read sorted by Phase and stored under its
            ' Phase text, so rows with phases 1, 1, 2 give two entries keyed "1" and "2".
            If mvarCollOfKPLPhasen Is Nothing Then
                Dim col As Collection

                col = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(New cBaseKPLPhase().FullDatabaseName,
                                                                           GetType(cBaseKPLPhase), "", "Phase", Nothing, Nothing)
                mvarCollOfKPLPhasen = New Collection
                Dim o As cBaseKPLPhase
                For Each o In col
                    ' Collection keys must be unique and Add throws on a duplicate key, so only
                    ' the first row of each phase is kept.
                    If mvarCollOfKPLPhasen.Contains(o.Phase.ToString) = False Then
                        mvarCollOfKPLPhasen.Add(o, o.Phase.ToString)
                    End If
                Next
            End If
            CollOfKPLPhasen = mvarCollOfKPLPhasen
        End Get
    End Property
    Public Property LadenTyp As String
        '20.08.2010 KG Kostenplanung Vergleich
        Get
            LadenTyp = mvarLadenTyp
        End Get
        Set(value As String)
            ' Comparison ignores case and surrounding blanks; a value outside the three accepted
            ' forms is still stored, and only design or development mode shows a warning box.
            If value.Trim.ToUpper <> "" And value.Trim.ToUpper <> "bVergl=-1".ToUpper And value.Trim.ToUpper <> "no_bVergl".ToUpper Then
                '04.08.2008 hier will ich im Entwicklungsmodus eine Warnung, wenn die Vorgaben nicht befolgt werden:
                If (IsDesignNET() Or bIstEntwicklungNET()) Then MsgBox("Vorsicht falschen LadenTyp in Klasse cKoProjekt eingestellt: '" & value & "'", MsgBoxStyle.SystemModal, "IsDesign bzw. bIstEntwicklung")
            End If
            mvarLadenTyp = value
        End Set
    End Property
    Public ReadOnly Property HasKostenschaetzung As Boolean
        '18.02.2010 KG Kostenplanung Vergleich
        Get
            ' True as soon as any BKBNet row exists for this project, whatever its scheme or
            ' bVergl value.
            HasKostenschaetzung = HatBKBNetOF()
        End Get
    End Property
    ''' <summary>
    ''' Counts the BKBNet rows with this project's ID; the optional argument narrows the count to
    ''' one NachLBoderDIN value, with single quotes doubled so the text stays one SQL literal, and
    ''' the result is True when the count in the first row is above zero.
    ''' </summary>
    Public Function HatBKBNetOF(Optional ByVal parNachLBoderDIN As String = "") As Boolean
        '18.02.2010 KG Kostenplanung Vergleich
        '08.12.2012 in der DB liegt wirklich NachLBoderDIN: Leistungsbereich, Kostengruppe, neu_iKopf_LB0
        Dim strSQL As String = "SELECT COUNT(*) AS ANZ FROM BKBNet WHERE ProjektID = " & ID & " "
        If parNachLBoderDIN <> "" Then strSQL &= "AND NachLBoderDIN = '" & Replace(parNachLBoderDIN, "'", "''") & "'"

        HatBKBNetOF = (BPDBEngine.SetUpSELECT(Me.FullDatabaseName, strSQL)(0)("ANZ".ToUpper) > 0)
    End Function
    ''' <summary>
    ''' Loads the base project first, because ID is used in the filter, then reloads KoBKBNetCol
    ''' from the project file, honouring LadenTyp and the global scheme switches.
    ''' </summary>
    Public Overrides Sub Laden()
        'wenn ich sowas lade, soll der Status der Anzeigeeinstellungen aus dem Konfig-Optionsfenster berücksichtigt werden!
        'ehemals Kostenschätzung: hier Übersicht-OF ist global:
        MyBase.Laden()

        Dim strDimDB As String = ""
        Dim strDimBKBNet As String = ""
        Dim strSortBKBNet As String = "NachLBoderDIN, bVergl, LfdNr"

        Dim BKBNet As cKoBKBNet
        Dim Col As New List(Of SingleDBObj)

        Dim strStruktDBName As String = ""
        strStruktDBName = WinPfad("Projekt", False) & "PROJEKT.BP3DB"

        strDimDB = ""
        ' GlobalIsElementeOnly keeps only the element-calculation scheme and
        ' GlobalIsKostenplanungOnly excludes it; when both are True the second assignment wins.
        If GlobalIsElementeOnly = True Then strDimDB = " AND NachLBoderDIN = '" & cKoKostenGrpHead.NachElemente & "' "
        If GlobalIsKostenplanungOnly = True Then strDimDB = " AND NachLBoderDIN <> '" & cKoKostenGrpHead.NachElemente & "' "

        ' Default filter; for project ID 17 with neither switch set it reads "ProjektID = 17 AND
        ' bVergl = 0 ".
        strDimBKBNet = "ProjektID = " & ID & " AND bVergl = 0 " & strDimDB
        '18.02.2010 KG Kostenplanung Vergleich
        If LadenTyp.ToUpper = "bVergl=-1".ToUpper Then
            strDimBKBNet = "ProjektID = " & ID & " AND bVergl = -1 " & strDimDB
        End If
        If LadenTyp.ToUpper = "no_bVergl".ToUpper Then
            strDimBKBNet = "ProjektID = " & ID & " " & strDimDB
        End If

        ' Cleared before refilling, so no estimate from an earlier load survives, and adding a key
        ' that already exists cannot throw.
        KoBKBNetCol.Clear()

        Col = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultList(strStruktDBName, GetType(cKoBKBNet), strDimBKBNet, strSortBKBNet, Nothing, Nothing)
        For Each BKBNet In Col
            ' Rows with ID 0 or below are dropped; each kept estimate gets a back reference to
            ' this project.
            If BKBNet.ID > 0 Then
                BKBNet.KoProjektParent = Me
                KoBKBNetCol.Add(BKBNet, "K" & BKBNet.ID)
            End If
        Next

        ' The current estimate is reset on every reload, so callers that need one must set it
        ' again afterwards.
        KoBKBNetAktuell = Nothing
    End Sub
    ''' <summary>
    ''' Loads only the estimates whose scheme is in a comma-separated list and whose ID is in a
    ''' comma-separated ID list; unlike Laden() it ignores the global scheme switches.
    ''' </summary>
    Overloads Sub Laden(ByVal parNachLBoderDINSepByKomma As String, ByVal parBKBNetIDs As String)
        '05.03.2010 KG i Kostenplanung-Optionsfenster
        MyBase.Laden()
        '3.2.2010: ich klebe die daten hier zusammen, ich hätte es auch per param machen können....

        Dim strDimBKBNet As String = ""
        Dim strSortBKBNet As String = "NachLBoderDIN, bVergl, LfdNr"
        Dim BKBNet As cKoBKBNet
        Dim Col As New List(Of SingleDBObj)
        Dim strStruktDBName As String = ""
        Dim strDBNames() As String

        'aufbereiten...
        If parNachLBoderDINSepByKomma <> "" Then
            ' Each item is wrapped in single quotes unless it already has them, and the items are
            ' joined: "LB,DIN" becomes "'LB''DIN'", and the Replace turns that into "'LB','DIN'"
            ' for the IN clause.
            strDBNames = parNachLBoderDINSepByKomma.Split(CChar(","))
            parNachLBoderDINSepByKomma = ""
            For Each strItem As String In strDBNames
                If strItem.StartsWith("'") = False Then strItem = "'" & strItem
                If strItem.EndsWith("'") = False Then strItem = strItem & "'"
                parNachLBoderDINSepByKomma &= strItem
            Next
            parNachLBoderDINSepByKomma = parNachLBoderDINSepByKomma.Replace("''", "','")
        End If

        ' An empty ID list becomes "0", so the IN clause matches only ID 0, which the loading loop
        ' drops, and the collection ends up empty.
        If Trim(parBKBNetIDs) = "" Then parBKBNetIDs = "0"

        strStruktDBName = WinPfad("Projekt", False) & "PROJEKT.BP3DB"

        ' For project 17, schemes "'LB','DIN'" and IDs "3,5": "ProjektID = 17 AND bVergl = 0 AND
        ' NachLBoderDIN IN ('LB','DIN') AND ID IN (3,5) ".
        strDimBKBNet = "ProjektID = " & ID & " AND bVergl = 0 AND NachLBoderDIN IN (" & parNachLBoderDINSepByKomma & ") AND ID IN (" & parBKBNetIDs & ") "
        '18.02.2010 KG Kostenplanung Vergleich
        If LadenTyp.ToUpper = "bVergl=-1".ToUpper Then
            strDimBKBNet = "ProjektID = " & ID & " AND bVergl = -1 AND NachLBoderDIN IN (" & parNachLBoderDINSepByKomma & ") AND ID IN (" & parBKBNetIDs & ") "
        End If
        If LadenTyp.ToUpper = "no_bVergl".ToUpper Then
            strDimBKBNet = "ProjektID = " & ID & " AND NachLBoderDIN IN (" & parNachLBoderDINSepByKomma & ") AND ID IN (" & parBKBNetIDs & ") "
        End If

        KoBKBNetCol.Clear()

        Col = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultList(strStruktDBName, GetType(cKoBKBNet), strDimBKBNet, strSortBKBNet, Nothing, Nothing)
        For Each BKBNet In Col
            If BKBNet.ID > 0 Then
                BKBNet.KoProjektParent = Me
                KoBKBNetCol.Add(BKBNet, "K" & BKBNet.ID)
            End If
        Next

        KoBKBNetAktuell = Nothing
    End Sub
    ''' <summary>
    ''' Loads exactly one estimate by ID and ignores LadenTyp and the global scheme switches;
    ''' neuKostenschaetzung uses it so that delKostenschaetzung finds the key before overwriting.
    ''' </summary>
    Overloads Sub Laden(ByVal parBKBNetID As Integer)
        MyBase.Laden()

        Dim strDimBKBNet As String = ""
        Dim strSortBKBNet As String = "NachLBoderDIN, bVergl, LfdNr"
        Dim BKBNet As cKoBKBNet
        Dim Col As New List(Of SingleDBObj)
        Dim strStruktDBName As String = ""

        strStruktDBName = WinPfad("Projekt", False) & "PROJEKT.BP3DB"

        ' For project 17 and estimate 42 the filter is "ProjektID = 17 AND ID = 42 ".
        strDimBKBNet = "ProjektID = " & ID & " AND ID = " & parBKBNetID.ToString & " "

        KoBKBNetCol.Clear()


        Col = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultList(strStruktDBName, GetType(cKoBKBNet), strDimBKBNet, strSortBKBNet, Nothing, Nothing)
        For Each BKBNet In Col
            If BKBNet.ID > 0 Then
                BKBNet.KoProjektParent = Me
                KoBKBNetCol.Add(BKBNet, "K" & BKBNet.ID)
            End If
        Next
        KoBKBNetAktuell = Nothing

    End Sub
    ''' <summary>
    ''' Same as the two-argument overload without the ID condition, so every estimate of the listed
    ''' schemes that passes the LadenTyp filter is loaded.
    ''' </summary>
    Overloads Sub Laden(ByVal parNachLBoderDINSepByKomma As String)
        '05.03.2010 KG i Kostenplanung-Optionsfenster, hier ohne Berücksicht. der IDs für die Kostengruppen
        MyBase.Laden()
        '3.2.2010: ich klebe die daten hier zusammen, ich hätte es auch per param machen können....

        Dim strDimBKBNet As String = ""
        Dim strSortBKBNet As String = "NachLBoderDIN, bVergl, LfdNr"
        Dim BKBNet As cKoBKBNet
        Dim Col As New List(Of SingleDBObj)
        Dim strStruktDBName As String = ""
        Dim strDBNames() As String

        'aufbereiten...
        If parNachLBoderDINSepByKomma <> "" Then
            ' Same quoting as in the two-argument overload: "LB,DIN" ends up as "'LB','DIN'".
            strDBNames = parNachLBoderDINSepByKomma.Split(CChar(","))
            parNachLBoderDINSepByKomma = ""
            For Each strItem As String In strDBNames
                If strItem.StartsWith("'") = False Then strItem = "'" & strItem
                If strItem.EndsWith("'") = False Then strItem = strItem & "'"
                parNachLBoderDINSepByKomma &= strItem
            Next
            parNachLBoderDINSepByKomma = parNachLBoderDINSepByKomma.Replace("''", "','")
        End If
        strStruktDBName = WinPfad("Projekt", False) & "PROJEKT.BP3DB"

        strDimBKBNet = "ProjektID = " & ID & " AND bVergl = 0 AND NachLBoderDIN IN (" & parNachLBoderDINSepByKomma & ") "
        '18.02.2010 KG Kostenplanung Vergleich
        If LadenTyp.ToUpper = "bVergl=-1".ToUpper Then
            strDimBKBNet = "ProjektID = " & ID & " AND bVergl = -1 AND NachLBoderDIN IN (" & parNachLBoderDINSepByKomma & ") "
        End If
        If LadenTyp.ToUpper = "no_bVergl".ToUpper Then
            strDimBKBNet = "ProjektID = " & ID & " AND NachLBoderDIN IN (" & parNachLBoderDINSepByKomma & ") "
        End If

        KoBKBNetCol.Clear()

        Col = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultList(strStruktDBName, GetType(cKoBKBNet), strDimBKBNet, strSortBKBNet, Nothing, Nothing)
        For Each BKBNet In Col
            If BKBNet.ID > 0 Then
                BKBNet.KoProjektParent = Me
                KoBKBNetCol.Add(BKBNet, "K" & BKBNet.ID)
            End If
        Next

        KoBKBNetAktuell = Nothing

    End Sub
    ''' <summary>
    ''' Creates and saves a new estimate and returns True on success; a name already used for the
    ''' same scheme and project either stops with a message or, after confirmation, deletes the old
    ''' estimate and calls this function again.
    ''' </summary>
    Public Function neuKostenschaetzung(ByVal parArt As String, ByVal parSchaetzBez As String,
                                        ByVal parBruttoFlag As Boolean, ByVal parWaehrung As String,
                                        ByVal parMWStSatz As Double, ByVal parVergl As Short,
                                        ByVal parWennDaFrage As Boolean) As Boolean
        'parart = LB/DIN; parSchaetz = Bezeichnung der Kostenschätzung
        'parWennDaFrage = Abfrage..., wenn sie schon vorhanden ist...
        Dim bOK As Boolean = False
        Dim strKeyBK As String
        Dim BKBNet As cKoBKBNet
        Dim strDBname As String
        Dim strSQL As String
        Dim col As List(Of Hashtable)

        BKBNet = New cKoBKBNet
        ' Estimate details live in a per-project file in the BKB folder named after ProNr; the
        ' rest runs only when DateiVorhandenOrStruktur returns True for it, otherwise a message
        ' box is shown and False is returned.
        strDBname = WinPfad("BKB", False) & ProNr & ".BP3KS"
        'A) prüfen, ob Datei vorhanden ist....
        If DateiVorhandenOrStruktur(strDBname, "lbdistru32.bp3lb") Then
            ' True for the element-calculation scheme, which makes the generated default name end
            ' in "Kalkulation" rather than "Schätzung".
            Dim bIsElement As Boolean = (parArt = cKoKostenGrpHead.NachElemente)
            'E) und Rest vorbereiten:
            BKBNet.NachLBoderDIN = parArt 'Bezeichnung
            BKBNet.ProjektID = Me.ID

            '18.02.2010 KG Kostenplanung-Vergleich: OK
            BKBNet.bVergl = parVergl

            ' The running number is one above the value GetMAXLfdNr reports, taken before the
            ' estimate is saved.
            BKBNet.LfdNr = BKBNet.GetMAXLfdNr + 1
            BKBNet.Erstellungsdatum = Now

            ' Name rules: empty gives the standard name, "$text$" gives text plus a blank plus the
            ' standard name, "$$" gives the standard name alone, and anything else is used
            ' unchanged.
            If String.IsNullOrEmpty(parSchaetzBez) = True Then
                BKBNet.Bezeichnung = GetStandardBezForBKBNet(BKBNet.Erstellungsdatum, bIsElement)
            Else
                If parSchaetzBez.StartsWith("$") And parSchaetzBez.EndsWith("$") Then
                    'dann kommt die parSchaetzBez von den Einstellungen, also konfigurierbar
                    If parSchaetzBez.Length > 2 Then
                        ' Replace removes every dollar sign, including inner ones, so "$A$B$"
                        ' yields "AB".
                        Dim strB As String = parSchaetzBez.Replace("$", "")
                        BKBNet.Bezeichnung = strB & " " & GetStandardBezForBKBNet(BKBNet.Erstellungsdatum, bIsElement)
                    Else
                        BKBNet.Bezeichnung = GetStandardBezForBKBNet(BKBNet.Erstellungsdatum, bIsElement)
                    End If
                Else
                    BKBNet.Bezeichnung = parSchaetzBez
                End If
            End If
            ' Uniqueness is checked per scheme, project and name, over both bVergl values, since
            ' bVergl is not part of the query.
            strSQL = "SELECT COUNT(*) AS ANZ FROM BKBNet WHERE NachLBoderDIN = '" & Replace(BKBNet.NachLBoderDIN, "'", "''") & "' AND ProjektID = " & BKBNet.ProjektID & " AND Bezeichnung = '" & Replace(BKBNet.Bezeichnung, "'", "''") & "'"
            col = BPDBEngine.SetUpSELECT(BKBNet.FullDatabaseName, strSQL)
            If col.Count > 0 AndAlso CInt(col(0)("ANZ")) > 0 Then
                ' Without the overwrite prompt the user is told to choose another name and False
                ' is returned; with it, a Yes leads to deleting the existing estimate and
                ' recreating it.
                If parWennDaFrage = False Then
                    MsgBox(Trt("Bezeichnung für diese Kostenschätzung schon vorhanden. Bitte wählen Sie eine andere Bezeichnung."), MsgBoxStyle.Information, Trt("Neu Schätzung anlegen"))
                Else
                    If MsgBox(Trt("Kostenschätzung schon vorhanden.") & " (" & BKBNet.Bezeichnung & ") " & Trt("Soll überschrieben werden?"), MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal Or MsgBoxStyle.Question, Trt("Neue Schätzung/Kalkulation anlegen")) = MsgBoxResult.Yes Then
                        'einlesen der ID der zu löschenden Schätzung:
                        Dim idSchaetz As Integer = 0
                        strSQL = "SELECT ID AS ID FROM BKBNet WHERE NachLBoderDIN = '" & Replace(BKBNet.NachLBoderDIN, "'", "''") & "' AND ProjektID = " & BKBNet.ProjektID & " AND Bezeichnung = '" & Replace(BKBNet.Bezeichnung, "'", "''") & "'"
                        col = BPDBEngine.SetUpSELECT(BKBNet.FullDatabaseName, strSQL)
                        If col.Count > 0 Then
                            idSchaetz = col(0)("ID")
                            strKeyBK = "K" & idSchaetz.ToString
                            ' delKostenschaetzung reads the estimate from KoBKBNetCol, so it is
                            ' loaded first when missing; this Laden replaces the collection with
                            ' that single estimate.
                            If KoBKBNetCol.Contains(strKeyBK) = False Then Laden(idSchaetz)
                            'wegschmeißen und neu anlegen:
                            delKostenschaetzung(strKeyBK, False)
                            ' The name passed on is already resolved, so dollar markers are not
                            ' applied twice; the recursive call repeats the duplicate check, which
                            ' now passes because the old row is gone.
                            bOK = neuKostenschaetzung(BKBNet.NachLBoderDIN, BKBNet.Bezeichnung, parBruttoFlag, parWaehrung, parMWStSatz, BKBNet.bVergl, parWennDaFrage)
                            neuKostenschaetzung = bOK
                            Exit Function
                        End If
                    End If
                End If
                ' Reached when the name exists and the user declined, or the existing ID could not
                ' be read; nothing is created.
                neuKostenschaetzung = bOK
                Exit Function
            End If
            '19.08.2011 KG Kostenplanungs-Übersicht: wahlschalter 'netto'
            BKBNet.BruttoFlag = parBruttoFlag
            BKBNet.Waehrung = parWaehrung
            BKBNet.MWStLosBauFre = parMWStSatz
            BKBNet.ShowInUebersicht = True  '24.09.2013
            ' BKBNet.ID is read after Speichern and used both for the collection key and as KoID
            ' of the key figures created next.
            BKBNet.Speichern()
            strKeyBK = "K" & BKBNet.ID
            Call erstelleKenngroessen(BKBNet.ID, strDBname)
            ' The cost-group head is looked up by the scheme name; only when it exists, comes from
            ' the customer and the project's first free name field is empty is the scheme written
            ' there and the project saved.
            Dim kh As New cBaseKostenGrpHead
            kh.Name = parArt
            kh.Laden()
            '13.05.2013 KG Kostenplanung wenn das Infofeld frei ist, mit der gewählten Bezeichnung füllen
            '           wenn es vom Kunden ist...
            If (kh.ID > 0) AndAlso (kh.VonKunde = True) AndAlso (Me.KGFrei_Name1 = "") Then
                Me.KGFrei_Name1 = parArt
                Me.Speichern()
            End If
            ' The new estimate is found under strKeyBK only if it passes the current LadenTyp and
            ' the global scheme filter; otherwise the saved object itself becomes the current one.
            Me.Laden()
            ' Reloading may leave the new estimate out of KoBKBNetCol, so the saved object is then
            ' used directly and given its parent link by hand.
            If KoBKBNetCol.Contains(strKeyBK) Then
                Me.KoBKBNetAktuell = KoBKBNetCol(strKeyBK)
            Else
                BKBNet.KoProjektParent = Me
                Me.KoBKBNetAktuell = BKBNet
            End If
            bOK = True
        Else
            MsgBox("Datei:" & WinPfad("BKB", False) & ProNr & ".BP3KSkonnte nicht angelegt werden", MsgBoxStyle.Information, "Kostenschaetzung neu")
        End If
        neuKostenschaetzung = bOK
    End Function
    ''' <summary>
    ''' Creates one key-figure row in the estimate's detail file for each master entry in
    ''' DPOOL.BP3DB, in SortIndex order, with amount 0 except for the area and volume codes the
    ''' project carries.
    ''' </summary>
    Private Sub erstelleKenngroessen(ByVal parKoID As Integer, ByVal parDBNameDetails As String)
        Dim col As List(Of SingleDBObj)
        col = BPDBEngine.GetObjectResultList(WinPfad("System", False) & "DPOOL.BP3DB", GetType(cBaseKoKenngroessen), "", "[SortIndex]", Nothing, Nothing)
        For Each OBJ As cBaseKoKenngroessen In col
            Dim KenngOBJ As New cKoBKBNetKenngroessen
            KenngOBJ.FullDatabaseName = parDBNameDetails
            KenngOBJ.KoID = parKoID
            KenngOBJ.KoKenngroessenKuerzel = OBJ.Kuerzel
            KenngOBJ.Bezeichnung = OBJ.Bezeichnung
            KenngOBJ.Dimension = OBJ.Dimension
            KenngOBJ.SortIndex = OBJ.SortIndex
            KenngOBJ.Menge = 0
            KenngOBJ.Aktualisierung = Now
            KenngOBJ.LastUser = False
            ' Matched case-sensitively against the exact codes; every other code keeps amount 0.
            Select Case KenngOBJ.KoKenngroessenKuerzel
                Case "HNF"
                    KenngOBJ.Menge = Me.HNF
                Case "WF"
                    KenngOBJ.Menge = Me.WF
                Case "BGF"
                    KenngOBJ.Menge = Me.BGF
                Case "BRI"
                    KenngOBJ.Menge = Me.BRI
            End Select
            KenngOBJ.Speichern()
        Next
    End Sub
    ''' <summary>
    ''' Deletes one estimate given by its collection key; Collection.Item throws when the key is
    ''' missing, so the estimate must be loaded first.
    ''' </summary>
    Public Sub delKostenschaetzung(ByVal parSchluessel As String, ByVal parOhneLaden As Boolean)
        Dim ko As cKoBKBNet = KoBKBNetCol.Item(parSchluessel)
        ' Details are loaded only when none are in memory, and always before any deletion step
        ' runs.
        If ko.KoBKBNetDetailCol.Count = 0 Then ko.Laden()
        ' Order: key-figure measurements, key-figure rows, detail measurements, ELE and EP
        ' factors, detail rows, then the estimate row; the in-memory collections and tree are
        ' cleared to match.
        ko.MassenLoeschenAlleKenngroessen()
        'hier noch die Kenngrößen löschen, geht über ko-ID
        Dim strSQL As String = "DELETE FROM [BKBNetKenngroessen] WHERE [KoID] = " & ko.ID
        BPDBEngine.SetUpNonSELECT(ko.DBNameOfDetail, strSQL)
        ko.KoBKBNetKenngroessenCol.Clear()
        ko.MassenLoeschenAlle()
        ko.MassenELEFaktorLoeschenAlle()
        ko.MassenEPFaktorLoeschenAlle()
        strSQL = "DELETE FROM [BKBNetDetail] WHERE [KoID] = " & ko.ID
        BPDBEngine.SetUpNonSELECT(ko.DBNameOfDetail, strSQL)
        ko.KoBKBNetDetailCol.Clear()
        ko.TvDetailTree.Nodes.Clear()
        ko.Loeschen()
        ' Unless suppressed, the collection is reloaded, which also resets KoBKBNetAktuell;
        ' neuKostenschaetzung relies on this reload before it recreates the estimate.
        If Not parOhneLaden Then Laden()
    End Sub
    ''' <summary>
    ''' Copies the source tree into a target whose tree is at most one level deep: root values
    ''' first, then each first-level branch through copyAst, then the key figures, and finally the
    ''' target is reloaded and optionally zeroed and recalculated.
    ''' </summary>
    Sub copyKostenschaetzung(ByVal parQuelle As cKoBKBNet, ByVal parZiel As cKoBKBNet, ByVal parNurStruktur As Boolean, ByVal parMitWerten As Boolean, ByVal parMitMassen As Boolean)
        ' Returns without copying when the target already has a deeper tree.
        If parZiel.MaxLevelOfTvDetailTree > 1 Then Exit Sub '<=VORSICHT MITDENKEN & Meinung einholen

        Dim itm As Windows.Forms.TreeNode
        'hier versuche ich eine Schnell-Kopie:
        'A Schritt 1 kopieren Struktur
        Dim detQ, detZ As cKoBKBNetDetail
        ' Both estimates need a loaded tree whose first root node carries a cKoBKBNetDetail in
        ' Tag.
        detQ = parQuelle.TvDetailTree.Nodes(0).Tag
        detZ = parZiel.TvDetailTree.Nodes(0).Tag
        detZ.Dimension = detQ.Dimension
        detZ.HierStufe = 0
        detZ.Menge = detQ.Menge
        detZ.EP = detQ.EP
        detZ.GPBudget = detQ.GPBudget
        detZ.GPBudgetErrechnet = detQ.GPBudgetErrechnet
        detZ.GPSchaetz = detQ.GPSchaetz
        detZ.GPSchaetzErrechnet = detQ.GPSchaetzErrechnet
        'Zum schluß update....
        detZ.Speichern()
        For Each itm In parQuelle.TvDetailTree.Nodes(0).Nodes
            '1. Param = Quelldetail, 2. Param = Zieldetail
            parQuelle.copyAst(CType(itm.Tag, cKoBKBNetDetail), CType(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail), parZiel.TvDetailTree.Nodes(0).Level, parZiel.TvDetailTree.Nodes(0).Index, parNurStruktur, True)
        Next
        'kopieren der Kenngrößen bzw Projektinhalte.....
        copyKenngroessen(parQuelle, parZiel, True)

        'B Schritt 2: Detailwerte
        parZiel.Laden() '<=hier den Balken schon laden, um die ID zu bekommen....
        ' Without values, setBKBNetDetailNull is applied from the target root after the reload,
        ' since the reload provides the target root's ID.
        If Not parMitWerten Then parZiel.setBKBNetDetailNull(CType(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).ID)
        ' Structure-only copies recalculate budget and estimate totals, GPBudget first and
        ' GPSchaetz second.
        If parNurStruktur Then
            parZiel.NewCalcAll("GPBudget", False)
            parZiel.NewCalcAll("GPSchaetz", False)
        End If
    End Sub
    ''' <summary>
    ''' Variant that copies all source detail rows except the root in one INSERT INTO ... SELECT and
    ''' then repairs their ParentID values leaf by leaf through correctParentIDs.
    ''' </summary>
    Sub copyKostenschaetzung_MIT_INSERT_INTO(ByVal parQuelle As cKoBKBNet, ByVal parZiel As cKoBKBNet, ByVal parNurStruktur As Boolean, ByVal parMitWerten As Boolean, ByVal parMitMassen As Boolean)
        '02.07.2010
        Dim strAttribs As String
        Dim itm As Windows.Forms.TreeNode
        'hier versuche ich eine Schnell-Kopie:
        'A Schritt 1 kopieren Struktur
        Dim detQ, detZ As cKoBKBNetDetail
        Dim oItem As System.Reflection.PropertyInfo

        If parZiel.MaxLevelOfTvDetailTree > 1 Then Exit Sub '<=VORSICHT MITDENKEN & Meinung einholen

        detQ = parQuelle.TvDetailTree.Nodes(0).Tag
        detZ = parZiel.TvDetailTree.Nodes(0).Tag
        detZ.Dimension = detQ.Dimension
        detZ.HierStufe = 0
        detZ.Menge = detQ.Menge
        detZ.EP = detQ.EP
        detZ.GPBudget = detQ.GPBudget
        detZ.GPBudgetErrechnet = detQ.GPBudgetErrechnet
        detZ.GPSchaetz = detQ.GPSchaetz
        detZ.GPSchaetzErrechnet = detQ.GPSchaetzErrechnet
        'Zum schluß update....
        detZ.Speichern()

        'Kopie unter Verwendung von insert into: zuerst Column-Titel filtern
        strAttribs = ""
        ' The column list comes from every property marked IsDBField, except the primary key and
        ' VID, with KoID replaced by the target's ID; for properties ID (key), KoID, ParentID, Nr
        ' and target KoID 42 it becomes "42 AS KoID, ParentID, Nr".
        For Each oItem In detQ.GetType.GetProperties
            Dim proinfoAttr As Qualevia.Allgemein.DB.IsDBFieldAttribute
            Dim oDBFieldAttribs() As Object = oItem.GetCustomAttributes(GetType(Qualevia.Allgemein.DB.IsDBFieldAttribute), True)
            'die aktuellen KoIDs kommen hier durcheinander, weil sie schon Werte tragen, von der Quelltabelle......
            For Each proinfoAttr In oDBFieldAttribs
                If proinfoAttr.IsPrimeryKey = False AndAlso oItem.Name.ToUpper <> "VID".ToUpper Then
                    If oItem.Name.ToUpper = "KoID".ToUpper Then
                        strAttribs &= detZ.KoID.ToString & " AS KoID, "
                    Else
                        strAttribs &= oItem.Name & ", "
                    End If
                End If
            Next

        Next
        ' Drops the trailing ", "; at least one qualifying column is needed, or Substring gets a
        ' negative length and throws.
        strAttribs = strAttribs.Substring(0, strAttribs.Length - 2)
        Dim strSQL As String = ""
        ' The IN clause names the target file, so the statement runs on the source file and writes
        ' into the target.
        strSQL = "INSERT INTO BKBNetDetail IN '" & detZ.FullDatabaseName & "' "
        strSQL &= "SELECT " & strAttribs & " FROM BKBNetDetail "
        strSQL &= "WHERE KoID = " & detQ.KoID.ToString & " AND ID <> " & detQ.ID.ToString
        BPDBEngine.SetUpNonSELECT(detQ.FullDatabaseName, strSQL)

        Dim hashLeafIDs As New Hashtable
        Dim hashParentIDs As Collections.Hashtable


        itm = parQuelle.TvDetailTree.Nodes(0) ' hash wird immer neu angelegt:

        ' Maps a source parent ID to its copied ID and is shared by all leaves of this copy, so
        ' each parent is looked up in the target only once.
        hashParentIDs = New Collections.Hashtable

        ' Collects every leaf of the source tree; correctParentIDs then walks upward from each
        ' leaf.
        parQuelle.getAllLeafsBKBNetDetailRekursiv(itm, hashLeafIDs)
        For Each det As cKoBKBNetDetail In hashLeafIDs.Values

            Me.correctParentIDs(det, parZiel.ID, detZ.FullDatabaseName, hashParentIDs)

        Next

        'kopieren der Kenngrößen bzw Projektinhalte.....
        copyKenngroessen(parQuelle, parZiel, True)

        'B Schritt 2: Detailwerte
        parZiel.Laden() '<=hier den Balken schon laden, um die ID zu bekommen....
        If Not parMitWerten Then parZiel.setBKBNetDetailNull(CType(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).ID)
        If parNurStruktur Then
            parZiel.NewCalcAll("GPBudget", False)
            parZiel.NewCalcAll("GPSchaetz", False)
        End If
    End Sub
    ''' <summary>
    ''' Most complete copy variant: it supports both database modes, can limit the copy to structure
    ''' rows, copies measurements on request and converts between gross and net when the two
    ''' estimates differ.
    ''' </summary>
    Sub copyKostenschaetzung_MIT_INSERT_INTO_UND_CorrectParentIDsModified(ByVal parQuelle As cKoBKBNet, ByVal parZiel As cKoBKBNet, ByVal parNurStruktur As Boolean, ByVal parMitWerten As Boolean, ByVal parMitMassen As Boolean, Optional parDontCalcBruttoNetto As Boolean = False)
        '29.08.2011 durch DontCalcBruttoNetto abgeändert, um beim Kopieren nicht zu brutto/netto zu rechnen

        If parZiel.MaxLevelOfTvDetailTree > 1 Then Exit Sub '<=VORSICHT MITDENKEN & Meinung einholen

        'hier versuche ich eine Schnell-Kopie: A Schritt 1 kopieren Struktur
        Dim detQ, detZ As cKoBKBNetDetail
        Dim oItem As System.Reflection.PropertyInfo
        'Bruttoflag von Quelle und Ziel merken
        Dim parBruttoFlagZiel As Boolean
        Dim parBruttoFlagQuelle As Boolean
        detQ = parQuelle.TvDetailTree.Nodes(0).Tag
        detZ = parZiel.TvDetailTree.Nodes(0).Tag

        ' Both flags are taken before anything is written; the conversion at the end compares
        ' them.
        parBruttoFlagQuelle = parQuelle.BruttoFlag
        parBruttoFlagZiel = parZiel.BruttoFlag

        detZ.Dimension = detQ.Dimension
        detZ.HierStufe = 0
        detZ.Menge = detQ.Menge
        detZ.EP = detQ.EP
        detZ.EPFaktor = detQ.EPFaktor
        detZ.EPZuschlag = detQ.EPZuschlag
        detZ.GPSchaetzErrechnet = detQ.GPSchaetzErrechnet
        detZ.GPSchaetz = detQ.GPSchaetz
        detZ.GPBudgetErrechnet = detQ.GPBudgetErrechnet
        detZ.GPBudget = detQ.GPBudget
        'Zum schluß update....
        detZ.Speichern()

        'Kopie unter Verwendung von insert into: zuerst Column-Titel filtern
        Dim strAttribs As String = ""
        Dim strInsertINTOSQL As String = "", strSelect As String

        ' strAttribs lists every non-key field, VID included, as insert columns; strInsertINTOSQL
        ' is the matching SELECT list with KoID set to the target ID and, outside mode 1, VID set
        ' to the target project ID. For fields KoID, ParentID, VID, target 42 and project 7 it
        ' reads "42 AS KoID, ParentID, 7 AS VID".
        For Each oItem In detQ.GetType.GetProperties
            Dim oDBFieldAttribs() As Object = oItem.GetCustomAttributes(GetType(Qualevia.Allgemein.DB.IsDBFieldAttribute), True)
            For Each proinfoAttr As Qualevia.Allgemein.DB.IsDBFieldAttribute In oDBFieldAttribs
                If proinfoAttr.IsPrimeryKey = False Then
                    strAttribs &= oItem.Name & ", "
                    If oItem.Name.ToUpper <> "VID".ToUpper Then
                        If oItem.Name.ToUpper = "KoID".ToUpper Then
                            strInsertINTOSQL &= detZ.KoID.ToString & " AS KoID, "
                        Else
                            strInsertINTOSQL &= oItem.Name & ", "
                        End If
                    Else
                        If BPDBEngine.GETDBMode() <> 1 Then strInsertINTOSQL &= parZiel.KoProjektParent.ID.ToString & " AS VID, "
                    End If
                End If
            Next
        Next

        strAttribs = strAttribs.Substring(0, strAttribs.Length - 2)

        strInsertINTOSQL = strInsertINTOSQL.Substring(0, strInsertINTOSQL.Length - 2)
        strSelect = ""
        ' In mode 1 the target file is named through the IN clause and VID is neither selected nor
        ' filtered; otherwise the columns are listed explicitly and the source rows are restricted
        ' to the source project's VID.
        If BPDBEngine.GETDBMode() = 1 Then
            strSelect = "INSERT INTO BKBNetDetail IN '" & detZ.FullDatabaseName & "' "
            strSelect &= "SELECT " & strInsertINTOSQL & " FROM BKBNetDetail "
            strSelect &= "WHERE KoID = " & detQ.KoID.ToString & " AND ID <> " & detQ.ID.ToString & " "
        Else
            strSelect = "@INSERT INTO BKBNetDetail (" & strAttribs & ") "
            strSelect &= "SELECT " & strInsertINTOSQL & " FROM BKBNetDetail "
            strSelect &= "WHERE KoID = " & detQ.KoID.ToString & " AND ID <> " & detQ.ID.ToString & " AND VID = " & parQuelle.KoProjektParent.ID.ToString
        End If

        ' Appended to either statement's WHERE, so a structure-only copy takes just rows whose
        ' Kennung is PRONR, LOSNR or BAUNR.
        If parNurStruktur = True Then
            strSelect &= " AND Kennung IN ('PRONR', 'LOSNR', 'BAUNR')"
        End If

        BPDBEngine.SetUpNonSELECT(detQ.FullDatabaseName, strSelect)
        ' The inserted rows still carry source ParentID values; this step rewires them to target
        ' IDs and copies measurements if requested.
        correctParentIDsModified(detQ, detZ, parMitMassen)
        'kopieren der Kenngrößen bzw Projektinhalte.....
        copyKenngroessen(parQuelle, parZiel, True)
        'B Schritt 2: Detailwerte
        parZiel.Laden() '<=hier den Balken schon laden, um die ID zu bekommen....
        If Not parMitWerten Then parZiel.setBKBNetDetailNull(CType(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).ID)
        If parNurStruktur Then
            parZiel.NewCalcAll("GPBudget", False)
            parZiel.NewCalcAll("GPSchaetz", False)
        End If

        '30.08.2011 bei abweichender Brutto/Netto-Einstellung umrechnen:
        If parBruttoFlagQuelle <> parBruttoFlagZiel And Not parDontCalcBruttoNetto Then
            parZiel.NewCalc4ChangeMwst(parBruttoFlagQuelle, parBruttoFlagZiel)
        End If

    End Sub

    ''' <summary>
    ''' For one source detail, finds the target copy of its parent and points the target copies of
    ''' the detail at it, then repeats for the parent unless that parent came from the cache, whose
    ''' chain was already handled.
    ''' </summary>
    Private Sub correctParentIDs(ByVal parDetailQuell As cKoBKBNetDetail, ByVal parKoIDZiel As Long, ByVal parFulldatabaseNameZiel As String, ByVal parHashParentIDs As Hashtable)
        'Parent-Element bereitstellen
        Dim prEtl As cKoBKBNetDetail = parDetailQuell.KoBKBNetParent.GetParent(parDetailQuell)

        'wenn Parent Nothing ist, dann sind wir im Root-Node, hier braucht man nichts anpassen
        If Not prEtl Is Nothing Then
            Dim strUpdateSQL As String = ""
            'ParentID von Original-Parent auf kopierte Parent-ID ändern.....
            Dim Gefunden As Boolean = False
            Dim lngZielParentID As Long
            ' On a cache miss the parent's copy is found by its ParentID, Kennung and Nr; this
            ' works because the copied parent row still holds the source grandparent ID until the
            ' recursive call for that parent rewrites it.
            If parHashParentIDs.ContainsKey(prEtl.ID) Then
                lngZielParentID = parHashParentIDs(prEtl.ID)
                Gefunden = True
            Else
                strUpdateSQL = "SELECT ID FROM BKBNetDetail WHERE "
                strUpdateSQL &= "KoID = " & parKoIDZiel.ToString & " AND "
                strUpdateSQL &= "ParentID = " & prEtl.ParentID.ToString & " AND "
                strUpdateSQL &= "Kennung = '" & prEtl.Kennung & "' AND "
                strUpdateSQL &= "Nr = '" & prEtl.Nr & "'"
                Dim colux As List(Of Hashtable) = BPDBEngine.SetUpSELECT(parFulldatabaseNameZiel, strUpdateSQL)
                If colux.Count > 0 Then
                    lngZielParentID = colux(0)("ID")
                    If Gefunden = False Then
                        parHashParentIDs.Add(prEtl.ID, lngZielParentID)
                    End If
                Else
                    ' Without a matching parent copy, a message is shown and this chain stops;
                    ' other leaves are still processed by the caller.
                    MsgBox("Es ist ein Fehler beim Kopieren einer Kostenschaetzung aufgetreten", MsgBoxStyle.Critical, "cKoProjekt.correctParentIDs")
                    Exit Sub
                End If
            End If
            ' Rewrites every target row of the estimate that still points at the source parent and
            ' has the detail's Kennung and Nr.
            strUpdateSQL = "UPDATE BKBNetDetail SET ParentID = " & lngZielParentID.ToString & " WHERE "
            strUpdateSQL &= "KoID = " & parKoIDZiel.ToString & " AND "
            strUpdateSQL &= "ParentID = " & prEtl.ID.ToString & " AND "
            strUpdateSQL &= "Kennung = '" & parDetailQuell.Kennung & "' AND "
            strUpdateSQL &= "Nr = '" & parDetailQuell.Nr & "'"

            BPDBEngine.SetUpNonSELECT(parFulldatabaseNameZiel, strUpdateSQL)
            'zum Schluss der rekursive Aufruf
            If Gefunden = False Then
                correctParentIDs(prEtl, parKoIDZiel, parFulldatabaseNameZiel, parHashParentIDs)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pairs source and target detail IDs, copies quantity and ELE-factor measurements to the
    ''' paired targets when requested, otherwise clears the measurement flags in the target, and
    ''' finally moves the target children of every pair from the source ID to the target ID.
    ''' </summary>
    Private Sub correctParentIDsModified(ByVal parDetailRootQuell As cKoBKBNetDetail, ByVal parDetailRootZiel As cKoBKBNetDetail, ByVal parMitAufmass As Boolean)
        '31.12.2010 modified....
        'zuerst die Elemente mit Aufmaß aus der Quelle sammeln:
        Dim colMengeKZ As Collection
        Dim oItem As cKoBKBNetDetail
        Dim colELEFaktorKZ As Collection
        Dim utaltArr As List(Of Collections.Hashtable)
        Dim BKBNet As cKoBKBNet
        Dim strUpdateSQL As String
        Dim itm As TreeNode
        Dim ht As Hashtable, det As cKoBKBNetDetail

        BKBNet = parDetailRootQuell.KoBKBNetParent
        'init ...
        parMitAufmass = parMitAufmass
        colELEFaktorKZ = New Collection
        colMengeKZ = New Collection
        ' Only details flagged with MengeKZ or ELEFaktorKZ carry measurements; when none are
        ' flagged the copy continues as if no measurements were requested.
        If parMitAufmass = True Then
            For Each oItem In BKBNet.KoBKBNetDetailCol.Values
                If oItem.MengeKZ = True Then colMengeKZ.Add(oItem, "D" & oItem.ID)
                If oItem.ELEFaktorKZ = True Then colELEFaktorKZ.Add(oItem, "D" & oItem.ID)
            Next
            'hier gibts kein Aufmaß, wenn beide Collections leer sind:
            If colMengeKZ.Count = 0 And colELEFaktorKZ.Count = 0 Then parMitAufmass = False
        End If

        ' With measurements the leaf pairs are kept, because leaves carry measurements that must
        ' find their target ID.
        utaltArr = getCorrespondingIDHash(parDetailRootQuell, parDetailRootZiel, parMitAufmass)

        'jetzt mit Aufmaß
        If parMitAufmass = True Then
            Dim BKBNetZiel As cKoBKBNet
            Dim iCol, idheZiel As Integer
            Dim Hset As Hashtable

            BKBNetZiel = parDetailRootZiel.KoBKBNetParent


            '11.04.2011: es müssen ALLE Aufmaße kopiert werden
            For iCol = 0 To 1 '0 = Mengen, 1 = ELEFaktoren
                If iCol = 0 Then    'Mengen kopieren
                    For Each oItem In colMengeKZ
                        For Each Hset In utaltArr
                            If CLng(Hset.Item("IDQUELL")) = oItem.ID Then
                                'dann ist die Quell-ID getroffen... neue ID nehmen und raus:
                                idheZiel = CLng(Hset.Item("IDZIEL"))
                                oItem.MassenKopieren(parDetailRootZiel.FullDatabaseName, "KSDETAIL", idheZiel, BKBNetZiel.ProjektID, BKBNetZiel.ID)
                                Exit For
                            End If
                        Next
                    Next
                ElseIf iCol = 1 Then    'ELEFaktoren kopieren
                    For Each oItem In colELEFaktorKZ
                        For Each Hset In utaltArr
                            If CLng(Hset.Item("IDQUELL")) = oItem.ID Then
                                'dann ist die Quell-ID getroffen... neue ID nehmen und raus:
                                idheZiel = CLng(Hset.Item("IDZIEL"))
                                oItem.ELEFaktorMassenKopieren(parDetailRootZiel.FullDatabaseName, "KSELEFAKTOR", idheZiel, BKBNetZiel.ProjektID, BKBNetZiel.ID)
                                Exit For
                            End If
                        Next
                    Next
                End If
            Next

            Dim hashLeafIDs As New Hashtable
            itm = BKBNet.TvDetailTree.Nodes(0)

            BKBNet.getAllLeafsBKBNetDetailRekursiv(itm, hashLeafIDs)
            ' Leaf pairs are then removed, as getCorrespondingIDHash does without leaves, so only
            ' pairs for parents reach the ParentID rewrite.
            For Each det In hashLeafIDs.Values
                'Blätter aus der Liste entfernen
                For Each ht In utaltArr
                    If CLng(ht.Item("IDQUELL")) = det.ID Then
                        ' Removing from the list inside For Each is followed at once by Exit For,
                        ' so the changed list is not enumerated further.
                        utaltArr.Remove(ht)
                        Exit For
                    End If
                Next

            Next

        Else        'jetzt noch das nicht benötigte Aufmaß wegnehmen...
            ' Without measurement copies the target keeps no quantity or ELE-factor flags.
            strUpdateSQL = "UPDATE BKBNetDetail SET MengeKZ = False WHERE KoID = " & parDetailRootZiel.KoBKBNetParent.ID.ToString & " "
            strUpdateSQL &= "AND MengeKZ = True "
            BPDBEngine.SetUpNonSELECT(parDetailRootZiel.FullDatabaseName, strUpdateSQL)

            '20.07.2011 KG Kostenplanung: ELE-Faktoren löschen
            strUpdateSQL = "UPDATE BKBNetDetail SET ELEFaktorKZ = False WHERE KoID = " & parDetailRootZiel.KoBKBNetParent.ID.ToString & " "
            strUpdateSQL &= "AND ELEFaktorKZ = True "
            BPDBEngine.SetUpNonSELECT(parDetailRootZiel.FullDatabaseName, strUpdateSQL)

        End If

        'zum Schluss die ParentIDs im Ziel umsetzen
        ' The rows of every pair are listed before the first UPDATE, so a row moved to a target ID
        ' that equals a later source ID is not moved again.
        Dim q As String = ""
        ' Entry i holds the child IDs for utaltArr(i), comma-separated; for pair 5 to 105 with
        ' children 106 and 107 it is "106,107", giving "UPDATE ... SET ParentID = 105 ... ID IN
        ' (106,107)".
        Dim IDListen As New List(Of String)
        For Each ht In utaltArr
            q = "SELECT ID FROM BKBNetDetail WHERE "
            q &= "KoID = " & parDetailRootZiel.KoID.ToString & " AND "
            q &= "ParentID = " & ht.Item("IDQUELL").ToString
            Dim strIDs As String = ""
            For Each htRow As Hashtable In BPDBEngine.SetUpSELECT(parDetailRootZiel.FullDatabaseName, q)
                strIDs = strIDs & CLng(htRow("ID")).ToString & ","
            Next
            IDListen.Add(strIDs.TrimEnd(","c))
        Next
        For i As Integer = 0 To utaltArr.Count - 1

            ' Lets the window process messages during a long update run, so event handlers may run
            ' in between.
            System.Windows.Forms.Application.DoEvents()
            ' An empty list means the source ID has no children in the target, and no UPDATE is
            ' issued.
            If IDListen(i) <> "" Then
                q = "UPDATE BKBNetDetail SET ParentID = " & utaltArr(i).Item("IDZIEL").ToString & " WHERE "
                q &= "KoID = " & parDetailRootZiel.KoID.ToString & " AND "
                q &= "ID IN (" & IDListen(i) & ")"
                BPDBEngine.SetUpNonSELECT(parDetailRootZiel.FullDatabaseName, q)
            End If
        Next

    End Sub

    'Hilfsfunktion - gibt Hashes aus Quell-ID und Ziel-ID aus: 1 = 10, 2 = 20 etc.
    Private Function getCorrespondingIDHash(ByVal parDetailRootQuell As cKoBKBNetDetail, ByVal parDetailRootZiel As cKoBKBNetDetail, ByVal parMitBlaetter As Boolean) As List(Of Hashtable)
        '31.12.2010
        Dim strSqlFindParentID As String = ""
        Dim colux As List(Of Hashtable)

        If parDetailRootQuell.FullDatabaseName = parDetailRootZiel.FullDatabaseName And BPDBEngine.GETDBMode() = 1 Then
            strSqlFindParentID = "SELECT BKBDet1.ID AS IDQUELL, BKBDet2.ID AS IDZIEL FROM "
            strSqlFindParentID &= "BKBNetDetail AS BKBDet1, BKBNetDetail AS BKBDet2 WHERE "
            strSqlFindParentID &= "BKBDet1.KoID = " & parDetailRootQuell.KoID.ToString & " AND "
            strSqlFindParentID &= "BKBDet2.KoID = " & parDetailRootZiel.KoID.ToString & " AND "
            strSqlFindParentID &= "BKBDet1.ParentID = BKBDet2.ParentID AND "
            strSqlFindParentID &= "BKBDet1.Kennung = BKBDet2.Kennung AND "
            strSqlFindParentID &= "BKBDet1.Nr = BKBDet2.Nr"
            colux = BPDBEngine.SetUpSELECT(parDetailRootQuell.FullDatabaseName, strSqlFindParentID)
        Else


            strSqlFindParentID = "SELECT ID, ParentID, Kennung, Nr FROM "
            strSqlFindParentID &= "BKBNetDetail WHERE "
            strSqlFindParentID &= "KoID = ?"
            Dim strSQL2 As String = strSqlFindParentID.Replace("?", parDetailRootZiel.KoID.ToString)
            Dim colz As List(Of Hashtable) = BPDBEngine.SetUpSELECT(parDetailRootZiel.FullDatabaseName, strSQL2)
            Dim strSQL1 As String = strSqlFindParentID.Replace("?", parDetailRootQuell.KoID.ToString)
            Dim colq As List(Of Hashtable) = BPDBEngine.SetUpSELECT(parDetailRootQuell.FullDatabaseName, strSQL1)

            colux = New List(Of Collections.Hashtable)
            Dim htz, htq, ht As Hashtable
            ' Each target row takes the first source row with the same ParentID that either has
            ' ParentID 0, which pairs the two roots without comparing Kennung and Nr, or has the
            ' same Kennung and Nr; rows without a match get no pair.
            For Each htz In colz
                For Each htq In colq
                    If CLng(htz.Item("ParentID".ToUpper)) = CLng(htq.Item("ParentID".ToUpper)) And CLng(htz.Item("ParentID".ToUpper)) = 0 Then
                        ht = New Collections.Hashtable
                        ht.Add("IDQUELL", CLng(htq.Item("ID")))
                        ht.Add("IDZIEL", CLng(htz.Item("ID")))
                        colux.Add(ht)
                        Exit For
                    ElseIf CLng(htz.Item("ParentID".ToUpper)) = CLng(htq.Item("ParentID".ToUpper)) And CStr(htz.Item("Kennung".ToUpper)) = CStr(htq.Item("Kennung".ToUpper)) And CStr(htz.Item("Nr".ToUpper)) = CStr(htq.Item("Nr".ToUpper)) Then
                        ht = New Collections.Hashtable
                        ht.Add("IDQUELL", CLng(htq.Item("ID")))
                        ht.Add("IDZIEL", CLng(htz.Item("ID")))
                        colux.Add(ht)
                        Exit For
                    End If
                Next
            Next
        End If

        'ohne Blätter: die Blatt-IDs aus der Liste entfernen
        If parMitBlaetter = False Then
            Dim hashUnkorrekteLeafIDs As New Hashtable
            Dim koBKBNetQuell As cKoBKBNet = parDetailRootQuell.KoBKBNetParent
            Dim itm As System.Windows.Forms.TreeNode = koBKBNetQuell.TvDetailTree.Nodes(0)
            Dim ht As Hashtable
            Dim det As cKoBKBNetDetail

            koBKBNetQuell.getAllLeafsBKBNetDetailRekursiv(itm, hashUnkorrekteLeafIDs)

            For Each det In hashUnkorrekteLeafIDs.Values
                For Each ht In colux
                    If CLng(ht.Item("IDQUELL")) = det.ID Then
                        colux.Remove(ht)
                        Exit For
                    End If
                Next
            Next
        End If
        getCorrespondingIDHash = colux
    End Function
    ''' <summary>
    ''' Copies every loaded key figure of the source into the project's BKB file with the target's
    ''' ID; the amount is always copied, the measurement flag and measurement entries only when
    ''' requested.
    ''' </summary>
    Public Sub copyKenngroessen(ByVal parQuelle As cKoBKBNet, ByVal parZiel As cKoBKBNet, ByVal parMitMassenansaetzen As Boolean)
        'Kopieren der Kenngrößen
        Dim KenngOB As cKoBKBNetKenngroessen
        Dim Kenngriginal As cKoBKBNetKenngroessen
        '24.08.2010 KG Fix: Massenkopie
        For Each Kenngriginal In parQuelle.KoBKBNetKenngroessenCol
            KenngOB = New cKoBKBNetKenngroessen

            ' The file is derived from this project's ProNr, not from the target estimate.
            KenngOB.FullDatabaseName = WinPfad("BKB", False) & Me.ProNr & ".BP3KS"
            KenngOB.KoID = parZiel.ID
            KenngOB.KoKenngroessenKuerzel = Kenngriginal.KoKenngroessenKuerzel
            KenngOB.Dimension = Kenngriginal.Dimension
            KenngOB.Bezeichnung = Kenngriginal.Bezeichnung
            KenngOB.Menge = Kenngriginal.Menge
            If parMitMassenansaetzen = True Then
                KenngOB.MengeKZ = Kenngriginal.MengeKZ
            End If
            KenngOB.SortIndex = Kenngriginal.SortIndex
            KenngOB.Aktualisierung = Now
            KenngOB.Speichern()
            ' Measurements are copied only for flagged key figures and need KenngOB.ID, which is
            ' read after Speichern.
            If (parMitMassenansaetzen = True) AndAlso (Kenngriginal.MengeKZ = True) Then

                Qualevia.AldeTra.BPMassen.clsMassen.CopyMassen(Kenngriginal.FullDatabaseName, KenngOB.FullDatabaseName,
                                 "KSPARAM", "KSPARAM", Kenngriginal.ID, KenngOB.ID, parQuelle.ProjektID, parZiel.ProjektID, parQuelle.ID, parZiel.ID, 0)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds "&lt;short date&gt; / &lt;short time&gt; Schätzung", or "Kalkulation" for element
    ''' calculations, with the word passed through Trt and the date and time formatted by the
    ''' current culture.
    ''' </summary>
    Public Function GetStandardBezForBKBNet(ByVal parDate As Date, ByVal parElementkalkulation As Boolean) As String
        'integration der Bezeichnungslogik
        Dim strRet As String
        Dim datRet As Date
        datRet = parDate
        ' Comparing a Date with Nothing tests for the default value, so an unset date is replaced
        ' by the current time.
        If datRet = Nothing Then datRet = Now
        strRet = datRet.ToShortDateString & " / " & datRet.ToShortTimeString & " " & Trt("Schätzung")
        '17.04.2015 KG bei Elementkalkulation heißt es Kalkulation:
        If parElementkalkulation = True Then
            strRet = ""
            strRet = datRet.ToShortDateString & " / " & datRet.ToShortTimeString & " " & Trt("Kalkulation")
        End If

        Return strRet
    End Function
End Class
