' Handles saving the project being edited and what happens when nodes are selected or renamed in
' the project tree. Tree node names carry a one-letter prefix: "P" plus ID for projects, "X" plus
' a type for cost group heads, "K" plus ID for estimates; the dispatch code branches on it.
' projektSpeichern asks, saves or discards the edits in Axbp_Projekt1, refreshes permissions and
' the tree, and reports the outcome through nRet. Selecting a node opens the matching view,
' records recent work and updates the LASTFIVE list in the settings store. The remaining helpers
' move shared menu items between two menus, mirror ribbon colour buttons into a context menu and
' split a direct start parameter.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports BpUI.BPUIClasses
Imports bpDBDElemente
Imports BpUI.BPUIClasses.NET

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Private Methods"

    ''' <summary>
    ''' Does nothing unless the project control is dirty. nRet is left untouched in that case;
    ''' otherwise -1 means a new project was saved, -2 the save failed, -3 the user chose No, -4 the
    ''' user cancelled. bOhneFrage skips the question and saves at once. parClickInnerhalbDesTree
    ''' marks a call caused by a tree click, in which case No discards the edits. parInCloseForm
    ''' with No returns focus to the project control.
    ''' </summary>
    Private Sub projektSpeichern(ByVal bOhneFrage As Boolean, ByRef nRet As Integer,
                                 ByVal parClickInnerhalbDesTree As Boolean, Optional ByVal parInCloseForm As Boolean = False)
        Dim ltmp As Long

        Dim bIsNeuesProjekt As Boolean

        Const MsgBoxDesign = MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.SystemModal

        ' Stays True for the whole run of this method and is reset at its end, so other handlers
        ' can tell the current events were caused by the save.
        comeFrom_projektSpeichern = True

        ' Because of Resume Next a failing statement is skipped, and the flag reset at the end
        ' still runs. A save that fails with an error therefore leaves bGespeichert False.
        On Error Resume Next

        With Axbp_Projekt1
            If .bDirty Then
                Dim iRes As MsgBoxResult
                If Not bOhneFrage Then
                    If .lProjID < 0 Or CStr(Axbp_Projekt1.Tag) = "NEU" AndAlso Not Axbp_Projekt1.Tag Is Nothing Then
                        'Neues Projekt speichern
                        iRes = MsgBox(modAllgTranNET.Trt("Neues Projekt speichern?"), CType(MsgBoxDesign, MsgBoxStyle), modAllgTranNET.Trt(GlobalAppName))
                    Else
                        'Projekt speichern
                        iRes = MsgBox(modAllgTranNET.Trt("Änderungen zum Projekt speichern?") & Chr(10) & _
                        modAllgTranNET.Trt("Projekt") & ": " & .sProjNum, CType(MsgBoxDesign, MsgBoxStyle), modAllgTranNET.Trt(GlobalAppName))
                    End If
                Else
                    ' 6 is the value of MsgBoxResult.Yes, so a call without the question follows
                    ' the save branch.
                    iRes = 6
                End If

                '20160913
                If Axbp_Projekt1.lProjID <= 0 Or CStr(Axbp_Projekt1.Tag) = "NEU" AndAlso Not Axbp_Projekt1.Tag Is Nothing Then
                    ' Decided before the save, because the save gives the project a positive ID
                    ' and would hide that it was new.
                    bIsNeuesProjekt = True
                End If

                Select Case iRes
                    Case MsgBoxResult.Yes
                        Dim ob As Long '20160913

                        Dim bGespeichert As Boolean = .bSave()
                        If bGespeichert Then
                            '20170302	beim Upload von SAP-Leistungsverzeichnissen: KO-Baukasten wird nach dem Fragen, ob neues Projekt gespeichert werden 
                            'soll, nicht aktualisiert.

                            If bIsNeuesProjekt Then
                                ' The new project only has its ID after bSave; it is reloaded from
                                ' the database to read its project number for the permission
                                ' lookup.
                                ltmp = .lProjID
                                If ltmp > 0 Then
                                    Dim bpTmpBase As New cBaseProjekt
                                    bpTmpBase.ID = CInt(ltmp)
                                    bpTmpBase.Laden()
                                    If bpTmpBase.ID > 0 Then
                                        '20160913 im Sinne von MS12
                                        Dim sProNr As String
                                        sProNr = bpTmpBase.ProNr
                                        Dim b1RL As Boolean = False
                                        Dim b2RL As Boolean = False
                                        Dim b3RL As Boolean = False
                                        ' Reads the three permission flags of the logged-in user
                                        ' for this project number and stores them in the
                                        ' permission dictionary, so the new project is usable at
                                        ' once.
                                        Call modUserVerwLoginNET.GetBerechtigungen(lLoggedInUserId, "PR", sProNr, b1RL, b2RL, b3RL, False)
                                        Call modUserVerwLoginNET.SetBerechtigungenInDic("PR", sProNr, b1RL, b2RL, b3RL, Nothing)
                                    End If

                                End If
                                ' Rebuilds the tree so the new project appears; its node is then
                                ' found by the key "P" plus the new ID. ob is never assigned, so
                                ' the selection always runs, which raises AfterSelect and opens
                                ' the project view.
                                fill_tvProjekte("")
                                If ob = 0 Then
                                    tvProjekte.SelectedNode = tvProjekte.Nodes.Item("P" & CStr(ltmp))
                                End If

                                ' Clears the "NEU" marker that, together with a non-positive ID,
                                ' makes the next call treat the project as new.
                                Axbp_Projekt1.Tag = "" 'dirty zurücksetzen;
                                nRet = -1
                            Else
                                If .lProjID > 0 Then
                                    ' Only the text of an existing node changes; the format is
                                    ' number, separator, description, the same as in
                                    ' ProjektNrUpdate.
                                    tvProjekte.Nodes.Item("P" & .lProjID).Text = .sProjNum & sTreeTrenner & .sProjBez
                                End If
                                viewProjekt(tvProjekte.SelectedNode)
                            End If
                        Else
                            ' A failed save still discards the edits by clearing both dirty
                            ' markers, so the question is not asked again.
                            nRet = -2
                            .bDirty = False
                            Axbp_Projekt1.Tag = "" 'dirty zurücksetzen;
                        End If


                    Case MsgBoxResult.Cancel
                        nRet = -4
                        ' Cancel drops the edits as well and moves the selection back to the
                        ' edited project node.
                        .bDirty = False
                        Axbp_Projekt1.Tag = "" 'dirty zurücksetzen;
                        If .lProjID > 0 Then
                            tvProjekte.SelectedNode = tvProjekte.Nodes.Item("P" & .lProjID)
                        ElseIf parClickInnerhalbDesTree Or bIsNeuesProjekt Then
                            ' Setting SelectedNode to the node already selected raises no event;
                            ' clearing it first makes the reselection run the AfterSelect handlers
                            ' again.
                            Dim oNode As System.Windows.Forms.TreeNode = tvProjekte.SelectedNode
                            tvProjekte.SelectedNode = Nothing
                            tvProjekte.SelectedNode = oNode
                        End If

                    Case MsgBoxResult.No
                        nRet = -3

                        ' Outside a tree click the dirty flag stays set, so the next call asks
                        ' again.
                        If parClickInnerhalbDesTree Then
                            'oder: da wurde im Tree draufgeklickt und Antwort "Nein" für "Speichern?" hereinbekommen -> dann Change verwerfen
                            .bDirty = False
                            Axbp_Projekt1.Tag = "" 'dirty zurücksetzen;
                        ElseIf bIsProjektView And parInCloseForm Then
                            'iAntwort = Not speichern, Change vorhanden, focus auf 1sten Fld vom Proj-Dtl und User macht CloseForm (ToolStrip/TastenKmdo)
                            'wenn er sich immer noch auf der Proj-Dtl-View befindet: focus zurück auf das akt. Feld positionieren
                            Axbp_Projekt1.Focus()
                        End If

                End Select
            End If
        End With

        comeFrom_projektSpeichern = False
    End Sub

    ''' <summary>
    ''' Renames an estimate ("K" node). A null e.Label means the text was not changed and nothing
    ''' happens; a blank label is rejected. The estimate renamed is the current estimate of the
    ''' current project, not one looked up by the node key.
    ''' </summary>
    Private Sub tvProjekte_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvProjekte.AfterLabelEdit
        Dim oNodeNew As TreeNode
        Dim oKo As cKoBKBNet
        Dim oKoNeu As cKoBKBNet
        Dim colKO As Collection
        Dim s254 As String

        oNodeNew = e.Node
        If oNodeNew IsNot Nothing Then
            If oNodeNew.Name.StartsWith("K") AndAlso Not e.Label Is Nothing Then
                If e.Label.Trim.Length = 0 Then
                    e.CancelEdit = True
                    Exit Sub
                End If

                oKo = KoProjektAktuell.KoBKBNetAktuell
                ' The comparison is on trimmed text, so a rename that only adds surrounding spaces
                ' is ignored.
                If Not e.Label.Trim = oKo.Bezeichnung.Trim Then
                    'Namen checken
                    colKO = KoProjektAktuell.KoBKBNetCol
                    ' Names must be unique among the project's estimates; the check is
                    ' case-sensitive and compares trimmed names, skipping the estimate itself by
                    ' ID.
                    For Each oKoNeu In colKO
                        If oKo.ID <> oKoNeu.ID AndAlso e.Label.Trim = oKoNeu.Bezeichnung.Trim Then
                            MsgBox(modAllgTranNET.Trt("Umbenennen ist fehlgeschlagen, da Name der Schätzung im Projekt schon vorhanden! Bitte wählen Sie einen anderen Namen."),
                                   MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, modAllgTranNET.Trt("Schätzung Umbenennen"))
                            e.CancelEdit = True
                            Exit Sub
                        End If
                    Next

                    ' Names longer than 255 characters are cut to their first 255; e.g. a
                    ' 300-character label keeps characters 0 to 254.
                    If e.Label.Length > 255 Then
                        s254 = e.Label.Substring(0, 255)
                        oKo.Bezeichnung = s254
                    Else
                        oKo.Bezeichnung = e.Label
                    End If
                    ' If the node text is empty it is filled from the stored name.
                    If oNodeNew.Text.Length = 0 Then
                        oNodeNew.Text = oKo.Bezeichnung
                    End If

                    oKo.Speichern()
                End If
                ' Accepting the edit lets the tree keep the typed label as the node text.
                e.CancelEdit = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the replace mode, opens the view for the new node and, when the tree lacks focus,
    ''' paints the selected node with the no-focus colour so it stays visible. The type check
    ''' matches TreeView exactly.
    ''' </summary>
    Private Sub tvProjekte_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvProjekte.AfterSelect
        _ELEMENTErsetzenMode = False

        tvProjektAfterSelect(e.Node)

        If sender IsNot Nothing AndAlso sender.GetType.Equals(GetType(TreeView)) Then
            Dim oTv As TreeView = CType(sender, TreeView)

            If Not oTv.Focused Then
                Dim oNode As TreeNode = oTv.SelectedNode
                If oNode IsNot Nothing Then
                    oNode.BackColor = _TreeSelectedNodeNoFocusColor
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the view that fits the node prefix, then clears the tree search buffer and records the
    ''' current estimate as recent work. A null node does nothing.
    ''' </summary>
    Private Sub tvProjektAfterSelect(ByVal parNode As TreeNode)
        With parNode
            If Not parNode Is Nothing Then
                If .Name.Substring(0, 1) = "P" Then
                    viewProjekt(parNode)

                ElseIf .Name.Substring(0, 1) = "X" Then
                    ' The rest of the name after "X" is the cost group head name looked up in the
                    ' database.
                    Dim sKostenGrpHeadName As String = .Name.Substring(1)
                    Dim oKgh As New cBaseKostenGrpHead
                    oKgh.Name = sKostenGrpHeadName
                    ' Die KGH-Nahcricht kommt momentan nicht mehr, es gibt nur noch die überschreibbaren KGH, also gibt es auch TREFFER-KGHs in der Datenbank
                    Dim bIsSpecial As Boolean = False
                    ' The head named by cKoKostenGrpHead.NachElemente is not looked up; any other
                    ' head must exist.
                    If cKoKostenGrpHead.NachElemente = sKostenGrpHeadName Then
                        bIsSpecial = True
                    End If

                    If Not bIsSpecial Then
                        Dim iKgh As Long
                        iKgh = oKgh.Exist
                        If iKgh <= 0 Then
                            'Evtl. war der Knoten leer und wurde deshalb gelöscht (fill_TvProjekte)
                            Dim oParentNode As TreeNode
                            oParentNode = parNode.Parent
                            ' A missing head sends the selection to the parent node, which runs
                            ' this method again for the parent; this call stops here and records
                            ' nothing.
                            tvProjekte.SelectedNode = oParentNode
                            Exit Sub
                        End If
                    End If


                    viewKostenschaetzungVgl(parNode)

                ElseIf .Name.Substring(0, 1) = "K" Then
                    viewKostenschaetzung(parNode)

                End If

                '20181019
                Call clsSearchInTreeView.ClearBuffer()

                '20110516, Aufzeichnung zuletzt genutzter Arbeiten
                Dim sBKBNET_Bez As String = ""
                Dim iPrjStrukturID As Integer = 0
                Dim sPrjBez As String = ""
                If Not KoProjektAktuell Is Nothing Then
                    If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                        ' The label is only built when a current estimate exists, e.g. project
                        ' "4711" with estimate "Rohbau" gives 4711 - "Rohbau"; without one no
                        ' recent work is written.
                        sPrjBez = KoProjektAktuell.ProNr
                        sBKBNET_Bez = KoProjektAktuell.KoBKBNetAktuell.Bezeichnung
                        iPrjStrukturID = KoProjektAktuell.KoBKBNetAktuell.ID

                        sPrjBez = sPrjBez & " - " & Chr(34) & sBKBNET_Bez & Chr(34)
                    End If
                End If
                If sPrjBez <> "" Then
                    ' The first argument picks the entry to write: 34 when the program runs in
                    ' elements-only mode, 33 otherwise.
                    If GlobalIsElementeOnly Then
                        WriteLastWorkFile(34, 0, sPrjBez, 10, "")
                    Else
                        WriteLastWorkFile(33, 0, sPrjBez, 10, "")
                    End If
                End If

                If iPrjStrukturID > 0 Then
                    ' Moves the estimate ID to the front of the LASTFIVE list and then rebuilds
                    ' the menu from it.
                    writeLASTFIVEtoINI(iPrjStrukturID)
                    Fill_mnuLASTFIVE()
                End If

            End If

        End With

    End Sub

    ''' <summary>
    ''' Aufteilen des DirektAufrufParameter in aufrufende Konstante und Strukturid des BKBNet,
    ''' mit dem das Projekt gestartet werden soll</summary>
    Private Sub fill_StartmenueDirectaufrufParams(ByVal parDirektAufrufParameter As String,
                                     ByRef parStartmenueDirektaufrufKonstante As Integer,
                                     ByRef parStartmenueDirektaufrufSTRUKTURID As Integer,
                                     ByRef parStartmenueDirektaufrufPRJID As Integer,
                                     ByRef parStartmenueDirektaufrufPRJNR As String,
                                     ByRef parStartmenueDirektaufrufBKBNETID As Integer,
                                     ByRef parStartmenueDirektaufrufBKBNETBEZ As String)
        Dim sConstSTRUKTURID() As String

        ' Items are separated by Chr(158). Each item is matched by its prefix; a later item with
        ' the same prefix overwrites an earlier one, and outputs without an item keep the caller's
        ' value.
        sConstSTRUKTURID = parDirektAufrufParameter.Split(Chr(158))

        For Each sItem As String In sConstSTRUKTURID
            ' All spaces are removed from every item except one containing "BKBNETBEZ"
            ' (case-sensitive), so project numbers lose their spaces but estimate names keep them.
            If InStr(sItem, "BKBNETBEZ", CompareMethod.Binary) = 0 Then
                sItem = sItem.Replace(" ", "")
            End If
            If sItem.StartsWith("#") Then
                Dim sZahl As String = sItem.Substring("#".Length)
                Dim iZahl As Integer = 0
                ' A number that does not parse becomes 0, e.g. "#12" gives 12, "STRUKTURID: 345"
                ' gives 345 after the spaces are removed, and "#abc" gives 0.
                If Not Integer.TryParse(sZahl, iZahl) Then
                    iZahl = 0
                End If
                parStartmenueDirektaufrufKonstante = iZahl
            ElseIf sItem.StartsWith("STRUKTURID:") Then
                Dim sZahl As String = sItem.Substring("STRUKTURID:".Length)
                Dim iZahl As Integer = 0
                If Not Integer.TryParse(sZahl, iZahl) Then
                    iZahl = 0
                End If
                parStartmenueDirektaufrufSTRUKTURID = iZahl
            ElseIf sItem.StartsWith("PRJID:") Then
                Dim sZahl As String = sItem.Substring("PRJID:".Length)
                Dim iZahl As Integer = 0
                If Not Integer.TryParse(sZahl, iZahl) Then
                    iZahl = 0
                End If
                parStartmenueDirektaufrufPRJID = iZahl
            ElseIf sItem.StartsWith("PRJ:") Then
                Dim sZahl As String = sItem.Substring("PRJ:".Length)
                parStartmenueDirektaufrufPRJNR = sZahl
            ElseIf sItem.StartsWith("BKBNETID:") Then
                Dim sZahl As String = sItem.Substring("BKBNETID:".Length)
                Dim iZahl As Integer = 0
                If Not Integer.TryParse(sZahl, iZahl) Then
                    iZahl = 0
                End If
                parStartmenueDirektaufrufBKBNETID = iZahl
            ElseIf sItem.StartsWith("BKBNETBEZ:") Then
                Dim sZahl As String = sItem.Substring("BKBNETBEZ:".Length)
                parStartmenueDirektaufrufBKBNETBEZ = sZahl
            End If

        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the colour marker submenu of the grid context menu from the ribbon colour menu.
    ''' Clearing it first lets the method run again without duplicate entries.
    ''' </summary>
    Private Sub CreateSubMenusFor_popmnuFarbmerkerSetzen()
        CType(ContextMenuFlexDetail.Items("popmnuFarbmerkerSetzen"), ToolStripMenuItem).DropDownItems.Clear()


        For Each oItem As Object In CType(RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Items, System.Collections.CollectionBase)
            ' Only RibbonButton items, matched by exact type, are mirrored; the delete-all button
            ' is left out.
            If CType(oItem, Object).GetType.Equals(GetType(Global.C1.Win.C1Ribbon.RibbonButton)) Then
                Dim oBtn As Global.C1.Win.C1Ribbon.RibbonButton = CType(oItem, Global.C1.Win.C1Ribbon.RibbonButton)
                If oBtn.Name <> "RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab" Then
                    Dim oMnuItem As System.Windows.Forms.ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem

                    With oMnuItem
                        ' The menu item gets the button name prefixed with "popmnu", its text and
                        ' small image.
                        .Name = "popmnu" & oBtn.Name
                        .Text = oBtn.Text
                        .Image = oBtn.SmallImage
                        If oBtn.Name = "RibbonButtonFarbeLoeschenAnsichtSchaetzungstab" Then
                            ' The single delete button gets the delete handler; every other colour
                            ' button shares one set-colour handler.
                            AddHandler .Click, AddressOf popmnuRibbonButtonFarbeLoeschenAnsichtSchaetzungstab_Click
                        Else
                            AddHandler .Click, AddressOf popmnuRibbonButtonFarbeSetzenXXXAnsichtSchaetzungstab_Click
                        End If
                    End With

                    CType(ContextMenuFlexDetail.Items("popmnuFarbmerkerSetzen"), ToolStripMenuItem).DropDownItems.Add(oMnuItem)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Puts an estimate ID first among the free slots of the LASTFIVE list in the settings store,
    ''' keys LASTFIVE_01, LASTFIVE_02 and so on. Empty and positive entries are free and shift;
    ''' negative entries keep their slot.
    ''' </summary>
    Private Sub writeLASTFIVEtoINI(ByVal parBKBNetID As Integer)
        Dim iArr(_maxLetzteArbeiten - 1) As String
        Dim iArrCopy(_maxLetzteArbeiten - 1) As String

        Dim sBearb As String
        Dim iPos As Integer
        Dim arrFreeInd() As Integer
        Dim iFreeInd As Integer

        Dim x As Integer
        'NEU
        sBearb = parBKBNetID.ToString

        'read
        For x = 0 To iArr.Length - 1
            ' The key number is padded to two digits below 10, so slot index 0 reads LASTFIVE_01
            ' and index 9 reads LASTFIVE_10.
            iArr(x) = Bechwin_Eintrag(GlobalAppName, "LASTFIVE_" & IIf(x + 1 < 10, "0", "").ToString & (x + 1).ToString, "")
        Next

        'auf negative Werte überprüfen (Modulo anpassen??)
        For i As Integer = 0 To iArrCopy.Length - 1
            If IsNumeric(iArr(i)) Then
                ' The copy negates numeric entries, so a stored "-5" becomes "5" and the search
                ' below also finds an ID stored in negative form.
                iArrCopy(i) = (CInt(iArr(i)) * -1).ToString
            Else
                iArrCopy(i) = iArr(i)
            End If
        Next

        ' iPos is the slot holding the ID, found first as written and then in negated form; -1
        ' means it is not in the list.
        iPos = -1
        'Search Bearbeitung
        For i As Integer = 0 To iArr.Length - 1
            If iArr(i) = sBearb Then
                iPos = i
                Exit For
            End If
        Next
        'Search copy Bearbeitung
        If iPos = -1 Then
            For i As Integer = 0 To iArrCopy.Length - 1
                If iArrCopy(i) = sBearb Then
                    iPos = i
                    Exit For
                End If
            Next
        End If

        'Suchen leere oder positive Arrayeinträge
        iFreeInd = 0
        For i2 As Integer = 0 To iArr.Length - 1
            If iArr(i2) = "" Then
                iFreeInd += 1
                ReDim Preserve arrFreeInd(iFreeInd - 1)
                arrFreeInd(iFreeInd - 1) = i2
            ElseIf CInt(iArr(i2)) > 0 Then
                iFreeInd += 1
                ReDim Preserve arrFreeInd(iFreeInd - 1)
                arrFreeInd(iFreeInd - 1) = i2
            End If
        Next

        If iPos = -1 Then
            If Not arrFreeInd Is Nothing Then
                ' New ID: each free slot takes the value of the previous free slot, and the last
                ' one's value drops out. With five slots {"7","-3","9","",""} and ID 4 the free
                ' slots are 0,2,3,4 and the result is {"4","-3","7","9",""}.
                For iz As Integer = arrFreeInd.Length - 1 To 1 Step -1
                    iArr(arrFreeInd(iz)) = iArr(arrFreeInd(iz - 1))
                Next
                iArr(arrFreeInd(0)) = sBearb
            End If

        Else
            'NICHT GAR NICHT GEFUNDEN IM ARRAY,(falls negativ!)
            Dim bCopyFound As Boolean = True
            ' If iPos is a free slot after the first, the ID is moved to the front; if iPos is the
            ' first free slot it is already there, and if it holds the negative form it is not
            ' free, so nothing changes in either case.
            If Not arrFreeInd Is Nothing Then
                For iz As Integer = arrFreeInd.Length - 1 To 1 Step -1
                    If arrFreeInd(iz) = iPos Then
                        'gefunden(falls negativ!)
                        bCopyFound = False
                        Exit For
                    End If
                Next
            End If


            'Hochschieben
            If bCopyFound = False Then
                If Not arrFreeInd Is Nothing Then
                    For iz As Integer = arrFreeInd.Length - 1 To 1 Step -1
                        ' Only free slots up to iPos shift, overwriting the old copy at iPos. With
                        ' {"7","-3","9","4",""} and ID 4, iPos is 3 and the result is
                        ' {"4","-3","7","9",""}.
                        If arrFreeInd(iz) <= iPos Then
                            iArr(arrFreeInd(iz)) = iArr(arrFreeInd(iz - 1))
                        End If
                    Next
                    iArr(arrFreeInd(0)) = sBearb

                End If
            End If
        End If

        'Zurückschreiben
        For x = 0 To iArr.Length - 1
            ' Every slot is written back, including unchanged and empty ones.
            sBearb = "LASTFIVE_" & IIf(x + 1 < 10, "0", "").ToString & (x + 1).ToString
            Bechwin_Schreiben(GlobalAppName, sBearb, iArr(x))
        Next
    End Sub

    ''' <summary>
    ''' Moves the shared "new" menu items into the toolbar dropdown. A ToolStripItem has only one
    ''' owner, so adding it here removes it from mnuProjekt; umhaengenMenu_mnuProjekt moves them
    ''' back.
    ''' </summary>
    Private Sub umhaengenMenu_TSDDBNeu()
        TSDDBNeu.DropDownItems.Clear()
        TSDDBNeu.DropDownItems.Add(mnuProjektNeu)
        TSDDBNeu.DropDownItems.Add(mnuNeuKostenschaetzungNachDIN06)
        TSDDBNeu.DropDownItems.Add(mnuNeuKostenschaetzungNachDIN93)
        TSDDBNeu.DropDownItems.Add(mnuNeuKostenschaetzungNachDIN81)
        TSDDBNeu.DropDownItems.Add(mnuNeuKostenschaetzungNachLB)
        TSDDBNeu.DropDownItems.Add(mnuNeuKostenschaetzungNachELEMENTE)
        TSDDBNeu.DropDownItems.Add(mnuKostenschaetzungEigene)
        TSDDBNeu.DropDownItems.Add(mnuNeuKostenschaetzungNachAKS)
    End Sub

    ''' <summary>
    ''' Puts the new-project item back at the top and the new-estimate items, in this order, right
    ''' after the estimates separator. If the separator is missing IndexOf gives -1 and the items go
    ''' in from the top.
    ''' </summary>
    Private Sub umhaengenMenu_mnuProjekt()
        mnuProjekt.DropDownItems.Insert(0, mnuProjektNeu)
        Dim iRest As Integer = mnuProjekt.DropDownItems.IndexOf(ToolStripSeparatorKostenschaetzungenNeu) + 1

        mnuProjekt.DropDownItems.Insert(iRest, mnuNeuKostenschaetzungNachDIN06)
        mnuProjekt.DropDownItems.Insert(iRest + 1, mnuNeuKostenschaetzungNachDIN93)
        mnuProjekt.DropDownItems.Insert(iRest + 2, mnuNeuKostenschaetzungNachDIN81)
        mnuProjekt.DropDownItems.Insert(iRest + 3, mnuNeuKostenschaetzungNachLB)
        mnuProjekt.DropDownItems.Insert(iRest + 4, mnuNeuKostenschaetzungNachELEMENTE)
        mnuProjekt.DropDownItems.Insert(iRest + 5, mnuKostenschaetzungEigene)
        mnuProjekt.DropDownItems.Insert(iRest + 6, mnuNeuKostenschaetzungNachAKS)
    End Sub

#End Region

#Region "Control Events"

    Private Sub mnuProjektSpeichern_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuProjektSpeichern.Click
        Dim nret As Integer
        ' Saves without asking; the result code is not used.
        projektSpeichern(True, nret, False, False)
    End Sub

    Private Sub mnuProjektNeu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuProjektNeu.Click
        projektNeu()
    End Sub

    ''' <summary>
    ''' After each save, reloads the user's permission flags for the project number and updates them
    ''' in the permission dictionary.
    ''' </summary>
    Private Sub Axbp_Projekt1_ProjektSaved(ByVal sender As System.Object, ByVal e As Axbp_Pro.__bp_Projekt_ProjektSavedEvent) Handles Axbp_Projekt1.ProjektSaved
        '20160812, entsperre auch das Projekt
        Dim sProNr As String

        sProNr = Axbp_Projekt1.sProjNum

        Dim b1RL As Boolean = False
        Dim b2RL As Boolean = False
        Dim b3RL As Boolean = False

        Call modUserVerwLoginNET.GetBerechtigungen(lLoggedInUserId, "PR", sProNr, b1RL, b2RL, b3RL, False)
        Call modUserVerwLoginNET.SetBerechtigungenInDic("PR", sProNr, b1RL, b2RL, b3RL, Nothing)

    End Sub

    Private Sub Axbp_Projekt1_ElementRenamed(ByVal sender As System.Object, ByVal e As Axbp_Pro.__bp_Projekt_ElementRenamedEvent) Handles Axbp_Projekt1.ElementRenamed
        Dim sTyp As String, sAltKuerzel As String, sNeuKuerzel As String
        sTyp = e.sTyp
        sAltKuerzel = e.sKuerzelAlt
        sNeuKuerzel = e.sKuerzelNeu

        ' Only a change of a project number ("PR") matters: the current project takes the new
        ' number if it had the old one, and the dictionary entry is moved to the new key.
        If sTyp = "PR" AndAlso sAltKuerzel <> sNeuKuerzel Then
            If Not KoProjektAktuell Is Nothing Then
                If KoProjektAktuell.ProNr = sAltKuerzel Then
                    KoProjektAktuell.ProNr = sNeuKuerzel
                End If
            End If

            Call modUserVerwLoginNET.DoChangeBerechtigungInDic(sTyp, sAltKuerzel, sNeuKuerzel, Nothing)

        End If


    End Sub

    Private Sub Axbp_Projekt1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Axbp_Projekt1.GotFocus

    End Sub

    Private Sub Axbp_Projekt1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Axbp_Projekt1.Leave
        '20171109
        'Projekt unbedingt speichern, was ich im projektSpeichern(...) abgefangen habe
        Dim nRet As Integer
        ' Leaving the project control saves pending edits without asking.
        projektSpeichern(True, nRet, False, False)
    End Sub

    Private Sub Axbp_Projekt1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Axbp_Projekt1.LostFocus

    End Sub

    Private Sub Axbp_Projekt1_ProjektNrUpdate(ByVal sender As Object, ByVal e As EventArgs) Handles Axbp_Projekt1.ProjektNrUpdate
        Dim iProID As Long
        Dim sProjNum As String
        Dim sProjBez As String
        With Axbp_Projekt1
            iProID = .lProjID
            sProjNum = .sProjNum
            sProjBez = .sProjBez
            ' Only a project node among the root nodes, "P" plus its ID, is renamed. A new project
            ' has none yet: projektSpeichern adds it after the save.
            If tvProjekte.Nodes.ContainsKey("P" & iProID) Then tvProjekte.Nodes("P" & iProID).Text = sProjNum & sTreeTrenner & sProjBez
        End With
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        ' Stop only halts in the debugger when IsDesignNET returns True.
        If IsDesignNET() Then
            Stop
        End If
    End Sub

    ''' <summary>
    ''' Moves the selection from an estimate (grandparent) or summary node (parent) up to its
    ''' project node, then enables editing of the project number. It stops if the expected project
    ''' node is not there.
    ''' </summary>
    Private Sub mnuProjektAendern_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuProjektAendern.Click
        If tvProjekte.SelectedNode IsNot Nothing Then
            If Not bIsProjektView Then
                If bIsKostenschaetzungView Then
                    If tvProjekte.SelectedNode.Parent Is Nothing OrElse
                        tvProjekte.SelectedNode.Parent.Parent Is Nothing OrElse
                    Not tvProjekte.SelectedNode.Parent.Parent.Name.StartsWith("P") Then
                        Exit Sub
                    End If
                    tvProjekte.SelectedNode = tvProjekte.SelectedNode.Parent.Parent
                End If
                If bIsZusammenfassungView Then
                    If tvProjekte.SelectedNode.Parent Is Nothing OrElse
                    Not tvProjekte.SelectedNode.Parent.Name.StartsWith("P") Then
                        Exit Sub
                    End If
                    tvProjekte.SelectedNode = tvProjekte.SelectedNode.Parent
                End If
            End If
            With Axbp_Projekt1
                Call .bSetProNrEnabled(True)
            End With
        End If
    End Sub

    Private Sub tvProjekte_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvProjekte.BeforeExpand
        Dim bneuAufbau As Boolean
        bneuAufbau = False
        ' expandNode reports through bneuAufbau whether the node was rebuilt; in that case the
        ' expansion is cancelled.
        expandNode(e.Node, bneuAufbau, False)
        e.Cancel = bneuAufbau
    End Sub

    ''' <summary>
    ''' Rebuilds the children of the selected project node, but only when it is the current project;
    ''' a selected node is required. Estimates are grouped under one "X" node per uppercased type,
    ''' and each becomes a "K" node keyed by its ID.
    ''' </summary>
    Private Sub expandSelectedNode()
        Dim iActProID As Long

        Dim sTreeNodeTyp As String

        If tvProjekte.SelectedNode.Name.Substring(0, 1) = "P" Then
            If Not KoProjektAktuell Is Nothing Then
                iActProID = CLng(tvProjekte.SelectedNode.Name.Substring(1))

                '20120430
                If iActProID = KoProjektAktuell.ID Then
                    'wenn das Projekt expandiert wird, die Kostschätzungs-baum immer komplett neu aufbauen !
                    tvProjekte.SelectedNode.Nodes.Clear()

                    For Each oKoBkbNet As cKoBKBNet In KoProjektAktuell.KoBKBNetCol
                        Dim sKGPBildIndex As String
                        Dim sImageIndex As String

                        sTreeNodeTyp = oKoBkbNet.NachLBoderDIN.ToUpper
                        ' AKS, DIN81, DIN93 and LB get their own group icon, e.g. "tree_din81";
                        ' any other type gets "tree_custom".
                        If sTreeNodeTyp = "AKS" OrElse sTreeNodeTyp = "DIN81" OrElse sTreeNodeTyp = "DIN93" OrElse sTreeNodeTyp = "LB" Then
                            sKGPBildIndex = "tree_" & oKoBkbNet.NachLBoderDIN.ToLower
                        Else
                            sKGPBildIndex = "tree_custom"
                        End If
                        'Kostgruppe einsetzen (1. Ebene)
                        Dim tnKost As TreeNode = Nothing
                        Try
                            ' Find returns an empty array when the group is missing, so indexing
                            ' it throws and the catch creates the group; its text is the type as
                            ' written in the first estimate found.
                            tnKost = tvProjekte.SelectedNode.Nodes.Find("X" & sTreeNodeTyp, False)(0)
                        Catch ex As Exception
                            tnKost = tvProjekte.SelectedNode.Nodes.Add(key:="X" & sTreeNodeTyp,
                                                                    text:=oKoBkbNet.NachLBoderDIN,
                                                                    imageKey:=sKGPBildIndex,
                                                                    selectedImageKey:=sKGPBildIndex)
                        End Try

                        '1. Ebene (Kosten, Status, Aktivitäten)
                        Dim sAktiv As String = ""
                        If oKoBkbNet.AktiveSchaetzung Then
                            sAktiv = "a"
                        End If

                        ' The icon key comes from the sequence number 1 to 9, "treekox" otherwise,
                        ' and the phase 1 to 3 takes precedence; "a" marks the active estimate.
                        ' E.g. number 2, active, phase 0 gives "treeko2a"; with phase 2 it gives
                        ' "treekoph2a".
                        If oKoBkbNet.LfdNr > 0 And oKoBkbNet.LfdNr < 10 Then
                            sImageIndex = "treeko" & oKoBkbNet.LfdNr & sAktiv
                        Else
                            sImageIndex = "treekox" & sAktiv
                        End If
                        '20111004
                        If oKoBkbNet.Phase > 0 And oKoBkbNet.Phase <= 3 Then
                            sImageIndex = "treekoph" & oKoBkbNet.Phase & sAktiv
                        End If

                        tnKost.Nodes.Add(key:="K" & oKoBkbNet.ID,
                                         text:=oKoBkbNet.Bezeichnung,
                                         imageKey:=sImageIndex,
                                         selectedImageKey:=sImageIndex)
                    Next

                End If
            End If
        End If
    End Sub

#End Region
End Class
