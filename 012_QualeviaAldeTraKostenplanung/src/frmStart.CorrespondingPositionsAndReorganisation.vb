' These routines reorganise cost estimate trees (cKoBKBNet) from the start form: copying position
' nodes from a source net into matching cost groups of a target net, folding child estimates into
' DINNR nodes, recalculating the budget column, refreshing DIN/LB descriptions from the cost group
' catalogue, and creating a comparison project. The menu handlers check bIsKostenschaetzungView,
' the current project and its current net, call a worker, then RefreshFlex, with errors shown as a
' message and the cursor animation ended in Finally. Tree walks rely on each TreeNode.Tag holding
' a cKoBKBNetDetail, and on node names made of a one-letter prefix followed by a numeric ID.
' Several top-level menu clicks do nothing but save the project through projektSpeichern.
Option Strict Off
Option Explicit On
Imports bp_Databasewrapper.sql
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Reorganisation"
    ''' <summary>
    ''' Copies every source detail that is a free-number position (FRENR with FRENRTyp POSITION) or
    ''' an ELE position into the target net. It goes below the target cost group whose catalogue
    ''' DINNummer equals the source's value of the chosen property. If no cost group matches, it
    ''' goes below a free entry named "_" plus that number, or "_???" when the number is empty. Both
    ''' cases use the Los/Bauteil folder of the target that matches the source position.
    ''' </summary>
    Private Sub addKorresponding_KGsNeuMitPositionen(parBKBNetQuelle As cKoBKBNet, parBKBNetZiel As cKoBKBNet, parGPSCHAETZorGPBUDGET As String, parPropertyName As String)

        If parGPSCHAETZorGPBUDGET = "GPSCHAETZ" Then
            'Budgetspalte -> nie dem Budget +1
        End If
        Dim BKBNetQuelle As cKoBKBNet = parBKBNetQuelle
        Dim BKBNetZiel As cKoBKBNet = parBKBNetZiel
        ' Only these four property names are accepted, because the Select below reads the number
        ' from exactly these properties; any other name stops here before anything is loaded or
        ' written.
        Select Case parPropertyName
            Case "DIN06Nr", "DIN18Nr", "LBNr", "DINFreiNr"
            Case Else
                'Aufhören -> Fehler
                MsgBox("Falscher PropertyName übergeben bei addKorresponding_KGs. " & "PropertyName = '" & parPropertyName & "'", vbInformation Or vbSystemModal)
                Exit Sub
        End Select

        ' Reset for each position; 0 means the catalogue holds no cost group with the position's
        ' number.
        Dim iSearchNearKostenGruppeID As Long = 0

        Dim sNeueKostenGruppenArt_Old As String = BKBNetQuelle.NachLBoderDIN
        ' The target's NachLBoderDIN names the cost group catalogue that is loaded, so numbers are
        ' matched against the target's kind of cost groups; if no catalogue has that name (ID 0)
        ' the method returns without a message.
        Dim sNeueKostenGruppenArt_New As String = BKBNetZiel.NachLBoderDIN

        Dim koKostenGruppenHead As New cKoKostenGrpHead
        With koKostenGruppenHead
            .Name = sNeueKostenGruppenArt_New
            .Laden()
            If .ID = 0 Then
                'Abbruch
                Return
            End If
        End With

        ' The Los and Bauteil flags come from the source but steer the folder search in the target
        ' tree, so both nets are expected to share that folder layering.
        Dim bHasBauteil As Boolean = BKBNetQuelle.HasBauteil
        Dim bHasLos As Boolean = BKBNetQuelle.HasLos

        Dim htBKBNetDetailRes As Hashtable = New Hashtable
        ' The source net fills the hashtable with its details for the given column; only Values
        ' are enumerated, so positions are inserted in hashtable order, not tree order.
        BKBNetQuelle.getAllBKBNetDetail_ErrechnetFalse_WertNotNull_ELEPOS(parGPSCHAETZorGPBUDGET, htBKBNetDetailRes)

        Dim lstBKBNetDetail As Collection = New Collection
        For Each eBKBNetDetail As cKoBKBNetDetail In htBKBNetDetailRes.Values

            Dim bIsDin18 As Boolean = True
            Dim bIsKGFreiPosition As Boolean = False
            Dim bIsELEPosition As Boolean = False

            ' DINNR, FRENR and ELENR-with-POSITION nodes pass this filter; every other Kennung is
            ' skipped.
            Select Case True
                Case (eBKBNetDetail.Kennung = "DINNR") Or
                    (eBKBNetDetail.Kennung = "FRENR") Or
                    (eBKBNetDetail.Kennung = "ELENR" AndAlso eBKBNetDetail.ELENRTyp = "POSITION")

                    'weiter
                Case Else
                    'die Knotentypen, die wir nicht benötigen
                    bIsDin18 = False
            End Select
            ' Only the two position kinds set a flag; a DINNR node passes the filter above but
            ' leaves both flags False, so it is skipped at the check below and nothing is inserted
            ' for it.
            If bIsDin18 = True Then
                If eBKBNetDetail.Kennung = "DINNR" Then
                    ' nix

                ElseIf eBKBNetDetail.Kennung = "FRENR" Then
                    If eBKBNetDetail.FRENRTyp IsNot Nothing AndAlso eBKBNetDetail.FRENRTyp = "POSITION" Then
                        bIsKGFreiPosition = True
                    End If
                ElseIf eBKBNetDetail.Kennung = "ELENR" Then
                    If eBKBNetDetail.ELENRTyp = "POSITION" Then
                        bIsELEPosition = True
                    End If
                End If
            End If
            If bIsDin18 = True Then
                'Akteur ist eine positions bringende Kostengruppe
                Dim eBKBNetDetailAkteur As cKoBKBNetDetail = eBKBNetDetail
                If bIsKGFreiPosition = True Or bIsELEPosition = True Then

                    'die normalen, DIN und LB Kostengruppen
                    Dim sDIN_OR_LB_Nr As String = ""

                    Select Case parPropertyName
                        Case "DIN06Nr"
                            sDIN_OR_LB_Nr = eBKBNetDetailAkteur.DIN06Nr
                        Case "DIN18Nr"
                            sDIN_OR_LB_Nr = eBKBNetDetailAkteur.DIN18Nr
                        Case "LBNr"
                            sDIN_OR_LB_Nr = eBKBNetDetailAkteur.LBNr
                        Case "DINFreiNr"
                            sDIN_OR_LB_Nr = eBKBNetDetailAkteur.DINFreiNr
                    End Select
                    ' A missing number is normalised to empty, so it matches only an empty
                    ' catalogue DINNummer and later yields the "_???" folder name.
                    If sDIN_OR_LB_Nr Is Nothing Then sDIN_OR_LB_Nr = ""

                    iSearchNearKostenGruppeID = 0
                    ' Linear search in which the first exact, untrimmed string match wins; for
                    ' example "330" matches "330" but not "330 ".
                    For Each koKostenGrpDetail As cKoKostenGrpDetail In koKostenGruppenHead.KoKostenGrpDetailCol
                        If sDIN_OR_LB_Nr = koKostenGrpDetail.DINNummer Then
                            iSearchNearKostenGruppeID = koKostenGrpDetail.ID
                            Exit For
                        End If
                    Next

                    If iSearchNearKostenGruppeID <> 0 Then
                        'Eine entsprechende Kostengruppe in der Ziel-Kosten Grp gefunden

                        'Der Ordner, der bei der Quelle unter dem DIN18-Ordner hängt,
                        'kann als Quell-Ordner dienen.
                        Dim VglTreeNodeParentOrdner As TreeNode = BKBNetZiel.TvDetailTree.Nodes(0)

                        If bHasLos = True Or bHasBauteil = True Then
                            'Die passenden Los/Bauteil Ordner auch suchen
                            Dim sLosNr As String = ""
                            Dim sBTNr As String = ""
                            ' Fills the Los and Bauteil numbers of the source position for the
                            ' folder search below.
                            eBKBNetDetailAkteur.GetLosNr_BTNr(sLosNr, sBTNr)
                            If bHasLos = True Then
                                'Den passenden Los-Ordner suchen
                                For Each LosTreeNode As TreeNode In VglTreeNodeParentOrdner.Nodes
                                    Dim eBKBNetDetailLosTreeNode As cKoBKBNetDetail = CType(LosTreeNode.Tag, cKoBKBNetDetail)
                                    If sLosNr = eBKBNetDetailLosTreeNode.Nr Then
                                        VglTreeNodeParentOrdner = LosTreeNode
                                        Exit For
                                    End If
                                Next
                            End If
                            ' The Bauteil search runs below the Los folder just found, or below
                            ' the root when there is no Los, so Bauteil folders are nested inside
                            ' Los folders.
                            If bHasBauteil = True Then
                                'Den passenden Bauteil-Ordner suchen
                                For Each BTTreeNode As TreeNode In VglTreeNodeParentOrdner.Nodes
                                    Dim eBKBNetDetailBTTreeNode As cKoBKBNetDetail = CType(BTTreeNode.Tag, cKoBKBNetDetail)
                                    If sBTNr = eBKBNetDetailBTTreeNode.Nr Then
                                        VglTreeNodeParentOrdner = BTTreeNode
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                        Dim korrKostenGrpVgl As cKoBKBNetDetail = Nothing
                        ' The folder's node name without its one-letter prefix is parsed as the
                        ' folder ID, e.g. a name "K42" gives 42; when the net returns Nothing for
                        ' this number the position is skipped silently.
                        korrKostenGrpVgl = BKBNetZiel.insKostengruppeByNr(koKostenGruppenHead, CInt(VglTreeNodeParentOrdner.Name.Substring(1)), sDIN_OR_LB_Nr)
                        If korrKostenGrpVgl IsNot Nothing Then
                            'eine korr. KGvgl gefunden -> jetzt eine normale Position darunter

                            Dim decGPSchaetz As Decimal = 0.0
                            Dim decEP As Decimal = 0.0
                            Dim dblMenge As Double = 0.0
                            Dim colTQZ As Collection = eBKBNetDetailAkteur.GetCollectionOfTextQuellen

                            If bIsKGFreiPosition = True Then
                                decGPSchaetz = eBKBNetDetailAkteur.GPSchaetz
                                decEP = eBKBNetDetailAkteur.EP
                                dblMenge = eBKBNetDetailAkteur.Menge

                            ElseIf bIsELEPosition = True Then
                                decEP = eBKBNetDetailAkteur.ELEPreis
                                dblMenge = eBKBNetDetailAkteur.ELEMenge

                            End If
                            ' The new position is placed below the cost group's ID and copies
                            ' texts, text sources, all classification numbers, dimension, price
                            ' factor and the values chosen above.
                            Dim korrPosVgl As cKoBKBNetDetail = BKBNetZiel.insPosition(korrKostenGrpVgl.ID,
                                                            0, 0, "",
                                                            eBKBNetDetailAkteur.Bezeichnung, eBKBNetDetailAkteur.Langtext, eBKBNetDetailAkteur.LBNr,
                                                            eBKBNetDetailAkteur.TextQuelle,
                                                            eBKBNetDetailAkteur.DIN81Nr, eBKBNetDetailAkteur.DIN93Nr, eBKBNetDetailAkteur.DIN06Nr,
                                                            eBKBNetDetailAkteur.DIN18Nr, eBKBNetDetailAkteur.AKSNr, eBKBNetDetailAkteur.DINFreiNr,
                                                            decEP, eBKBNetDetailAkteur.Dimension, dblMenge, eBKBNetDetailAkteur.PosTypRekursiv,
                                                            colTQZ, eBKBNetDetailAkteur.EPFaktor, 0.0)
                            ' A carried estimate is only written when quantity or unit price is
                            ' zero, because then no total follows from EP times Menge; e.g. Menge
                            ' 0, EP 12.50, GPSchaetz 800 gives the new position GPSchaetz 800 and
                            ' a second save. ELE positions never reach the inner step, since their
                            ' GPSchaetz stays 0.
                            If dblMenge = 0.0 OrElse decEP = 0 Then
                                If decGPSchaetz <> 0 Then
                                    'Die Kostengruppe, die ein Kenner ist, wird erstmals hier mit Position (von der Quelle) dotiert -> nimm einen evtl. manuell
                                    'eingetragenen GPSchaetz mit zum Gesamtpreis rüber. In der Budgetspalte nur, wenn der Budget-GPVglSchaetz nicht nochmal in den Akteur rüberkommt wird
                                    korrPosVgl.GPSchaetz = decGPSchaetz
                                    korrPosVgl.Speichern()
                                End If
                            End If
                        End If

                    Else
                        'keine entsprechende Kostengruppe gefunden:
                        'die Positionen sollen beim Vergleichsfall umsortiert an einem neuen Ordner "_???" landen.
                        Dim sDINNr As String = sDIN_OR_LB_Nr
                        Dim sDINNrErsteller As String = ""

                        ' This folder search repeats the one in the matching branch; any change to
                        ' the Los/Bauteil navigation must be made in both.
                        Dim VglTreeNodeParentOrdner As TreeNode = BKBNetZiel.TvDetailTree.Nodes(0)

                        If bHasLos = True Or bHasBauteil = True Then
                            'Die passenden Los/Bauteil Ordner auch suchen
                            Dim sLosNr As String = ""
                            Dim sBTNr As String = ""
                            eBKBNetDetailAkteur.GetLosNr_BTNr(sLosNr, sBTNr)
                            If bHasLos = True Then
                                'Den passenden Los-Ordner suchen
                                For Each LosTreeNode As TreeNode In VglTreeNodeParentOrdner.Nodes
                                    Dim eBKBNetDetailLosTreeNode As cKoBKBNetDetail = LosTreeNode.Tag
                                    If sLosNr = eBKBNetDetailLosTreeNode.Nr Then
                                        VglTreeNodeParentOrdner = LosTreeNode
                                        Exit For
                                    End If
                                Next
                            End If
                            If bHasBauteil = True Then
                                'Den passenden Bauteil-Ordner suchen
                                For Each BTTreeNode As TreeNode In VglTreeNodeParentOrdner.Nodes
                                    Dim eBKBNetDetailBTTreeNode As cKoBKBNetDetail = BTTreeNode.Tag
                                    If sBTNr = eBKBNetDetailBTTreeNode.Nr Then
                                        VglTreeNodeParentOrdner = BTTreeNode
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                        ' Example: number "330" gives the entry number "_330"; an empty number
                        ' gives "_???", so all positions without a number share one entry per
                        ' folder.
                        sDINNrErsteller = "_???"
                        If sDINNr <> "" Then sDINNrErsteller = "_" & sDINNr
                        'nur unter der DIN18Kenner Ebene suchen-> keine dotierenden Akteure als Kinder
                        Dim colAllDirectChilds As Collection = BKBNetZiel.getAllDirectChildsBKBNetDetail(VglTreeNodeParentOrdner.Tag)
                        Dim eFreierEintrag As cKoBKBNetDetail = Nothing
                        For Each eBKBNetDetailKgVergl As cKoBKBNetDetail In colAllDirectChilds
                            If eBKBNetDetailKgVergl.Nr = sDINNrErsteller Then
                                eFreierEintrag = eBKBNetDetailKgVergl
                                Exit For
                            End If
                        Next
                        ' Created on first use, so later positions with the same number in the
                        ' same folder find it in the search above and land in the same entry.
                        If eFreierEintrag Is Nothing Then
                            Dim Nicht_zuordenbare_Pos As String = ModAllgTranNet.Trt("Nicht zuordenbare Positionen")
                            eFreierEintrag = BKBNetZiel.insFreierEintrag(CInt(VglTreeNodeParentOrdner.Name.Substring(1)), sDINNrErsteller, Nicht_zuordenbare_Pos)
                        End If
                        ' If the free entry could not be created the position is dropped without a
                        ' message.
                        If eFreierEintrag IsNot Nothing Then
                            'eine korr. KGvgl gefunden -> jetzt eine normale Position darunter
                            Dim decGPSchaetz As Decimal = 0.0
                            Dim decEP As Decimal = 0.0
                            Dim dblMenge As Double = 0.0
                            Dim colTQZ As Collection = eBKBNetDetailAkteur.GetCollectionOfTextQuellen

                            If bIsKGFreiPosition = True Then
                                decGPSchaetz = eBKBNetDetailAkteur.GPSchaetz
                                decEP = eBKBNetDetailAkteur.EP
                                dblMenge = eBKBNetDetailAkteur.Menge

                            ElseIf bIsELEPosition = True Then
                                decEP = eBKBNetDetailAkteur.ELEPreis
                                dblMenge = eBKBNetDetailAkteur.ELEMenge

                            End If
                            Dim korrPosVgl As cKoBKBNetDetail = BKBNetZiel.insPosition(eFreierEintrag.ID,
                                                            0, 0, "",
                                                            eBKBNetDetailAkteur.Bezeichnung, eBKBNetDetailAkteur.Langtext, eBKBNetDetailAkteur.LBNr,
                                                            eBKBNetDetailAkteur.TextQuelle,
                                                            eBKBNetDetailAkteur.DIN81Nr, eBKBNetDetailAkteur.DIN93Nr, eBKBNetDetailAkteur.DIN06Nr,
                                                            eBKBNetDetailAkteur.DIN18Nr, eBKBNetDetailAkteur.AKSNr, eBKBNetDetailAkteur.DINFreiNr,
                                                            decEP, eBKBNetDetailAkteur.Dimension, dblMenge, eBKBNetDetailAkteur.PosTypRekursiv,
                                                            colTQZ, eBKBNetDetailAkteur.EPFaktor, 0.0)
                            ' Same rule as in the matching branch: the estimate is only carried
                            ' over for free positions whose quantity or unit price is zero.
                            If dblMenge = 0.0 OrElse decEP = 0 Then
                                If decGPSchaetz <> 0 Then
                                    'Die Kostengruppe, die ein Kenner ist, wird erstmals hier mit Position (von der Quelle) dotiert -> nimm einen evtl. manuell
                                    'eingetragenen GPSchaetz mit zum Gesamtpreis rüber. In der Budgetspalte nur, wenn der Budget-GPVglSchaetz nicht nochmal in den Akteur rüberkommt wird
                                    korrPosVgl.GPSchaetz = decGPSchaetz
                                    korrPosVgl.Speichern()
                                End If
                            End If

                        End If

                    End If

                End If

            End If
        Next eBKBNetDetail

    End Sub
    ''' <summary>
    ''' Walks the tree depth-first. At each DINNR node with a non-zero value in the chosen column it
    ''' adds the values of the details the net returns for that node, zeroes and saves those
    ''' details, and saves the node. It then returns without visiting that subtree. Other nodes, and
    ''' DINNR nodes where nothing was moved, are descended into.
    ''' </summary>
    Private Sub berichtigeSchaetzungNachErstellungRekursiv(parTreeNodeParent As TreeNode, parGPSCHAETZorGPBUDGET As String)

        'Bei allen DINNR-Knoten prüfen, ob die Schätzung auch tatsächlich am Kenner berechnet ist
        'Ist dies nicht der Fall, alle Unterpositionen aufsummieren und am Kenner eintragen.

        Dim TreeNodeParent As TreeNode = parTreeNodeParent
        ' "GPSCHAETZ" selects the GPSchaetz column; any other value selects GPBudget.
        Dim bIsGPSCHAETZ As Boolean = (parGPSCHAETZorGPBUDGET = "GPSCHAETZ")

        Dim eBKBNetDetail As cKoBKBNetDetail = CType(parTreeNodeParent.Tag, cKoBKBNetDetail)
        ' The owning net is taken from the detail so that it can be asked for the node's
        ' descendants.
        Dim KoBKBNet As cKoBKBNet = eBKBNetDetail.KoBKBNetParent

        'Wichtig: Da keine DINNR-Knoten unterhalb von DINNR-Knoten sein können, wird diese Fkt. Rekursiv abgearbeitet immer unter
        'DINNR-Knoten schon wieder verlassen.

        If eBKBNetDetail.Kennung = "DINNR" Then
            Dim decZuPostendiererGpSchaetz As Decimal = 0.0
            Dim decOverwriteDINNR_GPSchaetz As Decimal = 0.0

            If bIsGPSCHAETZ Then
                decOverwriteDINNR_GPSchaetz = eBKBNetDetail.GPSchaetz
            Else
                decOverwriteDINNR_GPSchaetz = eBKBNetDetail.GPBudget
            End If


            ' A DINNR node with zero in the column is not consolidated; recursion continues into
            ' its children instead.
            If decOverwriteDINNR_GPSchaetz <> 0.0 Then

                'die direkten Childs aufsummieren
                Dim htAllDescentantsBKBNetDetailRes As New Hashtable
                ' The net fills the hashtable for this node using the Kennung argument "DINNR";
                ' every detail returned is treated the same way below.
                KoBKBNet.getAllChildsBKBNetDetailRekursivOfKennung("DINNR", TreeNodeParent, htAllDescentantsBKBNetDetailRes)
                For Each BKBNetDetail_KG As cKoBKBNetDetail In htAllDescentantsBKBNetDetailRes.Values

                    Dim bKostengruppeChanged As Boolean = False

                    Dim decKostengruppeGPSchaetz As Decimal = 0.0
                    If bIsGPSCHAETZ Then decKostengruppeGPSchaetz = BKBNetDetail_KG.GPSchaetz Else decKostengruppeGPSchaetz = BKBNetDetail_KG.GPBudget

                    If decKostengruppeGPSchaetz <> 0.0 Then

                        ' Example: node 500 with returned details 1000 and 250 ends at 1750, and
                        ' both details are set to 0 and saved.
                        decZuPostendiererGpSchaetz = decZuPostendiererGpSchaetz + decKostengruppeGPSchaetz

                        If bIsGPSCHAETZ Then
                            BKBNetDetail_KG.GPSchaetz = 0.0
                        Else
                            BKBNetDetail_KG.GPBudget = 0.0
                        End If
                        bKostengruppeChanged = True

                    End If

                    ' Only details whose value was moved are saved, so untouched ones are not
                    ' written again.
                    If bKostengruppeChanged Then
                        'evtl. noch ABzüge
                        BKBNetDetail_KG.Speichern()
                    End If

                Next


                Dim bZuPostendeSchaetzungChanged As Boolean = False
                'Den DINNR-Knoten mit dem Pakethufen überladen
                If decZuPostendiererGpSchaetz <> 0.0 Then
                    If bIsGPSCHAETZ Then
                        eBKBNetDetail.GPSchaetz += decZuPostendiererGpSchaetz
                    Else
                        eBKBNetDetail.GPBudget += decZuPostendiererGpSchaetz
                    End If
                    bZuPostendeSchaetzungChanged = True
                End If

                ' Once values have been moved, the subtree counts as handled and is not visited;
                ' if the total stayed 0, the loop below descends into the children.
                If bZuPostendeSchaetzungChanged Then
                    eBKBNetDetail.Speichern()

                    'Hier hast du alle Kind-Schaetzungen auf den DINNR Knoten Eltern-Schaetzung übertragen
                    Exit Sub
                End If
            End If

        End If

        'Rekursion
        For Each TreeNodeChild As TreeNode In parTreeNodeParent.Nodes
            ' Same column string passed down so every level works on the same column.
            berichtigeSchaetzungNachErstellungRekursiv(TreeNodeChild, parGPSCHAETZorGPBUDGET)
        Next


    End Sub
    ''' <summary>
    ''' After recalculating, the project's GesSchaetzSumme is synced with the root node's budget.
    ''' For example, a root of 120000 against a stored 100000 updates and saves the project, while a
    ''' root of 0 or less leaves it unchanged.
    ''' </summary>
    Private Sub mnuBudgetspalteNeuBerechnen_Click(sender As Object, e As EventArgs) Handles mnuBudgetspalteNeuBerechnen.Click
        Try
            StartCursorAnimation(False)
            If bIsKostenschaetzungView = True Then
                If KoProjektAktuell IsNot Nothing Then
                    If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                        budgetSpalteNeuDurchrechnen(KoProjektAktuell.KoBKBNetAktuell)
                        ' bei FlexGrids mit anzeige
                        RefreshFlex(False)
                        ' The root node's Tag carries the budget total of the whole tree.
                        Dim decGesSchaetzSumme As Decimal = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPBudget
                        If decGesSchaetzSumme > 0 AndAlso decGesSchaetzSumme <> KoProjektAktuell.GesSchaetzSumme Then
                            KoProjektAktuell.GesSchaetzSumme = decGesSchaetzSumme
                            KoProjektAktuell.Speichern()
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox("mnuBudgetspalteNeuBerechnen_Click: " & ex.Message, vbInformation Or vbSystemModal)
        Finally
            EndCursorAnimation()
        End Try
    End Sub
    ''' <summary>
    ''' When the budget column is locked, the user must confirm; answering No leaves the tree
    ''' untouched. Otherwise folder budgets are cleared where a child has one, and then the net
    ''' recalculates its GPBUDGET column.
    ''' </summary>
    Private Sub budgetSpalteNeuDurchrechnen(parKoBKBNet As cKoBKBNet)

        Dim bStartNeuBerechnung As Boolean = True
        If parKoBKBNet.GPBudgetGesperrt = True Then
            If MsgBox(ModAllgTranNet.Trt("Budget-Spalte ist gesperrt") & " " & ModAllgTranNet.Trt("Trotzdem neu berechnen?"), vbYesNo Or vbQuestion Or vbSystemModal, ModAllgTranNet.Trt("Budget durchrechnen")) = vbNo Then
                bStartNeuBerechnung = False
            End If
        End If

        If bStartNeuBerechnung = True Then
            Dim TreeNodeParent As TreeNode = parKoBKBNet.TvDetailTree.Nodes(0)
            ' Clearing runs before NewCalcAll so that, when the recalculation starts, folders
            ' whose children carry a budget already hold 0.
            setGPBudgetNullRekursiv(TreeNodeParent)
            parKoBKBNet.NewCalcAll("GPBUDGET", False)
        End If

    End Sub
    ''' <summary>
    ''' Leaves are never cleared. A folder's budget is set to 0 and saved only when it is non-zero
    ''' and at least one direct child has a non-zero budget, and only then are its children visited.
    ''' Example: folder 5000 with children 0 and 3000 becomes 0 and its children are checked; folder
    ''' 5000 with all children 0 keeps 5000 and its subtree is skipped.
    ''' </summary>
    Private Sub setGPBudgetNullRekursiv(parNodeParent As TreeNode)


        If parNodeParent.Nodes.Count <> 0 Then
            'Prüfen -> nur wenn genindest ein Budget-Schätzwer im Ordner drin ist
            Dim eBKBNetDetailParent As cKoBKBNetDetail = CType(parNodeParent.Tag, cKoBKBNetDetail)
            Dim KoBKBNetParent As cKoBKBNet = eBKBNetDetailParent.KoBKBNetParent
            If eBKBNetDetailParent.GPBudget <> 0.0 Then

                Dim bBudgetPostIstDa As Boolean = False
                Dim colChilds As Collection = KoBKBNetParent.getAllDirectChildsBKBNetDetail(eBKBNetDetailParent)
                For Each eBKBNetDetail As cKoBKBNetDetail In colChilds
                    If eBKBNetDetail.GPBudget <> 0 Then
                        bBudgetPostIstDa = True
                        Exit For
                    End If
                Next

                If bBudgetPostIstDa = True Then
                    eBKBNetDetailParent.GPBudget = 0
                    eBKBNetDetailParent.Speichern()

                    'Rekursion!
                    For Each nodChild As TreeNode In parNodeParent.Nodes
                        setGPBudgetNullRekursiv(nodChild)
                    Next

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Before another project node is selected, the current project is saved unless a save is
    ''' already running, the element details form is closed, and the old selection's highlight is
    ''' reset.
    ''' </summary>
    Private Sub tvProjekte_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles tvProjekte.BeforeSelect

        ' comeFrom_projektSpeichern being True means this event was raised while saving, so saving
        ' again here is skipped.
        If comeFrom_projektSpeichern = False Then
            'True -> falls der Kostenstand gespeichert wird und voher die Methode BeforeSelect schon ausgelöst wurde
            Dim dummy As Integer = 0
            ' The integer argument is a local whose value is not read afterwards.
            projektSpeichern(False, dummy, True, False)
        End If

        If Not frmElementDetails Is Nothing Then
            frmElementDetails.Close()
        End If


        If Not sender Is Nothing Then
            If sender.GetType.Equals(GetType(TreeView)) Then
                With CType(sender, TreeView)
                    ' Only when the tree has no focus is the selected node's back color reset to
                    ' the neutral color.
                    If Not .Focused Then
                        Dim tnSelNode As TreeNode = .SelectedNode
                        If Not tnSelNode Is Nothing Then
                            tnSelNode.BackColor = _TreeNodeNeutralColor
                        End If
                    End If
                End With
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opening this top-level menu saves the current project, with the third argument False unlike
    ''' the call in BeforeSelect; the menus below do the same.
    ''' </summary>
    Private Sub mnuProjekt_Click(sender As Object, e As EventArgs) Handles mnuProjekt.Click
        Dim dummy As Integer = 0
        projektSpeichern(False, dummy, False, False)
    End Sub
    Private Sub mnuBearbeiten_Click(sender As Object, e As EventArgs) Handles mnuBearbeiten.Click
        Dim dummy As Integer = 0
        projektSpeichern(False, dummy, False, False)
    End Sub
    Private Sub mnuAnsicht_Click(sender As Object, e As EventArgs) Handles mnuAnsicht.Click
        Dim dummy As Integer = 0
        projektSpeichern(False, dummy, False, False)
    End Sub
    Private Sub mnuDienste_Click(sender As Object, e As EventArgs) Handles mnuDienste.Click
        Dim dummy As Integer = 0
        projektSpeichern(False, dummy, False, False)
    End Sub
    Private Sub mnuExtras_Click(sender As Object, e As EventArgs) Handles mnuExtras.Click
        Dim dummy As Integer = 0
        projektSpeichern(False, dummy, False, False)
    End Sub
    Private Sub mnuFragezeichen_Click(sender As Object, e As EventArgs) Handles mnuFragezeichen.Click
        Dim dummy As Integer = 0
        projektSpeichern(False, dummy, False, False)
    End Sub

    ''' <summary>
    ''' Sets WarDoppelklick only for a double click on a data row in the DIMENSION column; row 0 is
    ''' the header and a grid with only that row is ignored.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_BeforeDoubleClick(sender As Object, e As BeforeMouseDownEventArgs) Handles C1FlexGridClassicDetail.BeforeDoubleClick

        With C1FlexGridClassicDetail
            If .Row > 0 And .Rows > 1 Then
                If .Col = .ColIndex("DIMENSION") Then
                    WarDoppelklick = True
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Same guard and error handling as the budget handler, but it runs the description
    ''' reorganisation of the current net.
    ''' </summary>
    Private Sub mnuDinLBBezeichnungenReorganisieren_Click(sender As Object, e As EventArgs) Handles mnuDinLBBezeichnungenReorganisieren.Click
        Try
            StartCursorAnimation(False)
            If bIsKostenschaetzungView = True Then
                If KoProjektAktuell IsNot Nothing Then
                    If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                        reorgDINNRBezeichnung(KoProjektAktuell.KoBKBNetAktuell)
                        'bei FlexGrids mit anzeige
                        RefreshFlex(False)
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox("mnuDinLBBezeichnungenReorganisieren_Click: " & ex.Message, vbInformation Or vbSystemModal)
        Finally
            EndCursorAnimation()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the catalogue named by the net's NachLBoderDIN and indexes it by trimmed DIN number.
    ''' Every DINNR detail of the net is then looked up by its trimmed Nr. Where the trimmed
    ''' descriptions differ, the catalogue text is copied, WertChanged is set and the detail is
    ''' saved. If the catalogue is missing, a message is shown and nothing changes.
    ''' </summary>
    Private Sub reorgDINNRBezeichnung(parKoBKBNet As cKoBKBNet)
        If parKoBKBNet IsNot Nothing Then
            Dim koKGH As New cKoKostenGrpHead
            With koKGH
                .Name = parKoBKBNet.NachLBoderDIN
                .Laden()
                If .ID = 0 Then
                    MsgBox(ModAllgTranNet.Trt("Kostengruppenart nicht vorhanden") & ": '" & parKoBKBNet.NachLBoderDIN & "'", vbInformation Or vbSystemModal, ModAllgTranNet.Trt("Reorganisation") & " Din-/LB- Bezeichnung")
                    Exit Sub
                End If
            End With

            Dim htAllDetailKG As New Collection
            For Each eKoKGD As cKoKostenGrpDetail In koKGH.KoKostenGrpDetailCol
                ' The "D" prefix and Trim make catalogue and tree numbers meet on one string key,
                ' e.g. "330 " and " 330" both give "D330".
                Dim sKGDetailKey As String = "D" + eKoKGD.DINNummer.Trim
                ' The Contains check stops Add from failing on a duplicate key, so for duplicate
                ' catalogue numbers only the first entry is used.
                If Not htAllDetailKG.Contains(sKGDetailKey) Then
                    htAllDetailKG.Add(eKoKGD, sKGDetailKey)
                End If
            Next

            'der kommt von der stleler aus dem parKoBKBNet, welcher der aktuelle sein sollte

            For Each eKoBKBNetDetail As cKoBKBNetDetail In parKoBKBNet.KoBKBNetDetailCol.Values

                'Den eBKBNetDetail checken.
                ' -> Falls es sich um eine DIN-Nr Kostengruppe handelt, kann es sein, dass dieser eine falsche Bezeichnung hat.
                If eKoBKBNetDetail.Kennung = "DINNR" Then
                    Dim sKGDetailKey As String = "D" + eKoBKBNetDetail.Nr.Trim
                    If htAllDetailKG.Contains(sKGDetailKey) Then
                        Dim eKoKGD As cKoKostenGrpDetail = CType(htAllDetailKG.Item(sKGDetailKey), cKoKostenGrpDetail)

                        ' Comparing trimmed texts keeps whitespace-only differences from causing a
                        ' save.
                        If eKoKGD.Bezeichnung.Trim <> eKoBKBNetDetail.Bezeichnung.Trim Then
                            eKoBKBNetDetail.Bezeichnung = eKoKGD.Bezeichnung.Trim
                            eKoBKBNetDetail.WertChanged = True
                            eKoBKBNetDetail.Speichern()
                        End If
                    End If
                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' Works only when a project node (name prefix "P") is selected. The cost group kind defaults
    ''' to DIN06 unless _LastNachLBoderDIN holds a value. A project without nets gets a placeholder
    ''' node, which is removed again if write permission is missing. After creating the comparison
    ''' project, a first net gets permissions for the logged-in user.
    ''' </summary>
    Private Sub popmnuErstelleVergleichsprojekt_Click(sender As Object, e As EventArgs) Handles popmnuErstelleVergleichsprojekt.Click

        If KoProjektAktuell IsNot Nothing Then

            Dim sNachLBOderDIN_VglProjekt As String = "DIN06"
            If _LastNachLBoderDIN <> "" Then
                sNachLBOderDIN_VglProjekt = _LastNachLBoderDIN
            End If
            If Not tvProjekte.SelectedNode Is Nothing Then
                If CStr(tvProjekte.SelectedNode.Name.Substring(0, 1)) = "P" Then

                    tvProjekte.SelectedNode.Collapse()

                    Dim bKZ_Neu As Boolean = False

                    '2011: Gemäß angepasstem Prozess -> Wenn die jeweilige Kosten geprüft wurden,
                    '    soll nicht mehr Kostenschätzung, sondern Kostenstände angelegt werden.
                    'Wenn es noch keine Kostenschätzung gibt den Neuanlage-Text anzeitgen
                    If KoProjektAktuell.KoBKBNetCol.Count = 0 Then
                        bKZ_Neu = True
                        ' The placeholder uses key "K" plus the project ID, the same key used to
                        ' remove it when permission is missing.
                        tvProjekte.SelectedNode.Nodes.Add("K" & KoProjektAktuell.ID, "Kostenschaetzung vorhanden", "book_closed_pro", "book_open_pro")
                    End If

                    If modUserVerwLoginNET.UserHatSchreibBerechtigungFromDic("PR", KoProjektAktuell.ProNr, Nothing) = False Then

                        If bKZ_Neu = True Then tvProjekte.SelectedNode.Nodes.RemoveByKey("K" & KoProjektAktuell.ID)
                        MsgBox(ModAllgTranNet.Trt("Schreibberechtigung auf Projekt fehlt.") & " (" & "'" & KoProjektAktuell.ProNr & "') ", vbOKOnly)
                    Else

                        Dim bpNetKPL As New clsBPNetKPL
                        ' Creation is delegated to clsBPNetKPL with fixed arguments: no gross,
                        ' reference "BGF" with value 0, value type "RP", and the delete flag set.
                        bpNetKPL.erstelleVergleichsprojekt(KoProjektAktuell.ProNr, sNachLBOderDIN_VglProjekt, False, "BGF", 0, "RP", True)

                        '2011: Gemäß angepasstem Prozess -> Wenn die jeweilige Kosten geprüft wurden,
                        '    soll nicht mehr Kostenschätzung, sondern Kostenstände angelegt werden.
                        'Wenn es noch keine Kostenschätzung gibt, ParentBerechtigungen für die Parent-Kostenschätzzung einsetzen
                        '    Dann aber auch gleich dafür Berechtigungseinträge anlegen
                        If KoProjektAktuell IsNot Nothing AndAlso KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                            If bKZ_Neu = True Then

                                ' The permission object is named from the project number, and the
                                ' entry is written, cached in the dictionary and then passed on by
                                ' inheritance, in that order.
                                Dim sObjTable_KS As String = "KS"
                                Dim sObjID_KS As String = KoProjektAktuell.ProNr & ".BP3KS"
                                modUserVerwLoginNET.SetBerechtigungen(modUserVerwLoginNET.lLoggedInUserId, sObjTable_KS, sObjID_KS, True, True, True, False)
                                modUserVerwLoginNET.SetBerechtigungenInDic(sObjTable_KS, sObjID_KS, True, True, True, Nothing)
                                modUserVerwLoginNET.VererbeBerechtigung(sObjTable_KS, sObjID_KS)

                            End If
                        End If

                    End If

                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Checks the license first. The dialog is shown only if any input is empty or the reference
    ''' value is 0, and then its values replace the arguments. The ProKos object builds a cost state
    ''' that yields the new comparison number, from which the comparison estimate is created and, if
    ''' requested, entries are deleted from the cost group project.
    ''' </summary>
    Private Sub erstelleVergleichsprojekt(parProNr As String, parNachLBOderDin As String, parBrutto As Boolean,
                                          parBezugsgroesse As String, parBezugsgroessenwert As Double, parWelcherWert As String, parDeleteFromKG_Projekt As Boolean)

        If modLicenseServerNET.IsLicensed(LcsFeature.Kostenschaetzung, True, True) = False Then Return

        Dim frmErstelleVglProjekt As New frmVglProjektErstellen
        With frmErstelleVglProjekt
            .ProNr = parProNr
            .KostengruppenArt = parNachLBOderDin
            .KostenberechnungsArt = parWelcherWert
            .Kenngroesse = parBezugsgroesse
            .KenngroessenWert = parBezugsgroessenwert
        End With
        ' Starts True so that the path without a dialog proceeds directly.
        Dim bOkPressed As Boolean = True
        ' Example: with every text filled but parBezugsgroessenwert 0, the dialog is still shown;
        ' Or evaluates every condition.
        If parProNr = "" Or parNachLBOderDin = "" Or parWelcherWert = "" Or parBezugsgroesse = "" Or parBezugsgroessenwert = 0.0 Then
            frmErstelleVglProjekt.ShowDialog()
            parProNr = frmErstelleVglProjekt.ProNr
            parNachLBOderDin = frmErstelleVglProjekt.KostengruppenArt
            parWelcherWert = frmErstelleVglProjekt.KostenberechnungsArt

            parBezugsgroesse = frmErstelleVglProjekt.Kenngroesse
            parBezugsgroessenwert = frmErstelleVglProjekt.KenngroessenWert

            bOkPressed = frmErstelleVglProjekt.OkPressed
        End If
        frmErstelleVglProjekt.Dispose()

        ' The error handler covers only the statements from here on; the license check and the
        ' dialog are outside it.
        On Error GoTo ErrHandler
        Dim objKoAVA As bp_AVA_ProKos.cls_AVA_ProKos = Nothing

        Dim iNewVglSchaetzNr As Integer = 0

        If bOkPressed = True Then

            objKoAVA = New bp_AVA_ProKos.cls_AVA_ProKos
            If objKoAVA Is Nothing Then
                MsgBox(ModAllgTranNet.Trt("Keine Daten vorhanden!"), vbCritical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "bp_AVA_ProKos.dll")
                Exit Sub
            End If
            ' iNewVglSchaetzNr starts at 0, and the following two calls use whatever value it
            ' holds after this call.
            objKoAVA.Make_ProKos_Kostenstand(parProNr, parNachLBOderDin, parBrutto, iNewVglSchaetzNr)

            erstelleVglSchaetzung(parProNr, parNachLBOderDin, parBrutto, iNewVglSchaetzNr, parBezugsgroesse, parBezugsgroessenwert, parWelcherWert)
            If parDeleteFromKG_Projekt = True Then deleteFromKG_Projekt(iNewVglSchaetzNr)
            ' Err is cleared so that falling through to the label with no error skips the error
            ' branch and goes straight to the cleanup.
            Err.Clear()

        End If

ErrHandler:
        ' With Resume Next, execution continues after the failing statement, so a failure in one
        ' step still lets the later steps run.
        If Err.Number <> 0 Then
            ' In design mode, Stop breaks into the debugger and Resume retries the failing
            ' statement.
            If IsDesignNET() Then
                Stop
                Resume
            End If
            Resume Next
        End If

        ' ReleaseComObject is called only when the object really is a COM wrapper; the reference
        ' is cleared in every case.
        If Not objKoAVA Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(objKoAVA) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objKoAVA)
        End If
        objKoAVA = Nothing

    End Sub


#End Region


End Class
