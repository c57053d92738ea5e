' Restructures the cost-planning tree of a cKoBKBNet: it renumbers the running numbers (LfdNr) of
' a node's direct children, creates DINNR entries recursively from a tree of cost group nodes, and
' copies or moves a branch under another target detail. copyAst and moveAst check the same
' preconditions first. Source and target must both be set and must not be the same detail of the
' same net. The target must not lie inside the source's subtree, which is checked through each
' net's TvDetailTreeNodeCache under the key "D" & ID. Number conflicts in the target are resolved
' through dialogs or overwrite prompts, with bNoNewCalc raised around each delete. Both methods
' end by calling NewCalc on GPBudget and GPSchaetz. moveAst first saves the source and rebuilds
' the tree with fillTreeByColl, then shifts budget from the old parent to the target.
Imports Microsoft.VisualBasic.ApplicationServices
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports BPCoreLib
Imports C1.Win.C1FlexGrid
Imports Qualevia.AldeTra.BPMassen
Imports Qualevia.AldeTra.BPStrukturIdReturn


Partial Public Class cKoBKBNet
    Inherits cBaseBKBNet


#Region "Tree"

    'Variable, die am KoBKBNet den jeweiligen KoBKBNetDetail-TreeNode merkt.
    'Wird hier verwendet um Suche im Treeview zu vereinfachen
    'Siehe auch bei cAldeTraServerBaseBKB.TvTreeNodeCache

    Public Sub NeuLfdNrDurchzaehlen(ByVal locParentBKBNetDetail As cKoBKBNetDetail, ByVal parOnlyIfOneLfdNrIsZero As Boolean)

        ' Sets the LfdNr of the direct children of locParentBKBNetDetail to 1, 2, 3, … in the
        ' order of the fetched collection and saves each child. For example, children holding 1.5,
        ' 0 and 3 become 1, 2 and 3. When parOnlyIfOneLfdNrIsZero is True, the renumbering runs
        ' only if at least one child has LfdNr 0; otherwise it always runs.
        Dim locReihenfolge As Integer = 0

        ' The collection is fetched once and used both for the zero check and for the renumbering,
        ' so both passes see the same children in the same order.
        Dim locColChild As Collection = getAllDirectChildsBKBNetDetailPositionenUeberschriftELEEingebundenByTree(locParentBKBNetDetail)

        If parOnlyIfOneLfdNrIsZero Then
            'Checken ob eine LfdNr auf 0 steht
            For Each lKoBKBNetDetail As cKoBKBNetDetail In locColChild
                ' One zero is enough, and the GoTo skips the Exit Sub below. With an empty
                ' collection, or no zero at all, the method returns without saving anything.
                If lKoBKBNetDetail.LfdNr = 0 Then
                    '1. Mal auf Eintrag stoßen reicht
                    GoTo JumpToLfdNrZaehlen
                End If
            Next
            'Keine LfdNr auf 0 - nichts durchzuzählen
            Exit Sub
        End If

' Reached directly when parOnlyIfOneLfdNrIsZero is False; the counter starts at 0, so the first
' child gets 1.
JumpToLfdNrZaehlen:
        'LfdNr neu durchzählen
        For Each lKoBKBNetDetail As cKoBKBNetDetail In locColChild
            locReihenfolge += 1
            lKoBKBNetDetail.LfdNr = locReihenfolge
            ' Every child is saved, including those whose LfdNr did not change, so each call costs
            ' one save per child.
            lKoBKBNetDetail.Speichern()
        Next

    End Sub

#End Region

