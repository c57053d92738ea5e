' Starts new cost estimates, deletes the selected estimate, and inserts cost groups or service
' areas, lots, components and free entries into the open estimate. Every insert routine works only
' in the estimate view and targets KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell. Each
' one opens a dialog and calls the matching method on the estimate object. It then redraws the
' detail grid with zeileHervorhebenRueckgaengig followed by fillFlexNeu, and all but the
' free-entry routine also rebuild the tree with fillTreeViewHierarchie. insLos, insBauteil and
' insFreieEingabe call themselves after dialog button 1 so the user can insert again; button 2 or
' any other result ends that chain.
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid
Imports Qualevia.AldeTra.BPMassen
Imports BpBaudatenNET
Imports Qualevia.Allgemein.BPNET_MDIEinlesen
Imports GAEBTOOLBOXV330
Imports BPApplStart
Imports C1.Win.C1Theming
Imports Qualevia.AldeTra.BPSAPImport
Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL
Imports BPDokumente

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Kostenschätzung nach Indesvorschriften vom liefern der Kostengruppen
    Private Sub NeuKostenschaetzungNachAKS_Click(sender As Object, e As EventArgs) Handles mnuNeuKostenschaetzungNachAKS.Click
        ' The three creation handlers pass identical defaults and differ only in the template
        ' type, which is "AKS" here. The name strings are empty, the quantity and factor flags are
        ' True, and the remaining flags are False.
        Dim sTypeOfVorlage = "AKS"
        Dim sNameOfSchaetzung As String = ""
        Dim sNameOfKGVar As String = ""
        Dim bGenerateLBbezezeichnungFromKGBez As Boolean = False
        Dim bOnlyTerminePur As Boolean = False
        Dim bIsSchaetzungMenge1 As Boolean = True
        Dim bIsSchaetzungFaktoren1 As Boolean = True
        Dim bGenerateAllLBsInSchaetzung As Boolean = False
        Dim bFromAVA As Boolean = False                    'Kennzeichen um zu erkennen, ob eine neue Schätzung vom AVA-Auftrag aufgerufen wurde

        ' Arguments are positional, so their order must match the parameter list of
        ' neuKostenschaetzung.
        neuKostenschaetzung(sTypeOfVorlage, sNameOfSchaetzung, sNameOfKGVar, bGenerateLBbezezeichnungFromKGBez, bOnlyTerminePur, bIsSchaetzungMenge1, bIsSchaetzungFaktoren1, bGenerateAllLBsInSchaetzung, bFromAVA)
    End Sub

    Private Sub NeuKostenschaetzungNachLB_Click(sender As Object, e As EventArgs) Handles mnuNeuKostenschaetzungNachLB.Click
        ' Same defaults as the AKS handler, but with template type "LB".
        Dim sTypeOfVorlage = "LB"
        Dim sNameOfSchaetzung As String = ""
        Dim sNameOfKGVar As String = ""
        Dim bGenerateLBbezezeichnungFromKGBez As Boolean = False
        Dim bOnlyTerminePur As Boolean = False
        Dim bIsSchaetzungMenge1 As Boolean = True
        Dim bIsSchaetzungFaktoren1 As Boolean = True
        Dim bGenerateAllLBsInSchaetzung As Boolean = False
        Dim bFromAVA As Boolean = False                    'Kennzeichen um zu erkennen, ob eine neue Schätzung vom AVA-Auftrag aufgerufen wurde

        neuKostenschaetzung(sTypeOfVorlage, sNameOfSchaetzung, sNameOfKGVar, bGenerateLBbezezeichnungFromKGBez, bOnlyTerminePur, bIsSchaetzungMenge1, bIsSchaetzungFaktoren1, bGenerateAllLBsInSchaetzung, bFromAVA)
    End Sub
    ''' <summary>
    ''' This handler has no Handles clause, so it runs only where it is attached with AddHandler or
    ''' called directly. The template type comes from the sender's Tag, which means sender has to be
    ''' a ToolStripMenuItem or the cast throws.
    ''' </summary>
    Private Sub NeuKostenschaetzungNachEigene_Click(sender As Object, e As EventArgs)
        Dim sTypeOfVorlage As String = CStr(CType(sender, ToolStripMenuItem).Tag)
        Dim sNameOfSchaetzung As String = ""
        Dim sNameOfKGVar As String = ""
        Dim bGenerateLBbezezeichnungFromKGBez As Boolean = False
        Dim bOnlyTerminePur As Boolean = False
        Dim bIsSchaetzungMenge1 As Boolean = True
        Dim bIsSchaetzungFaktoren1 As Boolean = True
        Dim bGenerateAllLBsInSchaetzung As Boolean = False
        Dim bFromAVA As Boolean = False                    'Kennzeichen um zu erkennen, ob eine neue Schätzung vom AVA-Auftrag aufgerufen wurde

        neuKostenschaetzung(sTypeOfVorlage, sNameOfSchaetzung, sNameOfKGVar, bGenerateLBbezezeichnungFromKGBez, bOnlyTerminePur, bIsSchaetzungMenge1, bIsSchaetzungFaktoren1, bGenerateAllLBsInSchaetzung, bFromAVA)
    End Sub
    'die jeweilige aktuell markierte Schätzung löschen
    Private Sub mnuKostenschaetzungLoeschen_Click(sender As Object, e As EventArgs) Handles mnuKostenschaetzungLoeschen.Click
        ' The first character of the selected tree node's Name identifies the kind of node. Only
        ' names starting with "K" are treated as estimates; anything else shows a hint and leaves
        ' before the Try.
        If tvProjekte.SelectedNode.Name.Substring(0, 1) <> "K" Then
            MsgBox(Trt("Keine Schätzung markiert!"), vbInformation + vbSystemModal, Trt("Aktuelle Schätzung löschen"))
            Exit Sub
        End If
        ' The Finally block ends the cursor animation and reapplies the menu configuration on
        ' every outcome, including a No answer or an exception. Exceptions are shown in a message
        ' box and not rethrown.
        Try

            'hier die Sicherheitsfrage
            If tvProjekte.SelectedNode.Name.Substring(0, 1) = "K" Then

                If MsgBox(Trt("Soll tatsächlich die Kostenschätzung gelöscht werden ? '") & tvProjekte.SelectedNode.Text & Trt("'"), vbYesNo + vbQuestion + vbSystemModal, Trt("Kostenschätzung löschen")) = MsgBoxResult.Yes Then
                    ' The cursor animation starts only after a Yes answer, but EndCursorAnimation
                    ' in Finally runs even when it was never started.
                    StartCursorAnimation(False)
                    delKostenschaetzung()
                End If
            End If
        Catch ex As Exception
            MsgBox("Sub mnuKostenschaetzungLoeschen_Click: " & ex.Message, vbInformation + vbSystemModal, "Kostenschätzung")
        Finally
            EndCursorAnimation()
            doMenuConfiguration()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when insertion was attempted. It returns False outside the estimate view, for
    ''' element-based estimates, when the dialog is cancelled, or when the view-switching loop exits
    ''' early. In the no-children service-area case it returns the result of the recursive call made
    ''' on the parent row.
    ''' </summary>
    Private Function insKostengruppen() As Boolean
        insKostengruppen = False
        Dim bOK As Boolean = False
        If bIsKostenschaetzungView Then
            If KoProjektAktuell.KoBKBNetAktuell.IsSchaetzungNachELEMENTE Then
                MsgBox(Trt("In eine Schätzung nach Elementen können weder KGs noch LBs eingefügt werden"), vbInformation + vbSystemModal, Trt("KGs/LBs einfügen"))
                insKostengruppen = False
                Exit Function
            End If
            bOK = True
            ' The setting is read with a default of 0, which converts to False. When it is True
            ' the selection dialog is skipped, and bOK, an empty ID list, index 0 and KG view lead
            ' straight to insKostengruppen(ID, nDetailNode, "", 0) below.
            bImmerAlleKGsEinfuegen = CBool(Bechwin_Eintrag(GlobalAppName, "ImmerAlleKGsEinfuegen", 0))
            Dim sListOfIDs As String = ""
            Dim lErsterIndex As Long = 0
            Dim aktuKoBKBnetDetail As cKoBKBNetDetail
            ' The catalogue to insert from is named by NachLBoderDIN. It is loaded before its
            ' detail collection and tree are read.
            Dim oKoKostGrpHead As New cKoKostenGrpHead
            aktuKoBKBnetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
            oKoKostGrpHead.Name = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
            oKoKostGrpHead.Laden()
            ' The search starts at the catalogue tree's first root node. For a DINNR row it is
            ' narrowed below to that row's matching node.
            Dim nDetailNode = oKoKostGrpHead.TvDetailTree.Nodes(0)
            ' When the current row is a cost group, the catalogue entry with the same DINNummer is
            ' located. Tree node keys have the form "D" & ID, so Find with True searches all
            ' descendants for that key. If no entry or node matches, nDetailNode stays at the
            ' root.
            If aktuKoBKBnetDetail.Kennung = "DINNR" Then
                Dim sIDs As String = ""
                For Each oOb As cKoKostenGrpDetail In oKoKostGrpHead.KoKostenGrpDetailCol
                    If aktuKoBKBnetDetail.Nr = oOb.DINNummer Then
                        sIDs = "D" & oOb.ID
                        Exit For
                    End If
                Next
                If sIDs <> "" Then
                    Dim tn As TreeNode()
                    tn = Nothing
                    tn = nDetailNode.Nodes.Find(sIDs, True)
                    ' Find returns an array, which is empty when nothing matches, so only a
                    ' non-empty result replaces the start node.
                    If Not tn Is Nothing Then
                        If tn.Length > 0 Then
                            nDetailNode = tn(0)
                        End If
                    End If
                End If
            End If
            ' Tracks which list the dialog shows. True means the direct children of nDetailNode;
            ' False means the details of a chosen level, built in the loop below.
            Dim IsKGViewUsed As Boolean = True
            Dim collOfCurKGNodes As Collection
            ' The child objects are keyed "I" & ID. Collection.Add throws on a repeated key, so
            ' the IDs of sibling nodes must be unique.
            If Not bImmerAlleKGsEinfuegen Then 'nur die Kostengruppen einsetzen, die es noch nicht in KoBKBNetDetailAktuell gibt
                collOfCurKGNodes = New Collection
                For Each nn As TreeNode In nDetailNode.Nodes
                    Dim oKKGD As cKoKostenGrpDetail = nn.Tag
                    collOfCurKGNodes.Add(oKKGD, "I" & oKKGD.ID)
                Next
                ' An empty child list means the current node has no subgroups. In that case the
                ' dialog is skipped and the Else branch below handles it.
                If collOfCurKGNodes.Count > 0 Then
                    Dim oOK As New frmAuswahl
                    oOK.Text = Trt("Kostengruppenauswahl")
                    ' Delete, edit and new buttons are enabled only for the "LB" catalogue with
                    ' structure depth 1. Every other catalogue gets a read-only selection.
                    If oKoKostGrpHead.Name = "LB" Then
                        oOK.Text = Trt("Leistungsbereichsauswahl")
                        If oKoKostGrpHead.StrukTiefe = 1 Then
                            oOK.bWithDelete = True
                            oOK.bWithEdit = True
                            oOK.bWithNeu = True
                        Else
                            oOK.bWithDelete = False
                            oOK.bWithEdit = False
                            oOK.bWithNeu = False
                        End If
                    Else
                        oOK.bWithDelete = False
                        oOK.bWithEdit = False
                        oOK.bWithNeu = False
                    End If
                    oOK.CollOfSingleDBObjects = collOfCurKGNodes
                    oOK.typeOfObjects = GetType(cKoKostenGrpDetail)
                    oOK.ParentIDfuerKostengruppen = oKoKostGrpHead.ID
                    oOK.MaxStufeFuerKostengruppen = oKoKostGrpHead.StrukTiefe
                    oOK.bWithMultilineSelect = True

                    ' The dialog can close in order to switch views. It then sets
                    ' bPressedChangeViewKostengruppen, and the loop rebuilds the list and reopens
                    ' the same form instance until the user closes it another way.
                    oOK.ShowDialog()
                    While oOK.bPressedChangeViewKostengruppen
                        ' Leaving here returns False without inserting. This happens for a
                        ' catalogue with no levels, or when the KG view is closed for switching
                        ' without any selection.
                        If oOK.MaxStufeFuerKostengruppen <= 0 Then Exit Function 'Auflösung der Kostengruppen soll es nicht geben
                        If IsKGViewUsed AndAlso oOK.RetIDs = "" Then Exit Function 'es soll eine BK/KG nach der anderen eingefügt werden
                        'hier die Kostengruppen bearbeiten
                        If oOK.HatListeBearbeitet Then
                            oKoKostGrpHead.Laden()
                            nDetailNode = oKoKostGrpHead.TvDetailTree.Nodes(0)
                            collOfCurKGNodes = New Collection
                            For Each nn As TreeNode In nDetailNode.Nodes
                                Dim oKKGD As cKoKostenGrpDetail = nn.Tag
                                collOfCurKGNodes.Add(oKKGD, "I" & oKKGD.ID)
                            Next
                        End If
                        ' Each switch flips the view. A dialog opened in KG view comes back in
                        ' detail view, and the other way round.
                        IsKGViewUsed = Not IsKGViewUsed
                        Dim collOfCurKGNodesDetail As Collection = Nothing
                        If IsKGViewUsed Then
                            collOfCurKGNodesDetail = collOfCurKGNodes
                        Else
                            Dim collOfCurKGNodesTemp As Collection = Nothing
                            '1. KGs holen
                            Dim sListOfKGs = oOK.RetIDs
                            lErsterIndex = 0
                            If Not Long.TryParse(oOK.TSTextBoxHierarchie.Text, lErsterIndex) Then lErsterIndex = 0
                            collOfCurKGNodesTemp = oKoKostGrpHead.GetCollOfDetailsOfStufe(lErsterIndex, sListOfKGs)
                            collOfCurKGNodesDetail = New Collection
                            For Each oOb As cKoKostenGrpDetail In collOfCurKGNodesTemp
                                collOfCurKGNodesDetail.Add(oOb, "I" & oOb.ID)
                            Next
                        End If

                        ' The same form instance is reused, so its title, buttons and inputs are
                        ' set again before each reopening.
                        oOK.Text = Trt("Kostengruppenauswahl")
                        If oKoKostGrpHead.Name = "LB" Then
                            oOK.Text = Trt("Leistungsbereichsauswahl")
                            If oKoKostGrpHead.StrukTiefe = 1 Then
                                oOK.bWithDelete = True
                                oOK.bWithEdit = True
                                oOK.bWithNeu = True
                            Else
                                oOK.bWithDelete = False
                                oOK.bWithEdit = False
                                oOK.bWithNeu = False
                            End If
                        Else
                            oOK.bWithDelete = False
                            oOK.bWithEdit = False
                            oOK.bWithNeu = False
                        End If
                        oOK.CollOfSingleDBObjects = collOfCurKGNodesDetail
                        oOK.typeOfObjects = GetType(cKoKostenGrpDetail)
                        oOK.ParentIDfuerKostengruppen = oKoKostGrpHead.ID
                        oOK.MaxStufeFuerKostengruppen = oKoKostGrpHead.StrukTiefe
                        oOK.bWithMultilineSelect = True
                        oOK.IsKostengruppenViewStandard = IsKGViewUsed

                        oOK.ShowDialog()
                    End While
                    'hier die Kostengruppen bearbeiten
                    If oOK.HatListeBearbeitet Then
                        oKoKostGrpHead.Laden()
                        nDetailNode = oKoKostGrpHead.TvDetailTree.Nodes(0)
                    End If
                    ' With the "all" option checked, sListOfIDs stays empty. The level is taken
                    ' from the hierarchy box either way, with invalid text read as 0.
                    bOK = oOK.bOk
                    If bOK Then
                        If Not oOK.TSButtonAlle.Checked Then
                            sListOfIDs = oOK.RetIDs
                        End If
                        If Not Long.TryParse(oOK.TSTextBoxHierarchie.Text, lErsterIndex) Then lErsterIndex = 0
                    End If
                Else
                    ' A service area with no subentries in a depth-1 LB catalogue is redirected to
                    ' its parent. The parent's grid row is found by key "D" & ID and selected, and
                    ' the method calls itself, returning that call's result. If no parent or row
                    ' is found, nothing happens and False is returned.
                    If aktuKoBKBnetDetail.Kennung = "DINNR" AndAlso
                        oKoKostGrpHead.StrukTiefe = 1 AndAlso
                        oKoKostGrpHead.Name = "LB" Then
                        'es närer die Unterlb. also darauf kopieren 
                        Dim parentKoBKBNetDetail As cKoBKBNetDetail = aktuKoBKBnetDetail.KoBKBNetParent.GetParent(aktuKoBKBnetDetail)
                        If Not parentKoBKBNetDetail Is Nothing Then
                            With C1FlexGridClassicDetail
                                Dim sSuchKey As String = "D" & parentKoBKBNetDetail.ID.ToString
                                Dim lZeile As Integer = .FindRow(sSuchKey)
                                If lZeile > 0 Then
                                    .Row = lZeile
                                    Return insKostengruppen()
                                End If
                            End With
                        End If
                    Else
                        ' Any other childless case only informs the user, and the function returns
                        ' False.
                        MsgBox(Trt("Es existieren keine Unterkostengruppen/UnterLBs für Kostengruppe/LB") & ": " & aktuKoBKBnetDetail.Nr & sTreeTrenner & aktuKoBKBnetDetail.Bezeichnung,
                           vbInformation + vbSystemModal, KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN)
                    End If
                End If
            End If
            If bOK = True Then
                insKostengruppen = True
                StartCursorAnimation(False)
                Try
                    'stopuhr starten
                    If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                        StartStopWatch1()
                        ' The whole-node path handles the KG view, or no IDs with a level above 0.
                        ' Example: KG view with "12,15" passes the node, "12,15" and the level in
                        ' one call. Detail view with no IDs and level 2 also takes this path.
                        ' Detail view with "7,9" inserts each ID separately below. Detail view
                        ' with no IDs and level 0 inserts nothing, but the grid is still
                        ' refreshed.
                        If IsKGViewUsed Or (sListOfIDs = "" And lErsterIndex > 0) Then
                            KoProjektAktuell.KoBKBNetAktuell.insKostengruppen(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID, nDetailNode, sListOfIDs, lErsterIndex)
                        Else
                            If sListOfIDs <> "" Then
                                Dim aktKoBKBNetDet = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                                'Sicherstellen, dass das obere Objekt KG/LB oder Baukteil ist: z.B. 1.Element dürfte nicht neben einer Pos stehen
                                While aktKoBKBNetDet.Kennung = "DINNR" Or aktKoBKBNetDet.Kennung = "FRENR"
                                    aktKoBKBNetDet = KoProjektAktuell.KoBKBNetAktuell.GetParent(aktKoBKBNetDet)
                                End While
                                ' The IDs are split on commas, and entries that are not integers
                                ' are skipped. Each remaining ID is looked up in the catalogue by
                                ' key "D" & ID and inserted by its DINNummer. Example: "7,x,9"
                                ' inserts entries 7 and 9.
                                Dim listOfKG As String() = sListOfIDs.Split(",")
                                For Each strID As String In listOfKG
                                    Dim lID As Integer = 0
                                    If Integer.TryParse(strID, lID) Then
                                        Dim oKoKostenGrpDetail As cKoKostenGrpDetail = oKoKostGrpHead.KoKostenGrpDetailCol("D" & lID.ToString)
                                        KoProjektAktuell.KoBKBNetAktuell.insKostengruppeByNr(oKoKostGrpHead, aktKoBKBNetDet.ID, oKoKostenGrpDetail.DINNummer)
                                    End If
                                Next

                            End If
                        End If
                        Dim nl As TreeNode = Nothing
                        ' The tree node cache uses the same "D" & ID key as the grid rows. The
                        ' node for the current detail is passed to fillFlexNeu.
                        nl = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID)
                        'Rückgängig zurückstauen
                        zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail,
                                                     C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                        ' The grid is redrawn without the True flag that the lot and component
                        ' inserts pass. The NR column is then resized and the hierarchy tree
                        ' rebuilt.
                        fillFlexNeu(nl, KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell, False)
                        FlexNetSpaltenOptimierenAuchVergroessern(C1FlexGridClassicDetail, C1FlexGridClassicDetail.ColIndex("NR"), 0)
                        fillTreeViewHierarchie()
                    End If
                Catch ex As Exception
                    MsgBox("Sub insKostengruppen: " & ex.Message, vbInformation + vbSystemModal, GlobalAppName)
                Finally
                    EndCursorAnimation()
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Inserts a lot below the current detail. If the estimate already has lots and a component row
    ''' is current, the user chooses whether the new lot goes in front of that component. Yes
    ''' collects that component and all following neighbours for moving, No inserts without moving,
    ''' and Cancel aborts.
    ''' </summary>
    Private Sub insLos()
        If bIsKostenschaetzungView Then
            'müssen Bauteile mit Nachbarn verschoben werden?
            Dim ListOfVerschiebeNachbarDetail As New Collection
            If Not KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing AndAlso KoProjektAktuell.KoBKBNetAktuell.HasLos Then
                If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.Kennung = "BAUNR" Then
                    Dim iActWassollWerBtn As MsgBoxResult = MsgBoxResult.Yes
                    iActWassollWerBtn = MsgBox(Trt("Wollen Sie zwischen den Bauteilen (vor Bauteilnr. '") & KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.Nr & Trt("') das neue Los einfügen?"), vbQuestion + vbYesNoCancel + vbSystemModal, Trt("Los einfügen"))
                    If iActWassollWerBtn = MsgBoxResult.Cancel Then Exit Sub
                    If iActWassollWerBtn = MsgBoxResult.Yes Then
                        Dim oKoBKBNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                        Dim nextBauteil As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                        ' The collection starts with the current component and follows
                        ' GetNachbarNext until it returns Nothing. Keys are "D" & ID, so a
                        ' neighbour that appeared twice would make Add throw.
                        Do
                            ListOfVerschiebeNachbarDetail.Add(nextBauteil, "D" & nextBauteil.ID)
                            nextBauteil = oKoBKBNet.GetNachbarNext(nextBauteil)
                        Loop While Not nextBauteil Is Nothing
                    End If
                End If
            End If
            ' The grid moves to its first row before the dialog. The neighbour list was already
            ' captured from the component that was current before this.
            C1FlexGridClassicDetail.Row = 1
            If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                Dim neuLosBauteil As New frmNeuLosBauteil("LOSNR")
                neuLosBauteil.ShowDialog()
                Select Case neuLosBauteil.WhatBtnPressed
                    ' Button 1 inserts, refreshes and asks again through recursion. Each recursive
                    ' call builds a new, empty neighbour list unless the current row is again a
                    ' component.
                    Case 1 'einfügen
                        KoProjektAktuell.KoBKBNetAktuell.insLos(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID, neuLosBauteil.Nr, neuLosBauteil.Bez)
                        Dim actKoBKBNetDetail As cKoBKBNetDetail
                        Dim nl As TreeNode
                        actKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                        nl = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & actKoBKBNetDetail.ID)
                        'Rückgängig zurückstauen
                        zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)

                        fillFlexNeu(nl, actKoBKBNetDetail, True)
                        fillTreeViewHierarchie()
                        insLos() 'wieder die nachfrage, ob noch ein Los eingefügt werden soll
                    ' Button 2 uses the returned lot and moves every collected neighbour under it
                    ' with VerschiebeEintrag. If the user answered No or no lots existed, the list
                    ' is empty and nothing moves. The grid is then redrawn around the new lot, and
                    ' no further prompt follows.
                    Case 2 'einfügen mit Verscheben der möglichen Nachbarn
                        Dim neuLosBauteilDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.insLos(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID, neuLosBauteil.Nr, neuLosBauteil.Bez)
                        For Each oVNachbar As cKoBKBNetDetail In ListOfVerschiebeNachbarDetail
                            KoProjektAktuell.KoBKBNetAktuell.VerschiebeEintrag(oVNachbar, neuLosBauteilDetail, 0, 0)
                        Next
                        Dim actKoBKBNetDetail As cKoBKBNetDetail
                        Dim nl As TreeNode
                        actKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                        nl = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & actKoBKBNetDetail.ID)
                        'Rückgängig zurückstauen
                        zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)

                        fillFlexNeu(nl, neuLosBauteilDetail, True)
                        fillTreeViewHierarchie()
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' With parWithHinweis True and lots present, the current row has to be a lot, otherwise the
    ''' method stops with a hint. Without lots, the grid moves to its first row instead. The flag is
    ''' passed on to each repeated call.
    ''' </summary>
    Private Sub insBauteil(ByVal parWithHinweis As Boolean)
        If bIsKostenschaetzungView Then
            If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                If parWithHinweis Then
                    If KoProjektAktuell.KoBKBNetAktuell.HasLos Then
                        If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.Kennung <> "LOSNR" Then
                            MsgBox(Trt("Positionieren Sie sich zunächst auf die Loszeile unter der das Bauteil eingefügt werden soll"),
                               vbInformation + vbSystemModal, Trt("Bauteil einfügen"))
                            Exit Sub
                        End If
                    Else
                        C1FlexGridClassicDetail.Row = 1
                    End If
                End If
                Dim neuKGBauteil As New frmNeuLosBauteil("BAUNR")
                neuKGBauteil.ShowDialog()
                ' Button 1 refreshes around the current detail and asks again through recursion.
                ' Button 2 refreshes around the returned new component and stops. Any other result
                ' does nothing.
                Select Case neuKGBauteil.WhatBtnPressed
                    Case 1 'einfügen
                        KoProjektAktuell.KoBKBNetAktuell.insBauteil(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID, 0, 0, neuKGBauteil.Nr, neuKGBauteil.Bez)
                        Dim actKoBKBNetDetail As cKoBKBNetDetail
                        Dim nl As TreeNode
                        actKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                        nl = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & actKoBKBNetDetail.ID)
                        'Rückgängig zurückstauen
                        zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)

                        fillFlexNeu(nl, actKoBKBNetDetail, True)
                        fillTreeViewHierarchie()
                        insBauteil(parWithHinweis) 'wieder die nachfrage, ob noch ein Bauteil eingefügt werden soll
                    Case 2
                        Dim neuKGBauteilDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.insBauteil(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID, 0, 0, neuKGBauteil.Nr, neuKGBauteil.Bez)
                        Dim actKoBKBNetDetail As cKoBKBNetDetail
                        Dim nl As TreeNode
                        actKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                        nl = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & actKoBKBNetDetail.ID)
                        'Rückgängig zurückstauen
                        zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)

                        fillFlexNeu(nl, neuKGBauteilDetail, True)
                        fillTreeViewHierarchie()

                End Select

            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts a free entry under the current detail, but only where the structure allows it.
    ''' bPrimStop is True when insertion is allowed, and False leads to the message at the end.
    ''' </summary>
    Private Sub insFreieEingabe(ByVal parWithHinweis As Boolean)
        If bIsKostenschaetzungView Then
            If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                Dim bPrimStop As Boolean = False
                Dim KoBKBNetD As cKoBKBNetDetail
                With KoProjektAktuell.KoBKBNetAktuell
                    KoBKBNetD = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                    ' A leaf detail accepts a free entry unless it is itself a FRENR of type
                    ' POSITION. Example: a leaf BAUNR is allowed, while a leaf FRENR/POSITION is
                    ' refused.
                    If Not .bHasChildren(KoBKBNetD) Then
                        If Not (KoBKBNetD.Kennung = "FRENR" And KoBKBNetD.FRENRTyp = "POSITION") Then
                            bPrimStop = True
                        End If

                    ' A detail with children accepts one only if it already has a DINNR or FRENR
                    ' child. Or evaluates both checks, and a parent with only other kinds of
                    ' children is refused.
                    ElseIf .bHasChildrenOfKennung(KoBKBNetD, "DINNR") Or
                           .bHasChildrenOfKennung(KoBKBNetD, "FRENR") Then
                        bPrimStop = True
                    End If
                End With
                If bPrimStop Then
                    Dim neuBauteil As New frmNeuLosBauteil("FRENR")
                    neuBauteil.ShowDialog()

                    ' Button 1 refreshes and asks again, and button 2 refreshes around the
                    ' returned entry and stops. Unlike the other routines, neither case rebuilds
                    ' the hierarchy tree.
                    Select Case neuBauteil.WhatBtnPressed
                        Case 1 'einfügen
                            KoProjektAktuell.KoBKBNetAktuell.insFreierEintrag(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID, neuBauteil.Nr, neuBauteil.Bez)
                            Dim actKoBKBNetDetail As cKoBKBNetDetail
                            Dim nl As TreeNode
                            actKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                            nl = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & actKoBKBNetDetail.ID)
                            'Rückgängig zurückstauen
                            zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                            fillFlexNeu(nl, actKoBKBNetDetail, False)
                            insFreieEingabe(parWithHinweis) 'wieder die nachfrage, ob noch ein freier Eintrag eingefügt werden soll
                        Case 2 'einfügen
                            Dim neuFreierEintrag As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.insFreierEintrag(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.ID, neuBauteil.Nr, neuBauteil.Bez)
                            Dim actKoBKBNetDetail As cKoBKBNetDetail
                            Dim nl As TreeNode
                            actKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                            nl = KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache("D" & actKoBKBNetDetail.ID)
                            'Rückgängig zurückstauen
                            zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
                            fillFlexNeu(nl, neuFreierEintrag, False)
                    End Select

                Else
                    ' Shown for a refused position, meaning a leaf FRENR/POSITION or a parent
                    ' without DINNR or FRENR children.
                    MsgBox(Trt("Hier kann kein 'Freier Eintrag' erstellt werden!"),
                       vbInformation + vbSystemModal, "'" & Trt("Freier Eintrag") & "'" & Trt(" einfügen"))

                End If
            End If
        End If
    End Sub

End Class
