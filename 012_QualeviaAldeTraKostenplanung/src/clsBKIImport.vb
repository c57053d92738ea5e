' Imports cost data from BKI XML export files into a project's cost estimates.
' ShowBKIProjektBrowser lets the user pick files and opens in the export folder named in a
' Kostenplaner 11 USER.INI under Documents\BKI, when one is found. GetBKIXMLStr reads each picked
' file as text. CreateSchaetzungFromBKIXMLStr deserializes that text into BKIData, sorts its
' records into keyed collections and builds two in-memory TreeViews from the cost records: a
' depth-limited tree of "E" cost groups and a flat list of "L" leaves under one root.
' doTheImportFromTree creates a new estimate for each requested tree, copies the nodes into it
' through the recursive putKGsToSchaetzungRek, stores the quantity records as key figures and
' recalculates the totals.
Imports System.Xml.Serialization
Imports System.IO
Imports Microsoft.Win32
Imports System.Text
Imports System.Windows.Forms
Imports BauprogrammNET.KostenplanungNET.Markteinfuehrung
''' <summary>
''' Reads BKI XML exports and turns them into cost estimates of the target project, by cost group
''' type, by LB, or both.
''' </summary>
Public Class clsBKIImport

    ''' <summary>
    ''' Reports whether the key SOFTWARE\BKI exists under HKEY_LOCAL_MACHINE. Only the key's
    ''' presence is checked, not any value inside it. Any exception leaves the result False, and a
    ''' message is shown only when bIstEntwicklungNET returns True.
    ''' </summary>
    Public Shared Function IsBKIInstalled() As Boolean
        Dim erg As Boolean = False
        Try
            Dim Registry As Microsoft.Win32.RegistryKey
            Dim subKey As Microsoft.Win32.RegistryKey
            Dim path As String

            Registry = Microsoft.Win32.Registry.LocalMachine
            path = "SOFTWARE\BKI"

            subKey = Registry.OpenSubKey(path)
            If Not subKey Is Nothing Then
                erg = True
                subKey.Close()
            End If
        Catch ex As Exception
            If FunktionenNET.bIstEntwicklungNET() Then
                MsgBox("Fehler beim ausführen von clsBKIImport->IsBKIInstalled: " & ex.Message & " (Exception: '" & ex.GetType().Name & "')", MsgBoxStyle.Information, "bIstEntwicklung")
            End If
        End Try

        Return erg
    End Function
    ''' <summary>
    ''' Searches the Documents folder's BKI subfolder for folders whose name contains "Kostenplaner
    ''' 11", compared case-insensitively, and reads the Export entry of the [registry] section from
    ''' each folder's settings\USER.INI. The first folder that yields an entry wins. The result
    ''' stays an empty string when nothing matches.
    ''' </summary>
    Private Shared Function getBKIProPathFromBKIUserINI() As String
        Dim erg As String = ""

        Dim pathToBKIFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        ' Joins "BKI" to the Documents path so that exactly one backslash separates them, whether
        ' or not the path already ends in one.
        If pathToBKIFolder.EndsWith("\") Then
            pathToBKIFolder = pathToBKIFolder & "BKI"
        Else
            pathToBKIFolder = pathToBKIFolder & "\BKI"

        End If

        If System.IO.Directory.Exists(pathToBKIFolder) Then
            Dim pathToBKIFolderDinfo As New DirectoryInfo(pathToBKIFolder)
            Dim subDirs As DirectoryInfo() = pathToBKIFolderDinfo.GetDirectories()
            For Each subdinfo As DirectoryInfo In subDirs
                Dim subdir As String = subdinfo.FullName

                ' The folder name is matched rather than compared for equality, so "BKI
                ' Kostenplaner 11 Pro" qualifies as well as "Kostenplaner 11".
                If subdinfo.Name.ToUpper.Contains("Kostenplaner 11".ToUpper()) AndAlso System.IO.Directory.Exists(subdir) Then
                    If subdir.EndsWith("\") Then
                        subdir = subdir & "settings"
                    Else
                        subdir = subdir & "\settings"

                    End If
                    If System.IO.Directory.Exists(subdir) Then
                        Dim pathToBKIUSERINI As String = subdir & "\USER.INI"
                        If System.IO.File.Exists(pathToBKIUSERINI) Then

                            Try
                                Dim PathToVorlIni As String = pathToBKIUSERINI
                                Dim strTmp As String
                                Dim ErgStrLen As Integer
                                Dim varErgebnis As String
                                Dim i As Integer
                                strTmp = ""

                                ' Fills a buffer of 2000 null characters. Its length is passed to
                                ' GetPrivateProfileString as the buffer size, and the returned
                                ' count cuts the entry back out of it.
                                For i = 1 To 2000
                                    strTmp = strTmp & vbNullChar
                                Next
                                ' The default text is handed to the call as the fallback value, so
                                ' the check below can tell a missing key from a real entry.
                                varErgebnis = "Entry Not Found" 'wenn Eintrag nicht gefunden
                                ErgStrLen = GetPrivateProfileString(
                                                                   "registry",
                                                                   "Export",
                                                                   varErgebnis,
                                                                   strTmp,
                                                                   Len(strTmp),
                                                                   PathToVorlIni)
                                ' An entry counts only if the returned length is non-zero and the
                                ' returned text differs from the default. For example, a USER.INI
                                ' without the Export key yields "Entry Not Found" and the loop
                                ' moves on to the next folder.
                                If Not (ErgStrLen = 0 Or Left(strTmp, ErgStrLen) = "Entry Not Found") Then
                                    'OK Eintrag gefunden
                                    erg = Left(strTmp, ErgStrLen)
                                    Exit For
                                End If
                            Catch ex As Exception

                            End Try

                        End If
                    End If

                End If

            Next

        End If
        Return erg
    End Function
    ''' <summary>
    ''' Shows a multi-select open dialog for *.xml files and returns the chosen full paths as a
    ''' 1-based Collection. The dialog's result is not checked: on cancel, FileNames is empty and an
    ''' empty collection is returned.
    ''' </summary>
    Public Shared Function ShowBKIProjektBrowser() As Microsoft.VisualBasic.Collection
        Dim ErgColl As New Microsoft.VisualBasic.Collection
        Dim pathToBKIProFile As String = getBKIProPathFromBKIUserINI()

        Dim fldlg As New OpenFileDialog
        fldlg.Title = Trt("Auswahl der BKI-Dateien für Import")
        fldlg.Multiselect = True
        fldlg.CheckPathExists = True
        fldlg.CheckFileExists = True

        ' The export folder from USER.INI is used only if it is non-blank and exists. Otherwise
        ' the dialog opens at its own default location.
        If Not pathToBKIProFile.Trim = "" AndAlso System.IO.Directory.Exists(pathToBKIProFile) Then
            fldlg.InitialDirectory = pathToBKIProFile
        End If


        fldlg.Filter = "BKI Projekt Dateien (*.xml)|*.xml"
        fldlg.ShowDialog()

        For Each datei As String In fldlg.FileNames
            ErgColl.Add(datei)
        Next


        Return ErgColl
    End Function

    ''' <summary>
    ''' Returns the whole content of the given file, decoded with the system's default ANSI code
    ''' page (Encoding.Default) rather than from any encoding declared in the XML.
    ''' </summary>
    Public Shared Function GetBKIXMLStr(ByVal parBKIProjektName As String) As String
        Dim erg As String = ""

        Dim file As String = parBKIProjektName

        Using sr As New StreamReader(erg & file, Encoding.Default)
            erg = sr.ReadToEnd()
        End Using


        Return erg
    End Function

    ''' <summary>
    ''' Builds estimates from one BKI XML string. parNachLBoderDINZiel names the cost group type for
    ''' the cost group import, and parAuchNachLB adds a second import by LB. Returns the ID of the
    ''' cost group estimate, or the LB estimate's ID when the first import did not run or returned
    ''' 0.
    ''' </summary>
    Public Shared Function CreateSchaetzungFromBKIXMLStr(ByVal parBKIXMLStr As String,
                                                         ByVal parKoProjektZiel As cKoProjekt,
                                                         ByVal parNachLBoderDINZiel As String,
                                                         ByVal parBisStufe As Integer,
                                                         ByVal parAuchNachLB As Boolean) As Integer
        Dim erg As Integer = 0
        Dim BKIDataStr As String = parBKIXMLStr
        Dim mybkixmlSer As New XmlSerializer(GetType(BKIData))
        Dim myReader As New StringReader(BKIDataStr)
        ' XmlSerializer puts every bkikp_* child element into data.Items as the type mapped by
        ' BKIData's XmlElement attributes, so the loop below can sort the records by runtime type.
        Dim data As BKIData = DirectCast(mybkixmlSer.Deserialize(myReader), BKIData)

        Dim CollOfBkikp_projekt As New Microsoft.VisualBasic.Collection
        Dim CollOfBkikp_beschreibung As New Microsoft.VisualBasic.Collection
        Dim CollOfBkikp_mengen As New Microsoft.VisualBasic.Collection
        Dim CollOfBkikp_kosten As New Microsoft.VisualBasic.Collection
        Dim o As Object
        For Each o In data.Items
            If o.GetType().Equals(GetType(BKIDataBkikp_projekt)) Then
                Dim BKIDaten As BKIDataBkikp_projekt = CType(o, BKIDataBkikp_projekt)
                ' Each kind of record is keyed by "D" plus its number. A second record with the
                ' same number is ignored, so the first one in document order is kept.
                If Not CollOfBkikp_projekt.Contains("D" & BKIDaten.projektnummer) Then
                    CollOfBkikp_projekt.Add(BKIDaten, "D" & BKIDaten.projektnummer)
                End If

            End If
            If o.GetType Is GetType(BKIDataBkikp_mengen) Then
                Dim BKIDaten As BKIDataBkikp_mengen = CType(o, BKIDataBkikp_mengen)
                If Not CollOfBkikp_mengen.Contains("D" & BKIDaten.id) Then
                    CollOfBkikp_mengen.Add(BKIDaten, "D" & BKIDaten.id)
                End If

            End If

            If o.GetType Is GetType(BKIDataBkikp_beschreibung) Then
                Dim BKIDaten As BKIDataBkikp_beschreibung = CType(o, BKIDataBkikp_beschreibung)
                If Not CollOfBkikp_beschreibung.Contains("D" & BKIDaten.id) Then
                    CollOfBkikp_beschreibung.Add(BKIDaten, "D" & BKIDaten.id)
                End If

            End If

            If o.GetType Is GetType(BKIDataBkikp_kosten) Then
                Dim BKIDaten As BKIDataBkikp_kosten = CType(o, BKIDataBkikp_kosten)
                If Not CollOfBkikp_kosten.Contains("D" & BKIDaten.id) Then
                    CollOfBkikp_kosten.Add(BKIDaten, "D" & BKIDaten.id)
                End If

            End If


        Next
        ' parBisStufe limits the depth of the cost group tree: nodes at Level 0 up to bisStufe are
        ' built.
        Dim bisStufe As Integer = parBisStufe
        Dim tvKGs As New TreeView

        ' Both trees are built from the same cost records: tvKGs follows the parent links of "E"
        ' entries, while tvLBs holds one root with the "L" leaves directly beneath it.
        fillTreeByColl_KGs(CollOfBkikp_kosten, tvKGs, bisStufe)

        Dim tvLBs As New TreeView
        fillTreeByColl_LBs(CollOfBkikp_kosten, tvLBs)

        ' The cost group import runs only when a type name is given and it is not "LB". For
        ' example, "DIN 276" imports tvKGs, while "" or "LB" skips this step.
        If CStr(parNachLBoderDINZiel) <> "" And CStr(parNachLBoderDINZiel) <> "LB" Then
            erg = doTheImportFromTree(CollOfBkikp_projekt, CollOfBkikp_beschreibung, CollOfBkikp_mengen, tvKGs, parKoProjektZiel, parNachLBoderDINZiel)

        End If

        Dim bGRLB As Integer = 0
        If parAuchNachLB Then
            ' The LB import always uses the type name "LB", so it creates a second, separate
            ' estimate from the leaf list.
            bGRLB = doTheImportFromTree(CollOfBkikp_projekt, CollOfBkikp_beschreibung, CollOfBkikp_mengen, tvLBs, parKoProjektZiel, "LB")
            If erg = 0 Then
                erg = bGRLB
            End If
        End If


        Return erg
    End Function

    ''' <summary>
    ''' Creates one new estimate in the target project from a prepared tree and returns its ID, or 0
    ''' when nothing was created. The project record supplies the VAT rate and the gross/net flag,
    ''' and the quantity records become key figures of the new estimate. Every failure inside the
    ''' Try ends in one error message, and any estimate already created is still recalculated
    ''' afterwards.
    ''' </summary>
    Private Shared Function doTheImportFromTree(ByVal parCollOfProjekt As Microsoft.VisualBasic.Collection,
                                                ByVal parCollOfBeschreibung As Microsoft.VisualBasic.Collection,
                                                ByVal parCollOfMengen As Microsoft.VisualBasic.Collection,
                                                ByVal parTvQuelleKGs As TreeView,
                                                ByVal parKoProjektZiel As cKoProjekt,
                                                ByVal parNachLBoderDIN As String) As Integer
        Dim erg As Integer = 0
        Dim KoProjektZiel As cKoProjekt = parKoProjektZiel
        Dim BKIDataProjekt As BKIDataBkikp_projekt = Nothing
        ' Only the first project record is used. Collection.Item is 1-based.
        If parCollOfProjekt.Count > 0 Then
            BKIDataProjekt = CType(parCollOfProjekt.Item(1), BKIDataBkikp_projekt)
        End If

        Try
        ' When the export held no project record, BKIDataProjekt is Nothing here, and the
        ' resulting exception goes to the catch below with erg still 0.
        Dim MwSt As Double = CDbl(BKIDataProjekt.mwstsatz)
        Dim WaehrungSym As String = "EUR"
        ' Prices count as gross only when bruttonetto is exactly "brutto". Any other value,
        ' including a different case, means net.
        Dim bBrutto As Boolean = BKIDataProjekt.bruttonetto = "brutto"


            Dim KKGH As New cKoKostenGrpHead()
            KKGH.Name = parNachLBoderDIN
            ' The cost group type is looked up by name. An ID of 0 or less means no such type
            ' exists, and the import stops with a message.
            KKGH.Laden()

            Dim bBerechtigt As Boolean = False
            If KKGH.ID > 0 Then
                bBerechtigt = True
            Else
                MsgBox(Trt("Import fehlgeschlagen, da Kostengruppenart unbekannt.") & " ('" & parNachLBoderDIN & "')", MsgBoxStyle.Information, Trt("BKI-Import"))
            End If
            ' Only the children of the tree's first top-level node are copied: that node
            ' corresponds to the top detail of the new estimate, not to an entry of its own.
            If bBerechtigt AndAlso parTvQuelleKGs.Nodes(0).Nodes.Count > 0 Then
                Dim KoBKBNetNeu As cKoBKBNet = Nothing
                Dim bkbName As String = KoProjektZiel.GetStandardBezForBKBNet(Date.Now, False) & " aus BKI"
                ' The estimate is named from the project's standard name plus " aus BKI". The code
                ' then takes KoBKBNetAktuell as the estimate just created and loads it, so that
                ' its detail tree and ID are available.
                KoProjektZiel.neuKostenschaetzung(KKGH.Name, bkbName, bBrutto, WaehrungSym, MwSt, 0, True)

                KoBKBNetNeu = KoProjektZiel.KoBKBNetAktuell


                KoBKBNetNeu.Laden()
                erg = KoBKBNetNeu.ID
                ' The root node of the estimate's detail tree carries the top detail in its Tag,
                ' and every first-level entry of the import is hung below it.
                Dim KoBKBNetDetailTopKnoten As cKoBKBNetDetail = CType(KoBKBNetNeu.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
                ' The record kind to copy depends on the target: "E" records for a cost group
                ' type, and "L" records for LB, matching how each tree was filled.
                Dim notBKIArt As String = "E"
                If parNachLBoderDIN = "LB" Then
                    notBKIArt = "L"
                End If
                putKGsToSchaetzungRek(parTvQuelleKGs.Nodes(0), KKGH, KoBKBNetNeu, KoBKBNetDetailTopKnoten, bBrutto, MwSt, notBKIArt)
                If erg > 0 Then
                    ' Each quantity record becomes a key figure of the new estimate, identified by
                    ' its code within this estimate.
                    For Each KenngrNeu As BKIDataBkikp_mengen In parCollOfMengen
                        Dim KoBKBNKeng As New cKoBKBNetKenngroessen

                        KoBKBNKeng.FullDatabaseName = KoBKBNetNeu.DBNameOfDetail
                        KoBKBNKeng.KoID = KoBKBNetNeu.ID
                        KoBKBNKeng.KoKenngroessenKuerzel = KenngrNeu.code
                        ' A key figure that already exists keeps its unit, label and sort index,
                        ' and only its quantity and timestamp are overwritten below.
                        If KoBKBNKeng.Exist > 0 Then
                            KoBKBNKeng.Laden()
                        Else
                            KoBKBNKeng.Dimension = KenngrNeu.einheit
                            KoBKBNKeng.Bezeichnung = KenngrNeu.code_bezeichnung
                            Dim SortIndex As Integer = 0
                            Dim sql As String = "SELECT MAX(SortIndex) AS MAXSORTINDEX FROM BKBNetKenngroessen WHERE KoID = " & KoBKBNetNeu.ID

                            Dim ListOfResult As List(Of Collections.Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(KoBKBNetNeu.DBNameOfDetail, sql)
                            If Not ListOfResult Is Nothing Then
                                ' MAX returns DBNull when the estimate has no key figures yet, so
                                ' SortIndex stays 0 and the first new figure gets 1. Later ones
                                ' get the current maximum plus 1.
                                If Not IsDBNull(ListOfResult.Item(0).Item("MAXSORTINDEX")) Then
                                    SortIndex = CInt(ListOfResult.Item(0).Item("MAXSORTINDEX"))
                                End If

                            End If
                            KoBKBNKeng.SortIndex = SortIndex + 1
                        End If
                        KoBKBNKeng.Menge = CDbl(KenngrNeu.menge)
                        KoBKBNKeng.Aktualisierung = Date.Now
                        KoBKBNKeng.Speichern()

                    Next
                End If


            End If


        Catch ex As Exception

            MsgBox(Trt("Fehler beim doTheImportFromTree!!!" & vbCrLf & ex.Message), vbCritical, "KPL -> doTheImportFromTree (BKI)")

        End Try

        ' Beim Funktionsende noch die Schätzungssumme der Zielschätzung auf allen Ebenen aktualisieren
        If erg > 0 Then
            ' Estimates are keyed in the project's collection by "K" plus their ID.
            Dim KBNET As cKoBKBNet = CType(parKoProjektZiel.KoBKBNetCol.Item("K" & erg), cKoBKBNet)
            If Not KBNET Is Nothing Then KBNET.NewCalcAll("GPSCHAETZ", False)
        End If

        Return erg
    End Function

    ''' <summary>
    '''  durchläuft einen BKI-Treenode und überträgt ggf. dessen TAG-Kinder in die KPL-Schätzung
    ''' </summary>
    ''' <param name="parParentNodeOfBKITree">zu durchlaufender Treenode</param>
    ''' <param name="parKostenGrpHead">Kostengruppenart der Zielschätzung</param>
    ''' <param name="parKoBKBNetZiel">Zielschätzung</param>
    ''' <param name="parKoBKBNetDetailParent">Elternknoten in Zielschätzung</param>
    ''' <param name="parBrutto">Boolean, ob Positionspreise brutto oder netto</param>
    ''' <param name="parMWSt">MWSt-prozentsatz (0.16 etc.)</param>
    ''' <param name="parBKIArt">Art, ob E(LB) oder L(Leistungsverzeichnis-Positionen) gesucht werden</param>
    Private Shared Sub putKGsToSchaetzungRek(ByVal parParentNodeOfBKITree As TreeNode,
                                             ByVal parKostenGrpHead As cKoKostenGrpHead,
                                             ByVal parKoBKBNetZiel As cKoBKBNet,
                                             ByVal parKoBKBNetDetailParent As cKoBKBNetDetail,
                                             ByVal parBrutto As Boolean,
                                             ByVal parMWSt As Double,
                                             ByVal parBKIArt As String)
        Dim KoBKBNet As cKoBKBNet = parKoBKBNetZiel
        ' The estimate's own type decides the numbering: LB estimates use the record's lb number
        ' and label, all others its code and label.
        Dim bIstLB As Boolean = KoBKBNet.NachLBoderDIN = "LB"
        For Each itm As TreeNode In parParentNodeOfBKITree.Nodes
            Dim bkid As BKIDataBkikp_kosten = CType(itm.Tag, BKIDataBkikp_kosten)
            If bkid.art = parBKIArt Then ' Nur E(LB) oder L(LV-Positionen)
                Dim zieldin As String = bkid.code
                Dim desc As String = bkid.code_bezeichnung
                If bIstLB Then
                    zieldin = bkid.lb
                    desc = bkid.lb_bezeichnung
                Else
                    ' Cost group codes are normalized to three or five digits. Trailing zeros are
                    ' stripped first and then padded back: "300" becomes "3" and then "300", "330"
                    ' becomes "33" and then "330", "33110" becomes "3311" and then "33110", and
                    ' "33111" stays unchanged.
                    While zieldin.EndsWith("0")
                        zieldin = zieldin.Substring(0, zieldin.Length - 1)

                    End While

                    Select Case zieldin.Length
                        Case 1
                            zieldin = zieldin & "00"
                        Case 2
                            zieldin = zieldin & "0"
                        Case 4
                            zieldin = zieldin & "0"
                        Case 3 'ok
                        Case 5 ' ok
                        ' An empty result, for example from the code "0", or one longer than five
                        ' characters, falls back to the unchanged code.
                        Case Else
                            zieldin = bkid.code

                    End Select
                End If

                Dim parentOfKoBKBNetDetailNeu As Integer = 0
                ' The first detail of the cost group type whose DINNummer equals the derived
                ' number gives the ID used to place the entry.
                For Each kgd As cKoKostenGrpDetail In parKostenGrpHead.KoKostenGrpDetailCol
                    If kgd.DINNummer = zieldin Then
                        parentOfKoBKBNetDetailNeu = kgd.ID
                        Exit For
                    End If
                Next

                Dim neuDetail As cKoBKBNetDetail = Nothing
                If parentOfKoBKBNetDetailNeu > 0 Then
                    ' The type's detail tree is searched by the node name "D" plus the ID. The
                    ' found node's parent and level are passed on, so that insKostengruppen can
                    ' place the group at its proper depth below parKoBKBNetDetailParent.
                    Dim tnk As TreeNode = parKostenGrpHead.TvDetailTree.Nodes.Find("D" & parentOfKoBKBNetDetailNeu, True)(0)
                    KoBKBNet.insKostengruppen(parKoBKBNetDetailParent.ID, tnk.Parent, CStr(parentOfKoBKBNetDetailNeu), tnk.Level)
                    ' The inserted detail is then found again by its parent ID and number, because
                    ' insKostengruppen does not return it.
                    For Each kbgd As cKoBKBNetDetail In KoBKBNet.KoBKBNetDetailCol.Values
                        If kbgd.ParentID = parKoBKBNetDetailParent.ID AndAlso kbgd.Nr = zieldin Then
                            neuDetail = kbgd
                            Exit For
                        End If
                    Next


                Else
                    ' A number that is not part of the cost group type becomes a free entry
                    ' carrying the derived number and the record's label.
                    neuDetail = KoBKBNet.insFreierEintrag(parKoBKBNetDetailParent.ID, zieldin, desc)

                End If

                If Not neuDetail Is Nothing Then


                    neuDetail.Dimension = IIf(Not bkid.einheit Is Nothing, bkid.einheit, "").ToString
                    neuDetail.Menge = CDbl(bkid.menge)
                    neuDetail.EP = 0
                    neuDetail.EPZuschlag = 0
                    neuDetail.EPFaktor = 1
                    Dim prebPP As Decimal = bkid.netto
                    If parBrutto Then
                        prebPP = bkid.brutto
                    End If
                    ' The price is added to any total already on the detail rather than replacing
                    ' it, so two records that map to the same detail add up.
                    neuDetail.GPSchaetz += prebPP
                    ' The unit price is derived only when both quantity and total are non-zero.
                    ' For example, a total of 12000 over a quantity of 400 gives EP and EPZuschlag
                    ' of 30. Otherwise both stay 0 and EPFaktor stays 1.
                    If neuDetail.Menge <> 0 And neuDetail.GPSchaetz <> 0 Then
                        neuDetail.EP = CDec(CDbl(neuDetail.GPSchaetz) / neuDetail.Menge)
                        neuDetail.EPZuschlag = neuDetail.EP

                    End If
                    neuDetail.GPBudget = 0
                    neuDetail.MWSt = parMWSt
                    neuDetail.Bemerkung = ""

                    neuDetail.Speichern()
                End If


                ' Recursion continues only below a detail that exists. The children of the current
                ' node are copied beneath the detail just filled, so the estimate follows the BKI
                ' tree's nesting.
                If Not neuDetail Is Nothing Then putKGsToSchaetzungRek(itm, parKostenGrpHead, KoBKBNet, neuDetail, parBrutto, parMWSt, parBKIArt)


            End If
        Next


    End Sub

    ''' <summary>
    ''' Clears the tree and starts the recursive build at parent ID 0, so that the top-level "E"
    ''' records become root nodes.
    ''' </summary>
    Private Shared Sub fillTreeByColl_KGs(ByVal parCollOfBkikp_kosten As Microsoft.VisualBasic.Collection, ByVal parTvDetailTree As TreeView, ByVal parBisStufe As Integer)
        parTvDetailTree.Nodes.Clear()
        Dim anzStuecke As Integer = 0
        fillTreeRekursivByColl_KGs(parCollOfBkikp_kosten, parBisStufe, parTvDetailTree, Nothing, 0, 0, anzStuecke)

    End Sub

    ''' <summary>
    ''' Adds every "E" record whose parent equals parParentID below parParentNode, or as a root when
    ''' it is Nothing. It then recurses into each added node while its Level is below parBisStufe.
    ''' parAnzKGs counts the added nodes across all levels.
    ''' </summary>
    Private Shared Sub fillTreeRekursivByColl_KGs(ByVal parCollOfBkikp_kosten As Microsoft.VisualBasic.Collection,
                                                  ByVal parBisStufe As Integer,
                                                  ByVal parTvDetailTree As TreeView,
                                                  ByVal parParentNode As TreeNode,
                                                  ByVal parParentID As Long,
                                                  ByVal locAktStufe As Integer,
                                                  ByRef parAnzKGs As Integer)

        If parCollOfBkikp_kosten.Count > 0 Then
            Dim NewNode As TreeNode = Nothing
            Dim CollOfChildsOfParent As New Microsoft.VisualBasic.Collection


            '' NACHFOLGENDER Code geht davon aus, dass nur ungeordnete Liste aller KostenBKIKp_kostenID's als Ausgangsitems ihrer Parent angegeben sind.
            For Each bkikp_kosten As BKIDataBkikp_kosten In parCollOfBkikp_kosten
                ' The full record list is scanned again for each parent, so the records may appear
                ' in any order. The cost grows with the number of records times the number of
                ' nodes.
                If bkikp_kosten.parent = parParentID Then
                    CollOfChildsOfParent.Add(bkikp_kosten, "D" & bkikp_kosten.id)
                End If
            Next
            ' nun besteht die Gewissheit, dass in CollOfChildsOfParent alle Kinder des akt. Parent sind.
            For Each bkikp_kosten As BKIDataBkikp_kosten In CollOfChildsOfParent
                ' Lets the UI process pending messages while the tree is being built.
                Application.DoEvents()
                Dim bkikp_kostenID As Integer = bkikp_kosten.id

                'nur Einträge der Art "E" sind gesuchte Kostengruppen
                Dim bIstEinEintrag As Boolean = bkikp_kosten.art = "E"

                ' Records that are not "E", or have an ID of 0 or less, are left out together with
                ' their whole subtree, because their children are never searched.
                If bkikp_kostenID > 0 And bIstEinEintrag Then
                    parAnzKGs += 1
                    Dim nodekey As String = "D" & bkikp_kostenID


                    Dim neun As New TreeNode
                    neun.Name = nodekey
                    neun.Text = "KG: " & bkikp_kosten.code & "   " & bkikp_kosten.kurztext
                    neun.Tag = bkikp_kosten
                    If parParentNode Is Nothing Then
                        parTvDetailTree.Nodes.Add(neun)
                        NewNode = neun
                    Else
                        parParentNode.Nodes.Add(neun)
                        NewNode = neun
                    End If

                    ' For example, with parBisStufe 2, roots (Level 0) and their children (Level
                    ' 1) are expanded, while nodes at Level 2 get no children.
                    If NewNode.Level < parBisStufe Then
                        fillTreeRekursivByColl_KGs(parCollOfBkikp_kosten, parBisStufe, parTvDetailTree, NewNode, bkikp_kostenID, locAktStufe + 1, parAnzKGs)

                    End If

                End If



            Next

        End If

    End Sub

    ''' <summary>
    ''' Builds a two-level tree: the first record with parent 0 becomes the single root, and each
    ''' leaf found by getBlaetterRekursivOfCollBkikp_kosten becomes a direct child, labelled with
    ''' its lb number.
    ''' </summary>
    Private Shared Sub fillTreeByColl_LBs(ByVal parCollOfBkikp_kosten As Microsoft.VisualBasic.Collection, ByVal parTvDetailTree As TreeView)
        parTvDetailTree.Nodes.Clear()


        ' Letzte Blätter in Collection droppen (enthält nur BKIDataBkikp_kosten-Objekte aus vorher Sortierter Liste)
        Dim arrOfBlaetter As New Microsoft.VisualBasic.Collection ' enthält Leistungsbereiche-Lead ohne Kinder
        getBlaetterRekursivOfCollBkikp_kosten(parCollOfBkikp_kosten, 0, arrOfBlaetter) ' trägt erst BKIDataBkikp_kosten-Objekte in Leistungsbereiche-Lead in Blätter (LB-Lead-Collection) ein

        ' Rootknoten einhängen
        For Each bkp_kosten As BKIDataBkikp_kosten In parCollOfBkikp_kosten
            If bkp_kosten.parent = 0 Then
                Dim KeyOfNode As String = "D" & bkp_kosten.id
                Dim neun As New TreeNode
                neun.Name = KeyOfNode
                neun.Text = "ROOTLB: " & bkp_kosten.code
                neun.Tag = bkp_kosten
                parTvDetailTree.Nodes.Add(neun)
                ' Only the first root record is used. Nodes(0) below relies on it having been
                ' added.
                Exit For
            End If
        Next
        For Each bkp_kosten As BKIDataBkikp_kosten In arrOfBlaetter
            Dim KeyOfNode As String = "D" & bkp_kosten.id
            Dim neun As New TreeNode
            neun.Name = KeyOfNode
            neun.Text = "LB: " & bkp_kosten.lb
            neun.Tag = bkp_kosten
            parTvDetailTree.Nodes(0).Nodes.Add(neun)
        Next

    End Sub
    ''' <summary>
    ''' Collects the leaf records below parParentID into the given collection. When every child of a
    ''' parent has art "L", all of those children are added. As soon as one child is not "L", the
    ''' search goes one level deeper into each child instead. A parent without children adds
    ''' nothing.
    ''' </summary>
    Private Shared Sub getBlaetterRekursivOfCollBkikp_kosten(ByVal parCollOfBkikp_kosten As Microsoft.VisualBasic.Collection, ByVal parParentID As Long, ByVal parCollOfBlaetterBkikp_kosten As Microsoft.VisualBasic.Collection)
        If parCollOfBkikp_kosten.Count > 0 Then


            Dim CollOfChildsOfParent As New Microsoft.VisualBasic.Collection

            '' NACHFOLGENDER Code geht davon aus, dass auf Anhieb die Kinder in ungeordneter Liste aller KostenBKIKp_kostenID's als Ausgangsitems ihrer Parent angegeben sind.

            For Each bkikp_kosten As BKIDataBkikp_kosten In parCollOfBkikp_kosten
                If bkikp_kosten.parent = parParentID Then
                    CollOfChildsOfParent.Add(bkikp_kosten, "D" & bkikp_kosten.id)
                End If
            Next
            ' nun besteht die Gewissheit, dass in CollOfChildsOfParent alle Kinder des akt. Parent sind.
            If CollOfChildsOfParent.Count > 0 Then
                Dim bNurBlaetter As Boolean = True
                For Each bkikp_kosten As BKIDataBkikp_kosten In CollOfChildsOfParent
                    ' A single child that is not "L" is enough to descend further, so a mixed
                    ' group of children contributes none of its own "L" records directly.
                    If bkikp_kosten.art <> "L" Then bNurBlaetter = False : Exit For
                Next
                If bNurBlaetter = True Then ' nur Kinder des akt. Page-Typen 'L' gefunden
                    For Each bkikp_kosten As BKIDataBkikp_kosten In CollOfChildsOfParent
                        parCollOfBlaetterBkikp_kosten.Add(bkikp_kosten, "D" & bkikp_kosten.id)
                    Next


                Else
                    For Each bkikp_kosten As BKIDataBkikp_kosten In CollOfChildsOfParent
                        getBlaetterRekursivOfCollBkikp_kosten(parCollOfBkikp_kosten, bkikp_kosten.id, parCollOfBlaetterBkikp_kosten)

                    Next

                End If

            End If

        End If
    End Sub

End Class
''' <summary>
''' Root element of a BKI export. It has no namespace and cannot be nil.
''' </summary>
<System.Serializable(),
System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"),
System.Diagnostics.DebuggerStepThrough(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlType(AnonymousType:=True),
System.Xml.Serialization.XmlRoot([Namespace]:="", IsNullable:=False)>
Public Class BKIData

    ''' <summary>
    ''' Holds every recognized child element in document order, each as one of the four record types
    ''' mapped on Items.
    ''' </summary>
    Private itemsField() As Object

    Private anyAttrField() As System.Xml.XmlAttribute

    ''' <summary>
    ''' The element name decides the type XmlSerializer creates: for example, a bkikp_kosten element
    ''' becomes a BKIDataBkikp_kosten object. Child elements with other names do not land in Items.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("bkikp_beschreibung", GetType(BKIDataBkikp_beschreibung), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    System.Xml.Serialization.XmlElementAttribute("bkikp_kosten", GetType(BKIDataBkikp_kosten), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    System.Xml.Serialization.XmlElementAttribute("bkikp_mengen", GetType(BKIDataBkikp_mengen), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    System.Xml.Serialization.XmlElementAttribute("bkikp_projekt", GetType(BKIDataBkikp_projekt), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property

    ''' <summary>
    ''' Attributes on the root element are collected here as raw XmlAttribute objects instead of
    ''' being rejected.
    ''' </summary>
    <System.Xml.Serialization.XmlAnyAttributeAttribute()>
    Public Property AnyAttr() As System.Xml.XmlAttribute()
        Get
            Return Me.anyAttrField
        End Get
        Set
            Me.anyAttrField = value
        End Set
    End Property
End Class

''' <summary>
''' One bkikp_beschreibung record of the export. Each property maps to a child element of the same
''' name without a namespace.
''' </summary>
<System.Serializable(),
System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"),
System.Diagnostics.DebuggerStepThrough(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlType(AnonymousType:=True)>
Public Class BKIDataBkikp_beschreibung

    ''' <summary>
    ''' The project number this record belongs to. XmlSerializer fails if the element text is not a
    ''' valid integer.
    ''' </summary>
    Private projektnummerField As Integer

    ''' <summary>
    ''' The record's number. CreateSchaetzungFromBKIXMLStr keys the records by "D" plus this value
    ''' and keeps only the first one for each number.
    ''' </summary>
    Private idField As Integer

    ''' <summary>
    ''' The number of the record above this one, read as an integer like id.
    ''' </summary>
    Private parentField As Integer

    ''' <summary>
    ''' The record kind as text. Elsewhere in this code, kinds are compared against the letters "E"
    ''' and "L".
    ''' </summary>
    Private artField As String

    Private codeField As String

    Private textField As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property projektnummer() As Integer
        Get
            Return Me.projektnummerField
        End Get
        Set
            Me.projektnummerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property id() As Integer
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property parent() As Integer
        Get
            Return Me.parentField
        End Get
        Set
            Me.parentField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property art() As String
        Get
            Return Me.artField
        End Get
        Set
            Me.artField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property text() As String
        Get
            Return Me.textField
        End Get
        Set
            Me.textField = value
        End Set
    End Property
End Class