#Region "Kostengruppen einfügen und austauschen"

    ''' <summary>
    ''' Walks the TreeNode hierarchy under parNodeParent, whose Tags hold cKoKostenGrpDetail
    ''' objects. For each accepted node it adds one DINNR detail under parParentBKBNetDetailID and
    ''' recurses into that node with the new detail's ID and parAktStufe + 1. parBisStufeToTake
    ''' limits the depth, and a value of 0 or less means no limit. parIDStrFirstHierarchieToTake
    ''' filters only the first level, as a comma-separated list of IDs; an empty string takes every
    ''' first-level node.
    ''' </summary>
    Private Sub insKostengruppenRekursiv(ByVal parNodeParent As TreeNode, ByVal parParentBKBNetDetailID As Integer, ByVal parIDStrFirstHierarchieToTake As String, ByVal parBisStufeToTake As Long, ByVal parAktStufe As Long)


        'Schutz gegen Endlossschleife
        If parBisStufeToTake > 0 Then
            ' Example: with parBisStufeToTake 2, levels 1 and 2 are inserted, and a call with
            ' parAktStufe 3 returns before creating anything.
            If parAktStufe > parBisStufeToTake Then
                'Fertig - zu tief! soll nicht mehr ins DB Eintragen
                Exit Sub
            End If
        End If

        ' The filter is wrapped in commas so that Contains matches whole IDs only: "12,15" becomes
        ' ",12,15,", and ID 1 is tested as ",1,", which does not match ",12,".
        Dim locIDstrLevel1 As String = ""
        If parAktStufe = 1 Then
            'Prüfen Filter
            If parIDStrFirstHierarchieToTake <> "" Then
                locIDstrLevel1 = parIDStrFirstHierarchieToTake
                If locIDstrLevel1.StartsWith(",") = False Then
                    locIDstrLevel1 = "," & locIDstrLevel1
                End If
                If locIDstrLevel1.EndsWith(",") = False Then
                    locIDstrLevel1 = locIDstrLevel1 & ","
                End If
            End If
        End If

        For Each locTreeNodeChild As TreeNode In parNodeParent.Nodes
            ' Lets the UI process pending messages during a possibly long recursive insert.
            Application.DoEvents()
            ' Every child node's Tag must be a cKoKostenGrpDetail; CType throws for any other
            ' type.
            Dim locKoKostenGrpDetail As cKoKostenGrpDetail = CType(locTreeNodeChild.Tag, cKoKostenGrpDetail)
            Dim locUebertragen As Boolean = True
            If parAktStufe = 1 Then
                If locIDstrLevel1 <> "" Then
                    ' Because the recursive call sits inside If locUebertragen, a filtered-out
                    ' first-level node skips its whole subtree as well.
                    If locIDstrLevel1.Contains("," & locKoKostenGrpDetail.ID & ",") = False Then
                        'Diese Gruppe nicht - weiter
                        locUebertragen = False
                    End If
                End If
            End If

            If locUebertragen Then
                Dim locKoBKBNetDetail As New cKoBKBNetDetail
                locKoBKBNetDetail.FullDatabaseName = Me.DBNameOfDetail
                locKoBKBNetDetail.KoID = Me.ID
                locKoBKBNetDetail.KoBKBNetParent = Me
                locKoBKBNetDetail.Kennung = "DINNR"
                locKoBKBNetDetail.ParentID = parParentBKBNetDetailID
                locKoBKBNetDetail.Nr = locKoKostenGrpDetail.DINNummer
                locKoBKBNetDetail.Bezeichnung = locKoKostenGrpDetail.Bezeichnung
                ' The VAT rate comes from the cost group when PosNeuFlag is set; otherwise
                ' PosNeuMwSt is used for every inserted entry.
                If PosNeuFlag Then
                    locKoBKBNetDetail.MWSt = locKoKostenGrpDetail.MWSt
                Else
                    locKoBKBNetDetail.MWSt = PosNeuMwSt
                End If
                locKoBKBNetDetail.EPFaktor = 1
                ' The recursive call below reads locKoBKBNetDetail.ID after AddBKBNetDetail, so
                ' the children are attached under the ID the entry holds once it has been added.
                AddBKBNetDetail(locKoBKBNetDetail)
                ' The filter string is passed down unchanged but is only evaluated when
                ' parAktStufe is 1.
                insKostengruppenRekursiv(locTreeNodeChild, locKoBKBNetDetail.ID, parIDStrFirstHierarchieToTake, parBisStufeToTake, parAktStufe + 1)
            End If
        Next

    End Sub

#End Region

