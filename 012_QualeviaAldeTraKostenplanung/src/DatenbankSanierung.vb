' Loads a PSP header with its detail rows, arranges the details into a TreeView hierarchy and
' transfers that hierarchy into a cost estimate of the owning project. Laden fills KoPSPDetailCol
' in PSPD_Nr order and records proNr and maxStrukTiefe, then fillTreeByStufe nests the rows by
' their PSPD_Stufe value. Create_Schaetzung either creates a new estimate or picks each active one
' that passes the content checks. insPSPDetailRekursiv then walks TvDetailTree and adds BAUNR and
' DINNR details to that estimate. Laden must run before Create_Schaetzung, because
' Create_Schaetzung reads the tree that Laden builds.
Imports BPCore
Imports BPCoreNET


Public Class cKoPSPHeader
    Inherits cBasePSPHeader

    ''' <summary>
    ''' Holds the loaded cKoPSPDetail rows keyed by "D" &amp; PSPD_ID, so tree nodes can fetch their
    ''' row by the same key.
    ''' </summary>
    Public KoPSPDetailCol As New Collection

#Region "db-Felder"


#End Region
    ''' <summary>
    ''' Rebuilt by each Laden; every node's Tag carries its cKoPSPDetail, and the first loaded row
    ''' forms the single root.
    ''' </summary>
    Public TvDetailTree As New TreeView ' für den gesamten Kopf
    ''' <summary>
    ''' PSPD_Nr of the first loaded row with a positive ID; fillTreeByNumber uses it to seed the
    ''' level-0 prefix.
    ''' </summary>
    Private proNr As String = ""


    ''' <summary>
    ''' Highest PSPD_Stufe seen while loading; it fixes how many prefix levels fillTreeByNumber
    ''' tracks.
    ''' </summary>
    Private maxStrukTiefe As Integer = 0


    Public Overrides Sub Laden()
        Dim mDB As String
        Dim mSQL As String
        Dim mOrder As String
        Dim mListe As Collection

        ' The base load runs first, because the detail query below depends on PSPH_ID and
        ' FullDatabaseName.
        MyBase.Laden()

        mDB = Me.FullDatabaseName
        mSQL = "PSPD_HeaderID = " & CStr(PSPH_ID)
        mOrder = "PSPD_Nr"

        KoPSPDetailCol.Clear()
        ' Sorting by PSPD_Nr puts each parent before its children, and the tree builders rely on
        ' that order.
        mListe = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(mDB, GetType(cKoPSPDetail), mSQL, mOrder, Nothing, Nothing)
        Dim isFirst As Boolean = True ' damit wir den PSP-Eintrag ueberlesen
        For Each myDetail As cKoPSPDetail In mListe
            ' Rows without a positive ID are neither kept nor counted toward proNr or the depth.
            If myDetail.PSPD_ID > 0 Then
                ' Only the first accepted row sets proNr.
                If isFirst Then
                    proNr = myDetail.PSPD_Nr
                    isFirst = False
                End If
                If myDetail.PSPD_Stufe > maxStrukTiefe Then
                    maxStrukTiefe = myDetail.PSPD_Stufe
                End If
                ' Collection.Add throws if the same key appears twice, so duplicate PSPD_IDs would
                ' abort the load.
                KoPSPDetailCol.Add(myDetail, "D" & CStr(myDetail.PSPD_ID))
            End If
        Next

        ' The tree is built from the Stufe values, not from the number prefixes.
        fillTreeByStufe()
    End Sub

    ''' <summary>
    ''' Does nothing for a header with PSPH_ID 0. Details are deleted first, then Laden reloads so
    ''' the collection and tree reflect the emptied table before the header itself is removed.
    ''' </summary>
    Public Sub LoeschenMitDetails()
        Dim mSQL As String = ""

        If PSPH_ID > 0 Then
            mSQL = "DELETE FROM PSPDetail WHERE PSPD_HeaderID = " & CStr(PSPH_ID)
            Call Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(FullDatabaseName, mSQL)
            Call Me.Laden()
            Call Me.Loeschen()
        End If
    End Sub

    ''' <summary>
    ''' Builds the tree from number prefixes instead of stages. Each level remembers the last number
    ''' opened there, and a row becomes a child of the deepest level whose remembered prefix starts
    ''' that row's number.
    ''' </summary>
    Private Sub fillTreeByNumber()

        Dim myKoPSPDetailCol As New Collection

        ' This assignment only aliases KoPSPDetailCol; the new Collection created above is
        ' discarded.
        myKoPSPDetailCol = KoPSPDetailCol
        If myKoPSPDetailCol.Count < 1 Then Exit Sub

        ' The first row becomes the root; the loop below skips it so it is not added a second
        ' time.
        Dim myDetail As cKoPSPDetail = myKoPSPDetailCol(1) 'PSP-Eintrag dabei
        TvDetailTree.Nodes.Clear()
        TvDetailTree.Nodes.Add("D" & CStr(myDetail.PSPD_ID), myDetail.PSPD_Nr)
        Dim parentNode As TreeNode = TvDetailTree.Nodes(0)
        TvDetailTree.Nodes(0).Tag = myKoPSPDetailCol("D" & CStr(myDetail.PSPD_ID))


        Dim maxLevel As Integer = Me.maxStrukTiefe
        ' One slot per level; slot 0 starts as proNr, and every deeper slot starts as a
        ' placeholder.
        Dim letzterStrukPrefix(maxLevel - 1) As String
        Dim lvl As Integer
        For lvl = 0 To maxLevel - 1
            If lvl = 0 Then
                letzterStrukPrefix(lvl) = proNr
            Else
                ' Placeholder for a level that has no open number yet.
                letzterStrukPrefix(lvl) = CStr(Chr(158))
            End If
        Next

        Dim aktLvl As Integer = 0
        Dim firstToSkip As Boolean = True
        For Each myDetail In myKoPSPDetailCol
            If Not firstToSkip Then
                ' DoEvents keeps the UI responsive while large trees are built.
                Application.DoEvents()
                Dim tmpStrukStr As String = myDetail.PSPD_Nr
                ' Trailing zeros are stripped so that, for example, "12300" is compared as "123"
                ' and matches as a prefix of "12345".
                Dim pspNrStr As String = deletePendingZeros(tmpStrukStr)

                Dim pspKeyStr As String = "D" & myDetail.PSPD_ID
                ' Closes levels from the current depth upward until one remembered prefix starts
                ' this number; each closed level moves parentNode up one node and resets that
                ' slot.
                For lvl = aktLvl To 0 Step -1
                    If pspNrStr.StartsWith(letzterStrukPrefix(lvl)) Then
                        Exit For
                    End If
                    parentNode = parentNode.Parent
                    aktLvl -= 1
                    letzterStrukPrefix(lvl) = CStr(Chr(158))
                Next
                aktLvl += 1
                ' At the deepest tracked level the node is added beside the current parent rather
                ' than under it, and the depth stays at maxLevel-1.
                If aktLvl = maxLevel Then
                    aktLvl -= 1
                    parentNode.Parent.Nodes.Add(pspKeyStr, tmpStrukStr).Tag = myKoPSPDetailCol(pspKeyStr)
                Else
                    letzterStrukPrefix(aktLvl) = pspNrStr
                    parentNode = parentNode.Nodes.Add(pspKeyStr, tmpStrukStr)
                    parentNode.Tag = myKoPSPDetailCol(pspKeyStr)
                End If
            Else
                firstToSkip = False ' PSP-Eintrag überlesen
            End If
        Next

        printTreeViewToDirektfenster(TvDetailTree.Nodes(0))

    End Sub

    ''' <summary>
    ''' Nests rows purely by PSPD_Stufe. Each row goes under the nearest preceding node whose stage
    ''' is lower than its own.
    ''' </summary>
    Private Sub fillTreeByStufe()

        Dim myKoPSPDetailCol As New Collection

        myKoPSPDetailCol = KoPSPDetailCol
        If myKoPSPDetailCol.Count < 1 Then Exit Sub

        Dim myDetail As cKoPSPDetail = myKoPSPDetailCol(1) 'PSP-Eintrag dabei
        TvDetailTree.Nodes.Clear()
        TvDetailTree.Nodes.Add("D" & CStr(myDetail.PSPD_ID), myDetail.PSPD_Nr)
        Dim parentNode As TreeNode = TvDetailTree.Nodes(0)
        TvDetailTree.Nodes(0).Tag = myKoPSPDetailCol("D" & CStr(myDetail.PSPD_ID))

        Dim firstToSkip As Boolean = True

        For Each myDetail In myKoPSPDetailCol
            If Not firstToSkip Then
                ' parentNode always points at the node added last, so its Tag is the preceding
                ' row.
                Dim vorherigerPSP As cKoPSPDetail = parentNode.Tag
                Dim pspKeyStr As String = "D" & myDetail.PSPD_ID
                Dim pspNrStr As String = myDetail.PSPD_Nr

                Application.DoEvents()
                Dim vorherVermerk As Integer = vorherigerPSP.PSPD_Stufe
                Dim aktVermerk As Integer = myDetail.PSPD_Stufe

                ' The loop climbs while the ancestor's stage is at least the current one. With
                ' stages 1,2,3 already open and a new row at stage 2, it climbs from the stage-3
                ' node past the stage-2 node and stops at stage 1, where the row is then attached.
                Do While vorherVermerk >= aktVermerk
                    parentNode = parentNode.Parent
                    vorherVermerk = CType(parentNode.Tag, cKoPSPDetail).PSPD_Stufe
                Loop

                ' The new node becomes parentNode, so the next row is compared against it first.
                parentNode = parentNode.Nodes.Add(pspKeyStr, pspNrStr)
                parentNode.Tag = myDetail
            Else
                firstToSkip = False ' PSP-Eintrag überlesen
            End If
        Next

    End Sub

    Private Sub printTreeViewToDirektfenster(locNode As TreeNode)
        For Each child As TreeNode In locNode.Nodes
            printTreeViewToDirektfenster(child)
        Next
    End Sub
    ''' <summary>
    ''' Only trailing zeros are cut; inner zeros survive. "10200" becomes "1 2  ", which trims to
    ''' length 3, so the result is "102" taken from the original string.
    ''' </summary>
    Private Function deletePendingZeros(parStr As String) As String
        Dim modpspNrStr As String = parStr

        modpspNrStr = modpspNrStr.Replace("0"c, " "c) ' unused digits replace by blank
        modpspNrStr = modpspNrStr.TrimEnd() ' delete trailing blanks
        ' back to original-format
        Return parStr.Substring(0, modpspNrStr.Length)

    End Function

    ''' <summary>
    ''' im Parent-Projekt ein Kosten-AVA-KOPF + Kostenschaetzung anlegen
    ''' </summary>
    ''' <param name="parOutWhat">über OUT-Parameter die aktive Schätzung würde editiert.
    ''' Diese muss später durch Aufrufer entladen werden (falls sie noch nicht geladen war).
    ''' 1 = bestehende SH1-Schätzung wurde editiert
    ''' 2 = neue Schätzung</param>
    ''' <returns>ID der angelegten Schätzung</returns>
    Public Function Create_Schaetzung(ByVal parForceCreateNew As Boolean, ByRef parOutWhat As Integer) As Long
        ' Loads the project named by PSPH_ProjektID with the header's cost name, so its estimate
        ' list is available.
        Dim myKoProjekt As New cKoProjekt

        myKoProjekt.ID = PSPH_ProjektID
        myKoProjekt.Laden(PSPH_KostenName)

        'Testen ob aktuelle Schätzung
        Dim myCol As New Collection
        ' Collects every estimate flagged active, keyed by "K" & ID.
        For Each myKoBKBNet As cKoBKBNet In myKoProjekt.KoBKBNetCol
            If myKoBKBNet.AktiveSchaetzung Then
                myCol.Add(myKoBKBNet, "K" & myKoBKBNet.ID)
            End If
        Next

        ' A new estimate is made when none is active or when the caller forces it; the forced case
        ' is also reached by the recursive calls below.
        If myCol.Count = 0 Or parForceCreateNew Then 'Letzte Schätzung im Projekt keine aktuelle Schätzung ->Neue Kostenschätzung im Kosten-AVA-Kopf

            Dim Count_Unbestaetigt As Boolean = True
            Dim myMWSTSatz As Double = GetMWSTSatz(myKoProjekt.ProNr)

            Dim bemerkung As String = "SAP Import vom " & Now.ToString
            Dim myWaehrung As String = myKoProjekt.ProWaehrung
            ' Currency falls back to EUR when the project has none or an empty one.
            If myWaehrung Is Nothing Then myWaehrung = "EUR"
            If myWaehrung = "" Then myWaehrung = "EUR"

            ' After this call, KoBKBNetAktuell is read as the estimate that was just created.
            myKoProjekt.neuKostenschaetzung(PSPH_KostenName, bemerkung, Count_Unbestaetigt, myWaehrung, myMWSTSatz, 0, True)

            parOutWhat = 2 ' neue Schätzung
            'Berechtigungen vergeben 
            Dim aktKoBKBNet As cKoBKBNet = myKoProjekt.KoBKBNetAktuell
            Dim objekt_db As String = aktKoBKBNet.ObjType_DB
            ' The object id joins the project number, ".BP3" and the object type; for example
            ' "4711" and "X" give "4711.BP3X".
            Dim objekt_id As String = aktKoBKBNet.ProNr & ".BP3" & objekt_db
            ' The logged-in user gets rights on the new estimate, the same rights are cached in
            ' the dictionary, and then they are passed on through inheritance.
            modUserVerwLoginNET.SetBerechtigungen(modUserVerwLoginNET.lLoggedInUserId, objekt_db, objekt_id, True, True, True, False)
            modUserVerwLoginNET.SetBerechtigungenInDic(objekt_db, objekt_id, True, True, True, Nothing)
            modUserVerwLoginNET.VererbeBerechtigung(objekt_db, objekt_id)

            aktKoBKBNet.PSP_Imported = True ' Importkennung
            ' A forced new estimate is not marked active, so the estimates that are already active
            ' stay untouched.
            If Not parForceCreateNew Then
                aktKoBKBNet.AktiveSchaetzung = True
            End If
            aktKoBKBNet.Speichern()
            'Neue Schätzung nun laden
            aktKoBKBNet.Laden()
            Dim parentBKBNetDetailID As Integer = CType(aktKoBKBNet.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).ID

            Dim myKoKostenGrpHead As New cKoKostenGrpHead
            myKoKostenGrpHead.Name = PSPH_KostenName
            myKoKostenGrpHead.Laden()
            ' Copies everything below this header's root node into the new estimate.
            insPSPDetailRekursiv(Me.TvDetailTree.Nodes(0), parentBKBNetDetailID, aktKoBKBNet, myKoKostenGrpHead, aktKoBKBNet.DBNameOfDetail)
            Return aktKoBKBNet.ID
        Else ' es gibt 1..n aktive Schätzungen
            Dim myKoKostenGrpHead As New cKoKostenGrpHead
            myKoKostenGrpHead.Name = PSPH_KostenName
            myKoKostenGrpHead.Laden()

            ' Tracks the ID of the last active estimate reached; it is returned when the user
            ' declines a new estimate or when the loop ends.
            Dim lastAktivKoBKBNet As Long = 0
            For Each myKoBKBNet As cKoBKBNet In myCol
                If myKoBKBNet.AktiveSchaetzung Then
                    myKoBKBNet.Laden()
                    If myKoBKBNet.AktiveSchaetzung Then lastAktivKoBKBNet = myKoBKBNet.ID
                    ' An estimate that contains lots blocks the import; answering Yes restarts
                    ' through the forced-new path, and answering No returns the current ID without
                    ' importing.
                    If myKoBKBNet.HasLos Then 'PSPH_ImportStatus => GEWO_276, in aktueller Schätzung sind aber Lose
                        'hier kann auch bestehende Schätzung überschrieben werden
                        If MsgBox(ModAllgTranNet.Trt("Die Aktive Schätzung nach GEWO_276 enthält Lose. Import nicht möglich.") & vbNewLine &
                                 ModAllgTranNet.Trt("Projekt") & ": " & myKoProjekt.ProNr & "   " & myKoProjekt.ProBez & vbNewLine &
                                 ModAllgTranNet.Trt("Soll eine neue Schätzung angelegt werden?"),
                                 vbYesNo + vbQuestion, ModAllgTranNet.Trt("SAP Import")) = vbYes Then

                            Return Create_Schaetzung(True, parOutWhat)
                        Else
                            Return lastAktivKoBKBNet
                        End If
                    End If
                    ' With OHNE_BT in the import status, an estimate that already has a component
                    ' breakdown is refused.
                    If InStr(PSPH_ImportStatus, "OHNE_BT") > 0 Then ' kein Bauteil
                        If myKoBKBNet.HasBauteil Then
                            If MsgBox(ModAllgTranNet.Trt("Die Aktive Schätzung nach GEWO_276 enthält eine Bauteilgliederung. Import nicht möglich.") & vbNewLine &
                                  ModAllgTranNet.Trt("Projekt") & ": " & myKoProjekt.ProNr & "   " & myKoProjekt.ProBez & vbNewLine &
                                  ModAllgTranNet.Trt("Soll eine neue Schätzung angelegt werden?"),
                                  vbYesNo + vbQuestion, ModAllgTranNet.Trt("SAP Import")) = vbYes Then

                                Return Create_Schaetzung(True, parOutWhat)
                            Else
                                Return lastAktivKoBKBNet
                            End If
                        End If
                    Else
                        ' PSPH_ImportStatus => "SH1" ' keine Bauteile -oder Posgliederung
                        If Not myKoBKBNet.HasLos And Not myKoBKBNet.HasBauteil And myKoBKBNet.HasKostengruppen Then 'PSPH_ImportStatus => GEWO_276, in aktueller Schätzung gibt es keine Posgliederung
                            If MsgBox(ModAllgTranNet.Trt("Die Aktive Schätzung nach GEWO_276 enthält keine Bauteilgliederung. Import nicht möglich.") & vbNewLine &
                                  ModAllgTranNet.Trt("Projekt") & ": " & myKoProjekt.ProNr & "   " & myKoProjekt.ProBez & vbNewLine &
                                  ModAllgTranNet.Trt("Soll eine neue Schätzung angelegt werden?"),
                                  vbYesNo + vbQuestion, ModAllgTranNet.Trt("SAP Import")) = vbYes Then

                                Return Create_Schaetzung(True, parOutWhat)

                            Else
                                Return lastAktivKoBKBNet
                            End If
                        End If
                    End If
                    ' Reached only when every check above passed; parOutWhat tells the caller that
                    ' an existing estimate was edited.
                    parOutWhat = 1 ' aktuelle Schätzung wird editiert
                    ' MWSt wird schon fest nach Los gemacht, nicht nach PSP

                    Dim parentBKBNetDetailID As Integer = CType(myKoBKBNet.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).ID
                    ' The import goes into each active estimate that passes, one after another.
                    insPSPDetailRekursiv(Me.TvDetailTree.Nodes(0), parentBKBNetDetailID, myKoBKBNet, myKoKostenGrpHead, myKoBKBNet.DBNameOfDetail)

                End If
            Next
            ' When several estimates qualify, the ID of the last one is returned.
            Return lastAktivKoBKBNet
        End If
    End Function


    ''' <summary>
    ''' Aufbau vom Detail unter 'parNode' nach 'parKoAVAKopf'-Detail-Baum
    ''' </summary>
    ''' <param name="parNodeParent">unterster Treeknoten, der bereits in den KoAVAKopf übertragen wurde</param>
    Private Sub insPSPDetailRekursiv(parNodeParent As TreeNode,
                             parParentBKBNetDetailID As Integer,
                             parKoBKBNet As cKoBKBNet,
                             parKoKostenGrpHead As cKoKostenGrpHead,
                             parFullDatabaseName As String)
        Dim cnt As Integer = 0

        For Each myChildNode As TreeNode In parNodeParent.Nodes
            cnt += 1
            Application.DoEvents()
            Dim myKoPSPDetail As cKoPSPDetail = myChildNode.Tag
            Dim neuKoAVAKopfDetail As cKoBKBNetDetail = Nothing
            ' Under OHNE_BT, stage-2 rows produce no detail of their own.
            If Not (myKoPSPDetail.PSPD_Stufe = 2 And
                     InStr(PSPH_ImportStatus, "OHNE_BT") > 0) Then

                ' TreeNode.Level is 0 for the root, so this branch handles direct children of the
                ' root; they become top-level BAUNR details at HierStufe 1.
                If myChildNode.Level + 1 = 2 Then ' Projekt = 0
                    neuKoAVAKopfDetail = New cKoBKBNetDetail
                    neuKoAVAKopfDetail.FullDatabaseName = parFullDatabaseName
                    neuKoAVAKopfDetail.KoID = parKoBKBNet.ID
                    neuKoAVAKopfDetail.KoBKBNetParent = parKoBKBNet
                    neuKoAVAKopfDetail.Kennung = "BAUNR"

                    ' Every detail created in this call hangs under the same parent ID.
                    neuKoAVAKopfDetail.ParentID = parParentBKBNetDetailID
                    neuKoAVAKopfDetail.HierStufe = 1

                    neuKoAVAKopfDetail.Nr = myKoPSPDetail.PSPD_BT
                    neuKoAVAKopfDetail.Bezeichnung = myKoPSPDetail.PSPD_Kt

                    ' VAT comes from the estimate's lot setting, not from the PSP row.
                    neuKoAVAKopfDetail.MWSt = parKoBKBNet.MWStLosBauFre

                    neuKoAVAKopfDetail.LfdNr = 0

                    parKoBKBNet.AddBKBNetDetail(neuKoAVAKopfDetail)
                Else
                    ' Deeper rows become DINNR details that are numbered by their cost group.
                    neuKoAVAKopfDetail = New cKoBKBNetDetail
                    neuKoAVAKopfDetail.FullDatabaseName = parFullDatabaseName
                    neuKoAVAKopfDetail.KoID = parKoBKBNet.ID
                    neuKoAVAKopfDetail.KoBKBNetParent = parKoBKBNet
                    neuKoAVAKopfDetail.Kennung = "DINNR"

                    neuKoAVAKopfDetail.ParentID = parParentBKBNetDetailID

                    neuKoAVAKopfDetail.Nr = myKoPSPDetail.PSPD_KG

                    neuKoAVAKopfDetail.Bezeichnung = myKoPSPDetail.PSPD_Kt

                    neuKoAVAKopfDetail.MWSt = parKoBKBNet.MWStLosBauFre

                    parKoBKBNet.AddBKBNetDetail(neuKoAVAKopfDetail)
                End If

            End If

            ' A skipped stage-2 row passes the unchanged parent ID down, so its children attach
            ' one level higher.
            If myKoPSPDetail.PSPD_Stufe = 2 And
               InStr(PSPH_ImportStatus, "OHNE_BT") > 0 Then ' Übergang von Kostenstelle auf Kostengruppe
                insPSPDetailRekursiv(myChildNode, parParentBKBNetDetailID, parKoBKBNet, parKoKostenGrpHead, parFullDatabaseName)
            ElseIf Not neuKoAVAKopfDetail Is Nothing Then
                ' Recursion uses the new detail's ID as the parent of the next level.
                insPSPDetailRekursiv(myChildNode, neuKoAVAKopfDetail.ID, parKoBKBNet, parKoKostenGrpHead, parFullDatabaseName)

            End If
        Next

    End Sub


End Class 'cKoPSPHeader

''' <summary>
''' Type that GetObjectResultColl materialises the PSPDetail rows into; it adds nothing to its base.
''' </summary>
Public Class cKoPSPDetail
    Inherits cBasePSPDetail


End Class

Public Class cKoGAEB
    Inherits cBaseGAEB

End Class
