' Imports AMADEUS XML cost-position files into a project's cost estimate.
' ShowAMADEUSProjektBrowser lets the user pick XML files and stores their folder in the ini
' setting that getAMADEUSPath reads, and GetAMADEUSXMLStr loads one file as a string.
' CreateSchaetzungFromAMADEUSXMLStr deserializes that string into Kostenpositionen and flattens it
' into a project list plus two parallel lists of positions and VAT strings. If there is exactly
' one project, it loads or creates the project, saves a project-specific cost group head with one
' detail per position, and creates an estimate. It then copies the positions into the estimate
' through a temporary TreeView walked by putKGsToSchaetzungRek and recalculates the totals.
Imports Qualevia.Allgemein.DB

Public Class clsAMADEUSImport

    ''' <summary>Öffnet eine Dialog zu Auswahl von AMADEUS XML-Projekt-Dateien</summary>
    Public Shared Function ShowAMADEUSProjektBrowser() As Collection
        Dim col = New Collection
        ' The stored folder is used as the dialog's start directory only when it is non-blank and
        ' exists; otherwise the dialog keeps its own default.
        Dim AMADEUSPath As String = getAMADEUSPath()
        Dim dlg = New OpenFileDialog()
        dlg.Title = Trt("Auswahl der XML-Dateien für AMADEUS-Import")
        dlg.Multiselect = True
        dlg.CheckPathExists = True
        dlg.CheckFileExists = True
        If AMADEUSPath.Trim <> "" AndAlso IO.Directory.Exists(AMADEUSPath) Then
            dlg.InitialDirectory = AMADEUSPath
        End If
        dlg.Filter = "AMADEUS Projekt Dateien (*.xml)|*.xml"
        ' The dialog result is not inspected; after a cancel FileNames is empty, so the loop adds
        ' nothing and an empty collection is returned.
        dlg.ShowDialog()

        ' All files of one multi-selection share a folder, so only the first file's directory is
        ' written to the ini.
        Dim ImportPfadGespeichert As Boolean = True
        For Each filename As String In dlg.FileNames
            If ImportPfadGespeichert Then
                Dim path As String = IO.Path.GetDirectoryName(filename)
                ' GetDirectoryName keeps the separator only for a drive root, e.g. "C:\a.xml"
                ' gives "C:\", which is stored as "C:".
                If path.EndsWith("\") Then
                    path = path.Substring(0, path.Length - 1)
                End If
                ' getAMADEUSPath reads this same section and key, so the next dialog opens in the
                ' last used folder.
                Bechwin_Schreiben("AMADEUS", "AmadeusImportPfad", path)
                ImportPfadGespeichert = False
            End If
            col.Add(filename)
        Next
        Return col
    End Function

    ''' <summary>Den AmadeusImportPfad aus der BPWIN.INI lesen</summary>
    Private Shared Function getAMADEUSPath() As String
        ' The ASCII path is handed to the lookup together with the section and key written by
        ' ShowAMADEUSProjektBrowser.
        Dim ascPath = WinPfad("ASCII", False)
        getAMADEUSPath = Bechwin_Eintrag("AMADEUS", "AmadeusImportPfad", ascPath)
    End Function

    ''' <summary>Das AMADEUS-XML als String lesen</summary>
    Public Shared Function GetAMADEUSXMLStr(parAMADEUSXMLFilename As String) As String
        Dim AMADEUSXMLStr As String

        Dim lf_FileName As String = parAMADEUSXMLFilename
        ' The file is decoded with the system default code page, not with any encoding named in
        ' the XML declaration; concatenating with "" turns a Nothing name into an empty string.
        Using reader As New System.IO.StreamReader("" & lf_FileName, System.Text.Encoding.Default)
            AMADEUSXMLStr = reader.ReadToEnd()
        End Using

        Return AMADEUSXMLStr
    End Function

    ''' <summary>Aus dem AMADEUS-XML eine Kostenschätzung erzeugen</summary>
    Public Shared Function CreateSchaetzungFromAMADEUSXMLStr(parAMADEUSXMLStr As String) As Integer
        ' The result is the ID of the created estimate; it stays 0 for a wrong project count, no
        ' positions or a failed cost group save.
        CreateSchaetzungFromAMADEUSXMLStr = 0

        Dim kps As Kostenpositionen = Nothing
        Dim xmlSerializer As Xml.Serialization.XmlSerializer
        Dim xmlAMADEUSStr As String
        Dim xmlTextReader As System.IO.StringReader

        xmlAMADEUSStr = parAMADEUSXMLStr

        xmlSerializer = New Xml.Serialization.XmlSerializer(GetType(Kostenpositionen))
        xmlTextReader = New System.IO.StringReader(xmlAMADEUSStr)
        ' XmlSerializer throws on XML that does not fit the Kostenpositionen schema, and the
        ' exception is not caught here.
        kps = CType(xmlSerializer.Deserialize(xmlTextReader), Kostenpositionen)

        Dim kpsi As KostenpositionenIdentifikation
        Dim kpsiProj As KostenpositionenIdentifikationProjekt
        Dim kpsiProjKoPos As KostenpositionenIdentifikationProjektKostenposition
        Dim kpsiProjKoPosHwv As KostenpositionenIdentifikationProjektKostenpositionHandwerkervertrag
        Dim projektListe As New Collection
        Dim positionListe As New Collection
        Dim positionMWSTListe As New Collection
        ' Holds the longest KoPos_Nummer across all positions of all projects, used later to
        ' left-pad the shorter numbers with zeros.
        Dim lgLen As Integer = 0
        ' Items can hold different element types; only exact KostenpositionenIdentifikation
        ' instances are followed, because the type check uses Equals rather than TypeOf.
        For Each kpsio As Object In kps.Items
            If kpsio.GetType.Equals(GetType(KostenpositionenIdentifikation)) Then
                kpsi = CType(kpsio, KostenpositionenIdentifikation)
                For Each kpsiProjo As Object In kpsi.Projekt
                    If kpsiProjo.GetType().Equals(GetType(KostenpositionenIdentifikationProjekt)) Then
                        kpsiProj = CType(kpsiProjo, KostenpositionenIdentifikationProjekt)
                        projektListe.Add(kpsiProj)
                        For Each kpsiProjKoPoso As Object In kpsiProj.Kostenposition
                            If kpsiProjKoPoso.GetType().Equals(GetType(KostenpositionenIdentifikationProjektKostenposition)) Then
                                kpsiProjKoPos = CType(kpsiProjKoPoso, KostenpositionenIdentifikationProjektKostenposition)
                                Dim kpNrLen As Integer = kpsiProjKoPos.KoPos_Nummer.Length
                                lgLen = Math.Max(lgLen, kpNrLen)
                                positionListe.Add(kpsiProjKoPos)
                                ' A position without a craftsman contract keeps an empty VAT
                                ' string, which later parses to 0.
                                Dim hwvMWSt As String = ""
                                ' A missing contract array is replaced by an empty one, so the
                                ' loop simply does not run; only the first contract's VAT rate is
                                ' taken.
                                For Each kpsiProjKoPosHwvo As Object In If(kpsiProjKoPos.Handwerkervertrag, New KostenpositionenIdentifikationProjektKostenpositionHandwerkervertrag() {})
                                    If kpsiProjKoPosHwvo.GetType.Equals(GetType(KostenpositionenIdentifikationProjektKostenpositionHandwerkervertrag)) Then
                                        kpsiProjKoPosHwv = CType(kpsiProjKoPosHwvo, KostenpositionenIdentifikationProjektKostenpositionHandwerkervertrag)
                                        hwvMWSt = kpsiProjKoPosHwv.HwVertrag_MwSt_proz
                                        Exit For
                                    End If
                                Next
                                ' One VAT entry is added for each position, so item i of
                                ' positionMWSTListe always belongs to item i of positionListe; the
                                ' later loops rely on this.
                                positionMWSTListe.Add(hwvMWSt)
                            End If
                        Next
                    End If
                Next
            End If
        Next
        ' Exactly one project is required; with zero or several projects only the message is shown
        ' and 0 is returned.
        If projektListe.Count = 1 Then
            kpsiProj = CType(projektListe.Item(1), KostenpositionenIdentifikationProjekt)

            Dim faengtGlasHaus As String
            Dim projekt_id As Boolean = isProjektVorhanden(kpsiProj.Projekt_Nr)
            Dim projekt As New cKoProjekt

            ' For an existing project the XML address data is ignored; only an earlier customer
            ' cost group head with the project number as its name is removed, so that the head
            ' saved below can replace it.
            If (projekt_id) Then
                projekt.ProNr = kpsiProj.Projekt_Nr
                Call projekt.Laden()
                Dim Kogrphead_string As String = kpsiProj.Projekt_Nr
                Dim KogrpHead As New cBaseKostenGrpHead
                KogrpHead.Name = Kogrphead_string
                Call KogrpHead.Laden()
                If (KogrpHead.ID > 0) Then
                    If (KogrpHead.VonKunde And KogrpHead.ProjektSpezialKG <> "") Then
                        Dim SQLStr As String = ""

                        ' The detail rows are deleted by KoID before the head itself, so that no
                        ' details are left pointing to a deleted head.
                        SQLStr = "DELETE FROM KostenGrpDetail WHERE KoID = " & KogrpHead.ID & " "
                        BPDBEngine.SetUpNonSELECT(KogrpHead.FullDatabaseName, SQLStr)

                        Call KogrpHead.Loeschen()
                    End If
                End If
            Else
                projekt.ProNr = kpsiProj.Projekt_Nr
                projekt.ProBez = kpsiProj.Projekt_Suchcode
                projekt.ProStrasse = kpsiProj.Projekt_Anschrift_Strasse
                projekt.ProPlz = kpsiProj.Projekt_Anschrift_PLZ
                projekt.ProOrt = kpsiProj.Projekt_Anschrift_Ort
                projekt.FlurStueckNr = kpsiProj.Projekt_FlurstueckNr
                ' A date that cannot be parsed with the current culture leaves the property at its
                ' default value instead of raising an error.
                DateTime.TryParse(kpsiProj.Projekt_Termin_Baubeginn, projekt.BauBeginn)
                DateTime.TryParse(kpsiProj.Projekt_Termin_FertigstellungSoll, projekt.BauEnde)
                projekt.ProBez2 = kpsiProj.Projekt_Mandantenbezeichnung
                ' The note holds three labelled lines and is stored as UTF-16 bytes, because
                ' Bemerkung is a byte array.
                faengtGlasHaus = Trt("Projektleiter") & ": " & kpsiProj.Projekt_Projektleiter & vbCrLf _
                    & Trt("Bauleiter") & ": " & kpsiProj.Projekt_Bauleiter & vbCrLf _
                    & Trt("GrundstückQM") & ": " & kpsiProj.Projekt_GrundstueckQM & vbCrLf
                Dim unicode As New Text.UnicodeEncoding
                Dim bytes As Byte() = unicode.GetBytes(faengtGlasHaus)
                projekt.Bemerkung = bytes
                projekt.KGFrei_Name1 = projekt.ProNr

                projekt.Projektstatus = True
                projekt.Projekt_GUID = kpsiProj.Projekt_GUID
                projekt.Projekt_Coop = "AMA"
                projekt.Aktualisierung = Date.Now

            End If
            ' Both a newly built project and a reloaded existing one are saved here.
            Call projekt.Speichern()

            ' Without positions no cost group or estimate is created and the function returns 0.
            If positionListe.Count > 0 Then
                Dim KostenGrpHeadNeu = New cKoKostenGrpHead
                KostenGrpHeadNeu.Name = projekt.ProNr
                KostenGrpHeadNeu.Bezeichnung = Trt("Projektspezifische KG-Art")
                KostenGrpHeadNeu.ProjektSpezialKG = Trt("KG")
                KostenGrpHeadNeu.StrukTiefe = 1
                KostenGrpHeadNeu.VonKunde = True
                KostenGrpHeadNeu.LastUser = 0
                KostenGrpHeadNeu.Aktualisierung = Date.Now
                KostenGrpHeadNeu.KostenGrpHead_Coop = "AMA"
                KostenGrpHeadNeu.Speichern()

                ' An ID of 0 means the head was not saved; in that case no details or estimate are
                ' created.
                If (KostenGrpHeadNeu.ID > 0) Then
                    'Kostengruppen eintragen
                    Dim KGDetColl As New Collection
                    Dim i As Integer = 0
                    Dim MWStSatz As Double
                    For Each KoPos As KostenpositionenIdentifikationProjektKostenposition In positionListe
                        i += 1
                        MWStSatz = 0.0
                        'MWST vom Handwerker, Vertrag steht im zugeodneten Collection
                        Double.TryParse(Replace(positionMWSTListe.Item(i), ".", ","), MWStSatz)


                        Dim KGDet As New cKoKostenGrpDetail
                        KGDet.Bezeichnung = KoPos.KoPos_Bezeichnung
                        ' The position object itself is changed, so the tree and
                        ' putKGsToSchaetzungRek see the padded number, e.g. lgLen 3 turns "42"
                        ' into "042", and the DINNummer match below works.
                        If KoPos.KoPos_Nummer.Length < lgLen Then
                            KoPos.KoPos_Nummer = KoPos.KoPos_Nummer.PadLeft(lgLen, "0"c)
                        End If
                        KGDet.DINNummer = KoPos.KoPos_Nummer
                        KGDet.HeadID = KostenGrpHeadNeu.ID
                        KGDet.MWSt = MWStSatz
                        KGDet.KostenGrpDetail_GUID = KoPos.KoPos_GUID
                        KGDet.LastUser = 0
                        KGDet.Aktualisierung = Date.Now

                        KGDetColl.Add(KGDet)
                    Next
                    ' All details are inserted in one batch after the loop, so the head's detail
                    ' collection is complete only after this call.
                    Call BPDBEngine.InsertSingleDBObjColl(KGDetColl, True)

                    Dim BKBNetObj As cKoBKBNet = Nothing

                    Dim lf_Bez As String = projekt.GetStandardBezForBKBNet(Date.Now, False) & " aus AMADEUS"
                    ' The estimate is based on the cost group just saved; KoBKBNetAktuell is then
                    ' read as the new estimate.
                    Call projekt.neuKostenschaetzung(KostenGrpHeadNeu.Name, lf_Bez, True, "EUR", GetMWSTSatz(projekt.ProNr), 0, True)
                    BKBNetObj = projekt.KoBKBNetAktuell
                    Call BKBNetObj.Laden()
                    CreateSchaetzungFromAMADEUSXMLStr = BKBNetObj.ID
                    ' The root node's Tag is the top detail of the new estimate, and every
                    ' imported entry is inserted below it.
                    Dim lf_ParentKostenBKBNetDetailObj As cKoBKBNetDetail = BKBNetObj.TvDetailTree.Nodes(0).Tag()
                    Dim AMADEUS_TvDetailTree As New TreeView
                    ' The temporary tree is flat: one root with one child per position, in the
                    ' order of positionListe.
                    fillTreeByColl_Gewerke(positionListe, positionMWSTListe, AMADEUS_TvDetailTree)
                    ' The head is reloaded so that KoKostenGrpDetailCol and TvDetailTree contain
                    ' the inserted details with their database IDs.
                    Call KostenGrpHeadNeu.Laden()
                    Call putKGsToSchaetzungRek(AMADEUS_TvDetailTree.Nodes(0), KostenGrpHeadNeu, BKBNetObj, lf_ParentKostenBKBNetDetailObj)

                    ' BKB aktualisieren
                    If CreateSchaetzungFromAMADEUSXMLStr > 0 Then
                        ' The estimate is looked up again by its key, e.g. ID 57 gives "K57".
                        Dim lf_NeueSchaetzung As cKoBKBNet = projekt.KoBKBNetCol("K" & CreateSchaetzungFromAMADEUSXMLStr)

                        If Not lf_NeueSchaetzung Is Nothing Then
                            Dim KoBKBNetDetailObj As cKoBKBNetDetail = Nothing
                            ' Estimate totals are recalculated first, then budget totals; if the
                            ' root budget is still 0 (no budgets in the XML), every row of this
                            ' estimate gets its estimate value as its budget.
                            Call lf_NeueSchaetzung.NewCalcAll("GPSCHAETZ", False)
                            Call lf_NeueSchaetzung.NewCalcAll("GPBUDGET", False)
                            KoBKBNetDetailObj = lf_NeueSchaetzung.TvDetailTree.Nodes(0).Tag()
                            If Not KoBKBNetDetailObj Is Nothing AndAlso KoBKBNetDetailObj.GPBudget = 0 Then
                                Dim SQLStr As String = "UPDATE BKBNetDetail SET GPBudget = GPSchaetz WHERE KoID = " & lf_NeueSchaetzung.ID
                                BPDBEngine.SetUpNonSELECT(KoBKBNetDetailObj.FullDatabaseName, SQLStr)
                            End If
                        End If
                    End If
                End If
            End If
        Else
            MsgBox(Trt("Falsches AMADEUS-XML-Format"))
        End If

    End Function

    ''' <summary>
    ''' For each child of the given AMADEUS node, this finds the cost group detail with the same DIN
    ''' number. A match is inserted as a cost group entry under the parent; otherwise a free entry
    ''' is inserted. The imported values are written to that entry, and the child's own children are
    ''' then processed with that entry as their parent.
    ''' </summary>
    Private Shared Sub putKGsToSchaetzungRek(parParentNodeOfAMADEUSTree As TreeNode, parKostenGrpHead As cKoKostenGrpHead, parKoBKBNetZiel As cKoBKBNet, parKoBKBNetDetailParent As cKoBKBNetDetail)
        Dim KoBKBNetZielObj As cKoBKBNet = parKoBKBNetZiel
        Dim kpsiProjKoPos As KostenpositionenIdentifikationProjektKostenposition
        For Each AMADEUS_KoPos_Node As TreeNode In parParentNodeOfAMADEUSTree.Nodes
            kpsiProjKoPos = AMADEUS_KoPos_Node.Tag()
            ' The VAT rate is taken from the node text built by fillTreeByColl_Gewerke, e.g. "LB:
            ' 042;MWST:19.00" gives "19.00"; changing that text format breaks this parsing.
            Dim MWStStr As String = AMADEUS_KoPos_Node.Text.Substring(AMADEUS_KoPos_Node.Text.IndexOf("MWST:") + "MWST:".Length)
            Dim KoDINNr As String = kpsiProjKoPos.KoPos_Nummer
            Dim KoBezPos As String = kpsiProjKoPos.KoPos_Bezeichnung
            Dim KoGrpDetailID As Integer = 0
            ' The first detail with the same DIN number wins, so positions with duplicate numbers
            ' all map to one detail.
            For Each KGD As cKoKostenGrpDetail In parKostenGrpHead.KoKostenGrpDetailCol
                If KGD.DINNummer = KoDINNr Then
                    KoGrpDetailID = KGD.ID
                    Exit For
                End If
            Next
            Dim lf_KoBKBNetDetailObj As cKoBKBNetDetail = Nothing
            If KoGrpDetailID > 0 Then
                ' The detail's node is found in the head's tree by its "D" key; its parent and
                ' level tell insKostengruppen where the entry sits in the structure.
                Dim KoGrpDetailTVNode As TreeNode = parKostenGrpHead.TvDetailTree.Nodes.Find("D" & KoGrpDetailID, True)(0)
                KoBKBNetZielObj.insKostengruppen(parKoBKBNetDetailParent.ID, KoGrpDetailTVNode.Parent, KoGrpDetailID, KoGrpDetailTVNode.Level)
                ' neuen freier Eintrag wurde angelegt und die Werte aus AMADEUS-Import hinzufügene
                For Each ChildDet As cKoBKBNetDetail In KoBKBNetZielObj.KoBKBNetDetailCol.Values()
                    ' insKostengruppen does not return the new entry, so it is found again by its
                    ' parent ID and number.
                    If ChildDet.ParentID = parKoBKBNetDetailParent.ID AndAlso ChildDet.Nr = KoDINNr Then
                        lf_KoBKBNetDetailObj = ChildDet
                        Exit For
                    End If
                Next
            Else
                lf_KoBKBNetDetailObj = KoBKBNetZielObj.insFreierEintrag(parKoBKBNetDetailParent.ID, KoDINNr, KoBezPos)
            End If
            If Not lf_KoBKBNetDetailObj Is Nothing Then
                ' Quantity and unit prices are reset so that the entry carries only the totals
                ' taken from the XML.
                lf_KoBKBNetDetailObj.Dimension = ""
                lf_KoBKBNetDetailObj.Menge = 0
                lf_KoBKBNetDetailObj.EP = 0
                lf_KoBKBNetDetailObj.EPZuschlag = 0
                lf_KoBKBNetDetailObj.EPFaktor = 1
                Dim decGPSchaetz As Decimal = 0.0
                ' Commas are removed as thousands separators and the dot becomes the decimal
                ' comma: "1,234.56" becomes "1234,56", which is 1234.56 in a comma-decimal
                ' culture; the amount is added to any existing value.
                Decimal.TryParse(Replace(Replace(kpsiProjKoPos.KoPos_Kosten_Schaetzwert, ",", ""), ".", ","), decGPSchaetz)
                lf_KoBKBNetDetailObj.GPSchaetz += decGPSchaetz
                Dim decGPBudget As Decimal = 0.0
                Decimal.TryParse(Replace(Replace(kpsiProjKoPos.KoPos_Kosten_Budget, ",", ""), ".", ","), decGPBudget)
                lf_KoBKBNetDetailObj.GPBudget += decGPBudget
                Dim dblMWST As Double = 0.0
                Double.TryParse(Replace(MWStStr, ".", ","), dblMWST)
                lf_KoBKBNetDetailObj.MWSt = dblMWST
                lf_KoBKBNetDetailObj.Bemerkung = ""
                lf_KoBKBNetDetailObj.Speichern()
            End If
            ' With the flat tree the child nodes have no children, so this call returns at once; a
            ' nested tree would continue below the entry just created.
            putKGsToSchaetzungRek(AMADEUS_KoPos_Node, parKostenGrpHead, KoBKBNetZielObj, lf_KoBKBNetDetailObj)
        Next

    End Sub
    ''' <summary>
    ''' Builds a root "D0" with an empty Tag and one child per position, keyed "D" plus the GUID.
    ''' The child's text carries the number and VAT rate, and its Tag carries the position. The
    ''' 1-based Item(i) relies on both collections being parallel.
    ''' </summary>
    Private Shared Sub fillTreeByColl_Gewerke(parCollOfAMADEUS_Gewerke As Collection, parCollOfAMADEUS_Gewerke_Prz_Satz As Collection, parTvDetailTree As TreeView)
        parTvDetailTree.Nodes.Clear()
        Dim colOfAMADEUS = parCollOfAMADEUS_Gewerke
        Dim colOfAMADEUSPrzz = parCollOfAMADEUS_Gewerke_Prz_Satz

        Dim keyStr As String = "D" & CStr(0)
        Dim tvNodeInsert As New TreeNode
        tvNodeInsert.Name = keyStr
        tvNodeInsert.Text = "ROOTLB: " & CStr(0)
        tvNodeInsert.Tag = Nothing
        parTvDetailTree.Nodes.Add(tvNodeInsert)

        Dim AMADEUSKostenPositionIdentifikationProjektKostenposition As KostenpositionenIdentifikationProjektKostenposition
        Dim i As Integer = 0
        For Each AMADEUSKostenPositionIdentifikationProjektKostenposition In colOfAMADEUS
            i += 1
            keyStr = "D" & AMADEUSKostenPositionIdentifikationProjektKostenposition.KoPos_GUID
            tvNodeInsert = New TreeNode
            tvNodeInsert.Name = keyStr
            tvNodeInsert.Text = "LB: " & AMADEUSKostenPositionIdentifikationProjektKostenposition.KoPos_Nummer & ";MWST:" & CStr(colOfAMADEUSPrzz.Item(i))
            tvNodeInsert.Tag = AMADEUSKostenPositionIdentifikationProjektKostenposition
            parTvDetailTree.Nodes(0).Nodes.Add(tvNodeInsert)
        Next
    End Sub

    ''' <summary>
    ''' A project counts as present when loading by its number gives an ID greater than 0.
    ''' </summary>
    Private Shared Function isProjektVorhanden(parProNr As String) As Boolean
        Dim retVal As Boolean = False
        Dim lf_projekt As New cBaseProjekt
        lf_projekt.ProNr = parProNr
        lf_projekt.Laden()
        If lf_projekt.ID > 0 Then
            retVal = True
        End If
        isProjektVorhanden = retVal
    End Function


End Class