#Region "Struktur/Aufmaß kopieren, verschieben"


    ''' <summary>
    ''' Copies the branch rooted at parKoBKBNetDetailQuelle under parKoBKBNetDetailZiel and returns
    ''' the new top detail produced by copyAstRekursiv. It returns Nothing when a precondition fails
    ''' or the user cancels a dialog. The predecessor and successor IDs, parNurStruktur and
    ''' parMitAufmass are passed through to copyAstRekursiv.
    ''' </summary>
    Public Function copyAst(ByVal parKoBKBNetDetailQuelle As cKoBKBNetDetail, ByVal parKoBKBNetDetailZiel As cKoBKBNetDetail, ByVal parPrecessorBKBNetDetailID As Integer, ByVal parSuccessorBKBNetDetailID As Integer, ByVal parNurStruktur As Boolean, ByVal parMitAufmass As Boolean) As cKoBKBNetDetail

        ' Set first so that every early Exit Function below returns Nothing.
        copyAst = Nothing

        If parKoBKBNetDetailQuelle Is Nothing Then
            Exit Function
        End If

        If parKoBKBNetDetailZiel Is Nothing Then
            Exit Function
        End If

        ' Rejects copying a detail onto itself. And evaluates both sides, so both details need a
        ' KoBKBNetParent.
        If parKoBKBNetDetailQuelle.KoBKBNetParent.ID = parKoBKBNetDetailZiel.KoBKBNetParent.ID And parKoBKBNetDetailQuelle.ID = parKoBKBNetDetailZiel.ID Then
            'Unzulässig
            Exit Function
        End If

        Dim locIDStr_Quelle As String = "D" & parKoBKBNetDetailQuelle.ID
        ' Each node is looked up in the cache of its own net, so source and target may belong to
        ' different nets.
        Dim locTvNode_Quelle As TreeNode = parKoBKBNetDetailQuelle.KoBKBNetParent.TvDetailTreeNodeCache(locIDStr_Quelle)

        Dim locIDStr_Ziel As String = "D" & parKoBKBNetDetailZiel.ID
        Dim locTvNode_Ziel As TreeNode = parKoBKBNetDetailZiel.KoBKBNetParent.TvDetailTreeNodeCache(locIDStr_Ziel)

        Dim locTvNodeColOfZiel() As TreeNode = Nothing

        ' Find with searchAllChildren True searches every descendant of the source node for the
        ' target's key. A hit means the target lies inside the branch being copied, which would
        ' copy the branch into itself.
        locTvNodeColOfZiel = locTvNode_Quelle.Nodes.Find(locIDStr_Ziel, True)
        If locTvNodeColOfZiel IsNot Nothing Then
            If locTvNodeColOfZiel.Length > 0 Then
                'Unzulässig
                Exit Function
            End If
        End If

        Dim locBKBNetDetailNeu As cKoBKBNetDetail
        Dim locNewOberPosNr As String = ""
        Dim locNewOberPosBez As String = ""

        ' If the source's number already exists under the target for its Kennung, a dialog asks
        ' for a replacement number and designation.
        If Me.IsLOSbzwBTNrSchonVorhanden(parKoBKBNetDetailQuelle.Kennung, parKoBKBNetDetailQuelle.Nr, parKoBKBNetDetailZiel) Then
            'Nummer schon vorhanden

            Dim locNeuLosBauteil As New frmNeuLosBauteil(parKoBKBNetDetailQuelle.Kennung _
                                                         , "" _
                                                         , parKoBKBNetDetailQuelle.ID _
                                                         , parKoBKBNetDetailQuelle.Nr _
                                                         , parKoBKBNetDetailQuelle.Bezeichnung _
                                                         , Nothing _
                                                         , "")
            ' A running cursor animation is stopped while the modal dialog is shown, and it is
            ' restarted afterwards only if it was running before.
            Dim bTimerIsEnabled As Boolean = False
            If frmStart.timerCursorAnimation.Enabled Then
                bTimerIsEnabled = True
                frmStart.EndCursorAnimation()
            End If
            locNeuLosBauteil.ShowDialog()
            If bTimerIsEnabled Then
                bTimerIsEnabled = False
                frmStart.StartCursorAnimation(False)
            End If
            ' Only button result 2 continues; any other result cancels the copy. The new number is
            ' checked again, and a second clash aborts with a message.
            If locNeuLosBauteil.WhatBtnPressed = 2 Then
                'Zentrale Pos-Nr soll überspreicht werden
                'Prüfen es nicht wieder im Ziel vorhanden ist - dann meckern
                If Me.IsLOSbzwBTNrSchonVorhanden(parKoBKBNetDetailQuelle.Kennung, locNeuLosBauteil.Nr, parKoBKBNetDetailZiel) Then
                    MsgBox(Trt("Nummer schon vorhanden.") & " " & Trt("Verschieben nicht möglich."), MsgBoxStyle.Information, Trt("Verschiebeaktion"))
                    Exit Function
                End If
                ' These values go to copyAstRekursiv as its first two arguments. They stay empty
                ' when there was no number conflict.
                locNewOberPosNr = locNeuLosBauteil.Nr
                locNewOberPosBez = locNeuLosBauteil.Bez
            Else
                'Abbruch - Fertig
                Exit Function
            End If
        End If

        ' Duplicate check for a cost group: a clone of the source is given ID 0, the target's
        ' database and the target as parent, then loaded. An ID above 0 after Laden is taken to
        ' mean the target already holds this group.
        If parKoBKBNetDetailQuelle.Kennung = "DINNR" Then
            'Kopieren Kostengruppe aus der KoBKB_DINNr-Tabelle
            'Prüfen es nicht wieder im Ziel vorhanden ist - dann meckern
            Dim locBaseBKBNetDetailCopyAndDBCheck As cBaseBKBNetDetail = parKoBKBNetDetailQuelle.Clone
            locBaseBKBNetDetailCopyAndDBCheck.FullDatabaseName = parKoBKBNetDetailZiel.FullDatabaseName
            locBaseBKBNetDetailCopyAndDBCheck.ID = 0
            locBaseBKBNetDetailCopyAndDBCheck.ParentID = parKoBKBNetDetailZiel.ID

            locBaseBKBNetDetailCopyAndDBCheck.Laden()
            If locBaseBKBNetDetailCopyAndDBCheck.ID > 0 Then
                'Schon vorhanden
                Dim locQuestion As MsgBoxResult = MsgBox(Trt("Kostengruppe") & " '" & parKoBKBNetDetailQuelle.Nr & "' " & Trt("im Ziel schon vorhanden.") & Trt("Soll überschrieben werden?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Trt("Kopieren"))
                If locQuestion = MsgBoxResult.Yes Then
                    'Prüfen ob Budget/Schätzwerte enthalten sind.
                    If parKoBKBNetDetailQuelle.GPBudget = 0 And parKoBKBNetDetailQuelle.GPSchaetz = 0 Then
                        Dim locQuestion2 As MsgBoxResult = MsgBox(Trt("Kostengruppe") & " '" & parKoBKBNetDetailQuelle.Nr & "' " & Trt("hat weder Budget noch Schätzwert.") & Trt("Trotzdem überschrieben ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Trt("Kopieren"))
                        If Not locQuestion2 = MsgBoxResult.Yes Then
                            Exit Function
                        End If
                    End If
                    'Neu sein - Hebt Calc-Operationen auf. Verhindert dass die einzelnen Restore-Operationen immer einen kompletten Neu-Calc der Kostengruppen anstossen. 
                    bNoNewCalc = True
                    'Löschen
                    delKostengruppen(locBaseBKBNetDetailCopyAndDBCheck.ID)
                    'bleibt da durch übergeordnete Funktion alles erledigt wird - also Kostenkriese, Kostenkreis-Single etc.
                    bNoNewCalc = False
                Else
                    'NEIN - Also fertig
                    Exit Function
                End If
            End If
        End If

        ' Same check-and-overwrite sequence as for DINNR, but for free cost group entries, which
        ' are removed with delFreierEintrag.
        If parKoBKBNetDetailQuelle.DetailIsFREIEKGorLB Then
            'Kopieren freier Eintrag aus der KoBKB_FreieKG-Tabelle
            'Prüfen es nicht wieder im Ziel vorhanden ist - dann meckern
            Dim locBaseBKBNetDetailCopyAndDBCheck As cBaseBKBNetDetail = parKoBKBNetDetailQuelle.Clone
            locBaseBKBNetDetailCopyAndDBCheck.FullDatabaseName = parKoBKBNetDetailZiel.FullDatabaseName
            locBaseBKBNetDetailCopyAndDBCheck.ID = 0
            locBaseBKBNetDetailCopyAndDBCheck.ParentID = parKoBKBNetDetailZiel.ID

            locBaseBKBNetDetailCopyAndDBCheck.Laden()
            If locBaseBKBNetDetailCopyAndDBCheck.ID > 0 Then
                'Schon vorhanden
                Dim locQuestion As MsgBoxResult = MsgBox(Trt("Freie Kostengruppe") & " '" & parKoBKBNetDetailQuelle.Nr & "' " & Trt("im Ziel schon vorhanden.") & Trt("Soll überschrieben werden?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Trt("Kopieren"))
                If locQuestion = MsgBoxResult.Yes Then
                    'Prüfen ob Budget/Schätzwerte enthalten sind.
                    If parKoBKBNetDetailQuelle.GPBudget = 0 And parKoBKBNetDetailQuelle.GPSchaetz = 0 Then
                        Dim locQuestion2 As MsgBoxResult = MsgBox(Trt("Freie Kostengruppe") & " '" & parKoBKBNetDetailQuelle.Nr & "' " & Trt("hat weder Budget noch Schätzwert.") & Trt("Trotzdem überschrieben ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Trt("Kopieren"))
                        If Not locQuestion2 = MsgBoxResult.Yes Then
                            Exit Function
                        End If
                    End If
                    'Neu sein - Hebt Calc-Operationen auf. Verhindert dass die einzelnen Restore-Operationen immer einen kompletten Neu-Calc der Kostengruppen anstossen. 
                    bNoNewCalc = True
                    'Löschen
                    delFreierEintrag(locBaseBKBNetDetailCopyAndDBCheck.ID)
                    'bleibt da durch übergeordnete Funktion alles erledigt wird - also Kostenkriese, Kostenkreis-Single etc.
                    bNoNewCalc = False
                Else
                    'NEIN - Also fertig
                    Exit Function
                End If
            End If
        End If

        Dim bBeimLetztenChildNewCalcAll As Boolean = False

        ' copyAstRekursiv performs the actual copy from the source tree node to the target tree
        ' node, using any replacement number and designation chosen in the dialog.
        locBKBNetDetailNeu = copyAstRekursiv(locNewOberPosNr,
                                             locNewOberPosBez,
                                             locTvNode_Quelle,
                                             locTvNode_Ziel,
                                             parPrecessorBKBNetDetailID,
                                             parSuccessorBKBNetDetailID,
                                             parNurStruktur,
                                             False,
                                             bBeimLetztenChildNewCalcAll,
                                             parMitAufmass)

        ' For an element included in a net whose BruttoFlag differs from the source net's, the
        ' element unit price of the copy is recalculated in the target net.
        If locBKBNetDetailNeu.ELEEingebunden Then
            If locBKBNetDetailNeu.KoBKBNetParent.BruttoFlag <> parKoBKBNetDetailQuelle.KoBKBNetParent.BruttoFlag Then
                'Gesamten Einheitspreis schlucken
                locBKBNetDetailNeu.KoBKBNetParent.NewCalcELE_EP(locBKBNetDetailNeu)
            End If
        End If

        ' Only the first value of the target's detail table is recalculated, because of the Exit
        ' For. Hashtable order decides which child that is. When the target has no entries, no
        ' recalculation runs here.
        Dim locKoBKBNetDetailColZiel As Hashtable = parKoBKBNetDetailZiel.KoBKBNetParent.getBKBDetailColOf(parKoBKBNetDetailZiel.ID)
        For Each locKoBKBNetDetail As cKoBKBNetDetail In locKoBKBNetDetailColZiel.Values
            parKoBKBNetDetailZiel.KoBKBNetParent.NewCalc(locKoBKBNetDetail, "GPBudget", Nothing, False)
            parKoBKBNetDetailZiel.KoBKBNetParent.NewCalc(locKoBKBNetDetail, "GPSchaetz", Nothing, False)
            Exit For
        Next

        copyAst = locBKBNetDetailNeu

    End Function

    ''' <summary>
    ''' Moves the source detail itself instead of copying it, by changing its LfdNr, ParentID and
    ''' possibly its Nr or Bezeichnung. It then saves the detail, rebuilds the tree and adjusts
    ''' budgets on the old and new parent. The preconditions match those of copyAst. Predecessor and
    ''' successor IDs describe the drop position, and 0 or less means there is no neighbour.
    ''' </summary>
    Public Sub moveAst(ByVal parKoBKBNetDetailQuelle As cKoBKBNetDetail, ByVal parKoBKBNetDetailZiel As cKoBKBNetDetail, ByVal parPrecessorBKBNetDetailID As Long, ByVal parSuccessorBKBNetDetailID As Long)

        If parKoBKBNetDetailQuelle Is Nothing Then
            Exit Sub
        End If

        If parKoBKBNetDetailZiel Is Nothing Then
            Exit Sub
        End If

        If parKoBKBNetDetailQuelle.KoBKBNetParent.ID = parKoBKBNetDetailZiel.KoBKBNetParent.ID And parKoBKBNetDetailQuelle.ID = parKoBKBNetDetailZiel.ID Then
            'Unzulässig
            Exit Sub
        End If

        Dim locIDStr_Quelle As String = "D" & parKoBKBNetDetailQuelle.ID
        Dim locTvNode_Quelle As TreeNode = parKoBKBNetDetailQuelle.KoBKBNetParent.TvDetailTreeNodeCache(locIDStr_Quelle)

        Dim locIDStr_Ziel As String = "D" & parKoBKBNetDetailZiel.ID
        Dim locTvNode_Ziel As TreeNode = parKoBKBNetDetailZiel.KoBKBNetParent.TvDetailTreeNodeCache(locIDStr_Ziel)

        Dim locTvNodeColOfZiel() As TreeNode = Nothing

        locTvNodeColOfZiel = locTvNode_Quelle.Nodes.Find(locIDStr_Ziel, True)
        If Not locTvNodeColOfZiel Is Nothing Then
            If locTvNodeColOfZiel.Length > 0 Then
                'Unzulässig
                Exit Sub
            End If
        End If

        ' The old parent is captured before ParentID changes, because the budget correction at the
        ' end must reach the parent the branch left.
        Dim locParentBKBNetDetailQuelle As cKoBKBNetDetail = parKoBKBNetDetailQuelle.KoBKBNetParent.KoBKBNetDetailCol("D" & parKoBKBNetDetailQuelle.ParentID.ToString)

        ' LfdNr is a Double so that a moved item can be placed between neighbours by halving or
        ' averaging, without renumbering its siblings. It is computed only for positions, root
        ' elements and headings; for any other kind it stays 0.
        Dim locNeueLfdNrOfChild As Double = 0

        If parKoBKBNetDetailQuelle.DetailIsPOSITION OrElse parKoBKBNetDetailQuelle.DetailIsROOTELEMENT OrElse parKoBKBNetDetailQuelle.DetailIsUEBERSCHRIFT Then
            Dim locKoBKBNetDetailPrecessor As cKoBKBNetDetail = Nothing
            If parPrecessorBKBNetDetailID > 0 Then
                ' Both neighbours are looked up in this net's own detail collection.
                locKoBKBNetDetailPrecessor = Me.KoBKBNetDetailCol("D" & parPrecessorBKBNetDetailID)
            End If

            Dim locKoBKBNetDetailSuccessor As cKoBKBNetDetail = Nothing
            If parSuccessorBKBNetDetailID > 0 Then
                locKoBKBNetDetailSuccessor = Me.KoBKBNetDetailCol("D" & parSuccessorBKBNetDetailID)
                ' A hierarchy node as successor is treated as absent, so the moved item is
                ' numbered only from the predecessor.
                If locKoBKBNetDetailSuccessor.DetailIsHIERARCHIE Then
                    'Hier erfolgterEinhängen vor ROOTELEMENT. Darum Successor darstellen als würde er nicht existieren.
                    locKoBKBNetDetailSuccessor = Nothing
                End If
            End If

            ' Worked cases: with no neighbours the result is 1. A predecessor at 3 gives 4. A
            ' successor at 3 gives 1.5. A predecessor at 2 and a successor at 3 give 2.5. If a
            ' neighbour involved holds 0, the result is half the smallest nonzero LfdNr under the
            ' target, for example 0.5 when that minimum is 1, or 1 when there is none.
            If locKoBKBNetDetailPrecessor Is Nothing And locKoBKBNetDetailSuccessor Is Nothing Then
                locNeueLfdNrOfChild = 1
            ElseIf Not locKoBKBNetDetailPrecessor Is Nothing And locKoBKBNetDetailSuccessor Is Nothing Then
                If locKoBKBNetDetailPrecessor.LfdNr = 0 Then
                    Dim locMinDetailLfdNr As Double = GetMINDetailLfdNrOfParentNot0(parKoBKBNetDetailZiel)
                    If locMinDetailLfdNr = 0 Then
                        locNeueLfdNrOfChild = 1
                    Else
                        locNeueLfdNrOfChild = locMinDetailLfdNr / 2
                    End If
                Else
                    locNeueLfdNrOfChild = locKoBKBNetDetailPrecessor.LfdNr + 1
                End If
            ElseIf locKoBKBNetDetailPrecessor Is Nothing And Not locKoBKBNetDetailSuccessor Is Nothing Then
                If locKoBKBNetDetailSuccessor.LfdNr = 0 Then
                    Dim locMinDetailLfdNr As Double = GetMINDetailLfdNrOfParentNot0(parKoBKBNetDetailZiel)
                    If locMinDetailLfdNr = 0 Then
                        locNeueLfdNrOfChild = 1
                    Else
                        locNeueLfdNrOfChild = locMinDetailLfdNr / 2
                    End If
                Else
                    locNeueLfdNrOfChild = locKoBKBNetDetailSuccessor.LfdNr / 2
                End If
            ElseIf Not locKoBKBNetDetailPrecessor Is Nothing And Not locKoBKBNetDetailSuccessor Is Nothing Then
                ' When the successor is a cost group or a free cost group, the item is placed just
                ' after the predecessor with +1, whatever the successor's LfdNr.
                If locKoBKBNetDetailSuccessor.DetailIsKGorLB OrElse
                   locKoBKBNetDetailSuccessor.DetailIsFREIEKGorLB Then
                    locNeueLfdNrOfChild = locKoBKBNetDetailPrecessor.LfdNr + 1
                Else
                    If locKoBKBNetDetailPrecessor.LfdNr = 0 OrElse locKoBKBNetDetailSuccessor.LfdNr = 0 Then
                        Dim locMinDetailLfdNr As Double = GetMINDetailLfdNrOfParentNot0(parKoBKBNetDetailZiel)
                        If locMinDetailLfdNr = 0 Then
                            locNeueLfdNrOfChild = 1
                        Else
                            locNeueLfdNrOfChild = locMinDetailLfdNr / 2
                        End If
                    Else
                        locNeueLfdNrOfChild = (locKoBKBNetDetailPrecessor.LfdNr + locKoBKBNetDetailSuccessor.LfdNr) / 2
                    End If
                End If
            End If
        End If


        If parKoBKBNetDetailQuelle.DetailIsPOSITION Then
            ' A position that stays under the same parent is only reordered and keeps its Nr. When
            ' the parent changes, it takes its new Nr from getHighestPosNrOfParent of the target
            ' while ParentID still points at the old parent.
            parKoBKBNetDetailQuelle.LfdNr = locNeueLfdNrOfChild
            If Not parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID Then
                parKoBKBNetDetailQuelle.Nr = getHighestPosNrOfParent(parKoBKBNetDetailZiel)
                parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID
            End If

        ElseIf parKoBKBNetDetailQuelle.DetailIsUEBERSCHRIFT Then
            ' Headings follow the same rule as positions, with the number taken from
            ' getHighestUeberschriftNrOfParent.
            parKoBKBNetDetailQuelle.LfdNr = locNeueLfdNrOfChild
            If Not parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID Then
                parKoBKBNetDetailQuelle.Nr = getHighestUeberschriftNrOfParent(parKoBKBNetDetailZiel)
                parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID
            End If

        ElseIf parKoBKBNetDetailQuelle.Kennung = "ELENR" Then
            parKoBKBNetDetailQuelle.LfdNr = locNeueLfdNrOfChild
            If Not parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID Then
                Dim locOldELENr As String = parKoBKBNetDetailQuelle.Nr
                ' Only the direct children of the target are compared, so matching numbers deeper
                ' in the target do not cause a suffix.
                Dim locColZielDirectChild As Collection = Me.getAllDirectChildsBKBNetDetail(parKoBKBNetDetailZiel)
                Dim locHighSuffix As Integer = -1
                For Each locBKBNetDetail As cKoBKBNetDetail In locColZielDirectChild
                    ' An existing ELENR entry in the target whose Nr equals the moved Nr, or
                    ' extends it by "_" and a numeric suffix, raises the suffix. For example,
                    ' moving "E1" into a target holding "E1" and "E1_2" renames it "E1_3". With
                    ' no match, locHighSuffix stays -1 and Nr is kept.
                    If locBKBNetDetail.Kennung = "ELENR" And (locBKBNetDetail.Nr = locOldELENr Or locBKBNetDetail.Nr.StartsWith(locOldELENr & "_")) Then
                        ' An exact match contributes 0, so moving "E1" into a target that holds
                        ' only "E1" renames it "E1_1".
                        Dim locSuf As Integer = 0
                        ' Only the text after the moved Nr and its underscore is read as suffix.
                        ' A non-numeric remainder does not count.
                        If Not locBKBNetDetail.Nr = locOldELENr Then
                            ' Substring(locPos + 1) skips the underscore: for the old Nr "E1"
                            ' (length 2) and the existing "E1_2", it reads "2".
                            Dim locPos As Integer = locOldELENr.Length
                            ' A non-numeric remainder sets -1, which cannot raise locHighSuffix
                            ' above a real match.
                            If Not Integer.TryParse(locBKBNetDetail.Nr.Substring(locPos + 1), locSuf) Then locSuf = -1
                        End If
                        locHighSuffix = Max(locHighSuffix, locSuf)
                    End If
                Next
                If locHighSuffix >= 0 Then
                    parKoBKBNetDetailQuelle.Nr = parKoBKBNetDetailQuelle.Nr & "_" & (locHighSuffix + 1)
                End If

                parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID
            End If

        ElseIf parKoBKBNetDetailQuelle.Kennung = "LOSNR" Or
               parKoBKBNetDetailQuelle.Kennung = "BAUNR" Then

            ' Lots and components are checked only when the parent changes; a pure reorder never
            ' triggers the number dialog.
            If Not parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID Then

                'Wenn in Ziel schon im gleichen Bereich vorhanden - neue Nummer nnehmen.
                If Me.IsLOSbzwBTNrSchonVorhanden(parKoBKBNetDetailQuelle.Kennung, parKoBKBNetDetailQuelle.Nr, parKoBKBNetDetailZiel) Then
                    'Nummer schon vorhanden

                    Dim locNeuLosBauteil As New frmNeuLosBauteil(parKoBKBNetDetailQuelle.Kennung _
                                                                 , "" _
                                                                 , parKoBKBNetDetailQuelle.ID _
                                                                 , parKoBKBNetDetailQuelle.Nr _
                                                                 , parKoBKBNetDetailQuelle.Bezeichnung _
                                                                 , Nothing _
                                                                 , "")
                    Dim bTimerIsEnabled As Boolean = False
                    If frmStart.timerCursorAnimation.Enabled Then
                        bTimerIsEnabled = True
                        frmStart.EndCursorAnimation()
                    End If
                    locNeuLosBauteil.ShowDialog()
                    If bTimerIsEnabled Then
                        bTimerIsEnabled = False
                        frmStart.StartCursorAnimation(False)
                    End If
                    If locNeuLosBauteil.WhatBtnPressed = 2 Then
                        'Zentrale Pos-Nr soll überspreicht werden
                        'Prüfen es nicht wieder im Ziel vorhanden ist - dann meckern
                        If Me.IsLOSbzwBTNrSchonVorhanden(parKoBKBNetDetailQuelle.Kennung, locNeuLosBauteil.Nr, parKoBKBNetDetailZiel) Then
                            MsgBox(Trt("Nummer schon vorhanden.") & " " & Trt("Verschieben nicht möglich."), MsgBoxStyle.Information, Trt("Verschiebeaktion"))
                            Exit Sub
                        End If
                        ' Unlike copyAst, the replacement number and designation are written
                        ' straight into the source detail and persisted by the Speichern below.
                        parKoBKBNetDetailQuelle.Nr = locNeuLosBauteil.Nr
                        parKoBKBNetDetailQuelle.Bezeichnung = locNeuLosBauteil.Bez
                    Else
                        'Abbruch - Fertig
                        Exit Sub
                    End If
                End If
                parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID
            End If

        ElseIf parKoBKBNetDetailQuelle.Kennung = "DINNR" Then

            ' A cost group is checked for a duplicate only when it changes parent. An overwrite
            ' deletes the existing target entry before ParentID is reassigned.
            If Not parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID Then

                'Prüfen es nicht wieder im Ziel vorhanden ist - dann meckern
                Dim locBaseBKBNetDetailCopyAndDBCheck As cBaseBKBNetDetail = parKoBKBNetDetailQuelle.Clone
                locBaseBKBNetDetailCopyAndDBCheck.FullDatabaseName = parKoBKBNetDetailZiel.FullDatabaseName
                locBaseBKBNetDetailCopyAndDBCheck.ID = 0
                locBaseBKBNetDetailCopyAndDBCheck.ParentID = parKoBKBNetDetailZiel.ID

                locBaseBKBNetDetailCopyAndDBCheck.Laden()
                If locBaseBKBNetDetailCopyAndDBCheck.ID > 0 Then
                    'Schon vorhanden
                    Dim locQuestion As MsgBoxResult = MsgBox(Trt("Kostengruppe") & " '" & parKoBKBNetDetailQuelle.Nr & "' " & Trt("im Ziel schon vorhanden.") & Trt("Soll überschrieben werden?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Trt("Verschieben"))
                    If locQuestion = MsgBoxResult.Yes Then
                        'Prüfen ob Budget/Schätzwerte enthalten sind.
                        If parKoBKBNetDetailQuelle.GPBudget = 0 And parKoBKBNetDetailQuelle.GPSchaetz = 0 Then
                            Dim locQuestion2 As MsgBoxResult = MsgBox(Trt("Kostengruppe") & " '" & parKoBKBNetDetailQuelle.Nr & "' " & Trt("hat weder Budget noch Schätzwert.") & Trt("Trotzdem überschrieben ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Trt("Verschieben"))
                            If Not locQuestion2 = MsgBoxResult.Yes Then
                                Exit Sub
                            End If
                        End If
                        'Neu sein - Hebt Calc-Operationen auf. Verhindert dass die einzelnen Restore-Operationen immer einen kompletten Neu-Calc der Kostengruppen anstossen. 
                        bNoNewCalc = True
                        'Löschen
                        delKostengruppen(locBaseBKBNetDetailCopyAndDBCheck.ID)
                        'bleibt da durch übergeordnete Funktion alles erledigt wird - also Kostenkriese, Kostenkreis-Single etc.
                        bNoNewCalc = False
                    Else
                        'NEIN - Also fertig
                        Exit Sub
                    End If
                End If
                parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID
            End If

        ElseIf parKoBKBNetDetailQuelle.DetailIsFREIEKGorLB Then

            ' Free cost groups follow the same sequence, with delFreierEintrag removing the
            ' existing target entry.
            If Not parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID Then

                'Prüfen es nicht wieder im Ziel vorhanden ist - dann meckern
                Dim locBaseBKBNetDetailCopyAndDBCheck As cBaseBKBNetDetail = parKoBKBNetDetailQuelle.Clone
                locBaseBKBNetDetailCopyAndDBCheck.FullDatabaseName = parKoBKBNetDetailZiel.FullDatabaseName
                locBaseBKBNetDetailCopyAndDBCheck.ID = 0
                locBaseBKBNetDetailCopyAndDBCheck.ParentID = parKoBKBNetDetailZiel.ID

                locBaseBKBNetDetailCopyAndDBCheck.Laden()
                If locBaseBKBNetDetailCopyAndDBCheck.ID > 0 Then
                    'Schon vorhanden
                    Dim locQuestion As MsgBoxResult = MsgBox(Trt("Freie Kostengruppe") & " '" & parKoBKBNetDetailQuelle.Nr & "' " & Trt("im Ziel schon vorhanden.") & Trt("Soll überschrieben werden?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Trt("Verschieben"))
                    If locQuestion = MsgBoxResult.Yes Then
                        'Prüfen ob Budget/Schätzwerte enthalten sind.
                        If parKoBKBNetDetailQuelle.GPBudget = 0 And parKoBKBNetDetailQuelle.GPSchaetz = 0 Then
                            Dim locQuestion2 As MsgBoxResult = MsgBox(Trt("Freie Kostengruppe") & " '" & parKoBKBNetDetailQuelle.Nr & "' " & Trt("hat weder Budget noch Schätzwert.") & Trt("Trotzdem überschrieben ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Trt("Verschieben"))
                            If Not locQuestion2 = MsgBoxResult.Yes Then
                                Exit Sub
                            End If
                        End If
                        'Neu sein - Hebt Calc-Operationen auf. Verhindert dass die einzelnen Restore-Operationen immer einen kompletten Neu-Calc der Kostengruppen anstossen. 
                        bNoNewCalc = True
                        'Löschen
                        delFreierEintrag(locBaseBKBNetDetailCopyAndDBCheck.ID)
                        'bleibt da durch übergeordnete Funktion alles erledigt wird - also Kostenkriese, Kostenkreis-Single etc.
                        bNoNewCalc = False
                    Else
                        'NEIN - Also fertig
                        Exit Sub
                    End If
                End If
                parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID
            End If

        End If

        ' This single save persists every change made above. If no branch applied, the detail is
        ' saved unchanged.
        parKoBKBNetDetailQuelle.Speichern()

        'TreeView wiederherstellem. Sonst schimpft operateIterativ das es nicht drin ist.
        Call Me.fillTreeByColl()

#Region "Recalc der B und GP"

        ' Budget correction: the target's budget is compared with the sum of its children's
        ' GPBudget after the move.
        Dim locNewSummeBudgetChildren As Decimal = 0

        locNewSummeBudgetChildren = 0
        ' The target's budget is captured before any change, so that the delta below can be
        ' computed.
        Dim locNewBudgetZielOrigin As Decimal = parKoBKBNetDetailZiel.GPBudget

        Dim locParentBKBNetDetailTarget As Hashtable = parKoBKBNetDetailZiel.KoBKBNetParent.getBKBDetailColOf(parKoBKBNetDetailZiel.ID)
        If locParentBKBNetDetailTarget.Count > 0 Then

            locNewSummeBudgetChildren = 0
            Dim bErsterChild As Boolean = True
            For Each locChild As cKoBKBNetDetail In locParentBKBNetDetailTarget.Values
                locNewSummeBudgetChildren += locChild.GPBudget

                If bErsterChild = True Then
                    ' The estimate recalculation is triggered only for the first child, through
                    ' the old parent's net.
                    Call locParentBKBNetDetailQuelle.KoBKBNetParent.NewCalc(locChild, "GPSchaetz", Nothing, False)
                    bErsterChild = False
                End If
            Next
        End If

        Dim locNewBudgetZiel As Decimal = locNewBudgetZielOrigin
        ' The target's budget is only ever raised. Example: a target at 1000 with children summing
        ' to 1200 becomes 1200, a delta of 200; children summing to 800 leave it at 1000, a delta
        ' of 0.
        If locNewSummeBudgetChildren > locNewBudgetZielOrigin Then

            'Müssen erhöhen
            locNewBudgetZiel = locNewSummeBudgetChildren
            parKoBKBNetDetailZiel.GPBudget = locNewBudgetZiel
            parKoBKBNetDetailZiel.Speichern()

        End If


        Dim locDeltaBudget As Decimal = locNewBudgetZiel - locNewBudgetZielOrigin

#Region "Neu Kostengruppen oder Kostengruppendetail"

        If locDeltaBudget <> 0 Then
            ' The raise is taken off the old parent, so budget is shifted rather than created. In
            ' the example, an old parent at 5000 drops to 4800.
            locParentBKBNetDetailQuelle.GPBudget = locParentBKBNetDetailQuelle.GPBudget - locDeltaBudget
            locParentBKBNetDetailQuelle.Speichern()
        End If

        ' The variable is reused for the old parent's remaining children after the move.
        locParentBKBNetDetailTarget = locParentBKBNetDetailQuelle.KoBKBNetParent.getBKBDetailColOf(locParentBKBNetDetailQuelle.ID)
        If locParentBKBNetDetailTarget.Count > 0 Then
            ' As in copyAst, only the first remaining child is passed to NewCalc for budget and
            ' estimate, because of the Exit For.
            For Each locChild As cKoBKBNetDetail In locParentBKBNetDetailTarget.Values
                Call locParentBKBNetDetailQuelle.KoBKBNetParent.NewCalc(locChild, "GPBudget", Nothing, False)
                Call locParentBKBNetDetailQuelle.KoBKBNetParent.NewCalc(locChild, "GPSchaetz", Nothing, False)
                Exit For
            Next
        Else
            'Keine Children mehr
            locParentBKBNetDetailQuelle.GPSchaetz = 0
            locParentBKBNetDetailQuelle.GPSchaetzErrechnet = False
            locParentBKBNetDetailQuelle.Speichern()
            Call locParentBKBNetDetailQuelle.KoBKBNetParent.NewCalc(locParentBKBNetDetailQuelle, "GPBudget", Nothing, False)
            Call locParentBKBNetDetailQuelle.KoBKBNetParent.NewCalc(locParentBKBNetDetailQuelle, "GPSchaetz", Nothing, False)
        End If

#End Region

#End Region

    End Sub

#End Region

End Class
