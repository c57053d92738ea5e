' Copies the cost-relevant details of one cost-planning structure into another and regroups them
' under cost groups of the target's catalogue. The single routine first checks which number
' property drives the regrouping and loads the target's cost group catalogue. It then walks the
' filtered source details one at a time and classifies each one by its Kennung. For each detail it
' locates the target tree node (the root, then a matching Los, then a matching Bauteil) and finds
' or creates there either a matching cost group or a catch-all "unassignable" entry. It then
' inserts a position copy, a copied branch or a new planning position after the last existing
' child, and writes back totals that price and quantity do not carry.
Option Strict Off
Option Explicit On

Imports BPMassen.BPMassenModul
Imports BPMassen.BPMassenCls
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea

Imports bp_AVA_ProKos
Imports bpClsStammtext
Imports BPCoreLib
Imports Qualevia.Allgemein.BPSearchDialogNET
Imports bpDBDElemente
Imports bpEleKatBase
Imports Qualevia.AldeTra.BPMassen
Imports bpOpen
Imports BPClasses
Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL
Imports BPNETMDIEinlesen



Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm


#Region "Rekursive Baumstruktur mit KG, Kopieren, usw."


    ''' <summary>
    ''' Recreates each filtered detail of parBKBNetQuelle in parBKBNetZiel. parPropertyName picks
    ''' which number field of a source detail is matched against the catalogue.
    ''' parGPSCHAETZorGPBUDGET is only passed to the detail query. parElementeAufloesen decides
    ''' whether element positions (True) or their embedding entries (False) are carried over.
    ''' Nothing is returned; all results go through the target structure's insert and save methods.
    ''' </summary>
    Private Sub addKorresponding_KGsNeuMitPositionen_Akt(ByVal parBKBNetQuelle As cKoBKBNet, ByVal parBKBNetZiel As cKoBKBNet, ByVal parGPSCHAETZorGPBUDGET As String, ByVal parPropertyName As String, ByVal parElementeAufloesen As Boolean)

        Dim iQNBKBNet As cKoBKBNet = parBKBNetQuelle
        Dim iZNBKBNet As cKoBKBNet = parBKBNetZiel
        ' Only the four property names handled by the Select Case further down are accepted. Any
        ' other name shows a modal message and leaves before the target is touched; without this
        ' check sKGDIN would stay empty and every detail would fall into the "_???" catch-all
        ' group.
        Select Case parPropertyName
            Case "DIN06Nr", "DIN18Nr", "LBNr", "DINFreiNr"
            Case Else
                MsgBox("Falscher PropertyName übergeben bei addKorresponding_KGs. PropertyName = '" & parPropertyName & "'", MsgBoxStyle.Information Or MsgBoxStyle.SystemModal)
                GoTo lblFertig
        End Select

        Dim iQLVNBKBNet As String = iQNBKBNet.NachLBoderDIN
        Dim iZLVNBKBNet As String = iZNBKBNet.NachLBoderDIN
        ' The target's NachLBoderDIN value is used as the catalogue name. An ID of 0 after Laden
        ' means no catalogue was found, and then nothing at all is copied.
        Dim iKoKostenGrpHead As New cKoKostenGrpHead
        iKoKostenGrpHead.Name = iZLVNBKBNet
        iKoKostenGrpHead.Laden()
        If iKoKostenGrpHead.ID = 0 Then

            GoTo lblFertig
        End If

        ' These two source flags decide how deep the target tree is searched below its root for
        ' each detail: first a Los child, then a Bauteil child of whichever node was reached.
        Dim bHasBauteil As Boolean = iQNBKBNet.HasBauteil
        Dim bHasLos As Boolean = iQNBKBNet.HasLos

        Dim iHstKoBKBNetDetail As New Hashtable
        ' The source fills the hashtable with the details that match its filter for the given
        ' mode, and only its Values are read. Hashtable order is not the tree order of the source,
        ' so details appended to the same target parent may end up in a different order than in
        ' the source.
        iQNBKBNet.getAllBKBNetDetail_ErrechnetFalse_WertNotNull_ELEPOS(parGPSCHAETZorGPBUDGET, iHstKoBKBNetDetail)


        Dim testcol As New Collection

        ' Each detail is handled on its own. A detail that is skipped or cannot be placed does not
        ' stop the loop.
        For Each iKoBKBNetDetail As cKoBKBNetDetail In iHstKoBKBNetDetail.Values


            ' A relevant detail gets exactly one of these five flags. DINNR gives bDinNr. FRENR
            ' gives bPosRek when FRENRTyp is "POSITION" and bFreiNr otherwise, including when
            ' FRENRTyp is Nothing. ELENR of type "POSITION" gives bEleO, and any other embedded
            ' ELENR gives bEleR.
            Dim bRelevant As Boolean = True
            Dim bPosRek As Boolean = False
            Dim bEleO As Boolean = False
            Dim bEleR As Boolean = False
            Dim bDinNr As Boolean = False
            Dim bFreiNr As Boolean = False


            ' Details with any other Kennung are skipped, as are ELENR entries that are neither of
            ' type POSITION nor embedded. An ELENR that is both a POSITION and embedded counts as
            ' bEleO, because the POSITION test runs first below.
            If Not (iKoBKBNetDetail.Kennung = "DINNR" _
                Or iKoBKBNetDetail.Kennung = "FRENR" _
                Or (iKoBKBNetDetail.Kennung = "ELENR" AndAlso iKoBKBNetDetail.ELENRTyp = "POSITION") _
                Or (iKoBKBNetDetail.Kennung = "ELENR" AndAlso iKoBKBNetDetail.ELEEingebunden = True)) Then

                bRelevant = False

            Else
                If iKoBKBNetDetail.Kennung = "DINNR" Then
                    bDinNr = True
                ElseIf iKoBKBNetDetail.Kennung = "FRENR" Then
                    If Not iKoBKBNetDetail.FRENRTyp Is Nothing Then
                        If iKoBKBNetDetail.FRENRTyp = "POSITION" Then
                            bPosRek = True
                        Else
                            bFreiNr = True
                        End If
                    Else
                        bFreiNr = True
                    End If

                ElseIf iKoBKBNetDetail.Kennung = "ELENR" Then
                    If iKoBKBNetDetail.ELENRTyp = "POSITION" Then
                        bEleO = True
                    ElseIf iKoBKBNetDetail.ELEEingebunden = True Then
                        bEleR = True
                    End If


                End If


            End If

            ' Jumping to the label just before Next works like Continue For.
            If bRelevant = False Then GoTo lblContinueWithNexteDetail

            Dim iKoBKBNetDetailParent As cKoBKBNetDetail = iKoBKBNetDetail
            If bPosRek = True Or bEleO = True Or bDinNr = True Or bFreiNr = True Or bEleR = True Then

                ' Embedded elements are copied in exactly one form. When resolving, embedding
                ' entries (bEleR) are dropped and their element positions (bEleO) are copied one
                ' by one. When not resolving, element positions are dropped and each embedding
                ' entry is later copied as a whole branch with copyAst.
                If parElementeAufloesen = True Then

                    'Elemente eingebunden werden aufgelöst. Also hier weiter
                    If bEleR = True Then GoTo lblContinueWithNexteDetail
                Else

                    'Elemente eingebunden werden nicht aufgelöst. Also hier diese Überspringen
                    If bEleO = True Then GoTo lblContinueWithNexteDetail

                End If


                Dim sKGDIN As String = ""

                ' Takes the source detail's number from the chosen property, e.g. DIN06Nr "330". A
                ' Nothing value becomes "" so that the catalogue comparison and the catch-all
                ' prefix further down work.
                Select Case parPropertyName
                    Case "DIN06Nr"

                        sKGDIN = iKoBKBNetDetailParent.DIN06Nr
                    Case "DIN18Nr"

                        sKGDIN = iKoBKBNetDetailParent.DIN18Nr
                    Case "LBNr"

                        sKGDIN = iKoBKBNetDetailParent.LBNr
                    Case "DINFreiNr"

                        sKGDIN = iKoBKBNetDetailParent.DINFreiNr

                End Select

                If sKGDIN Is Nothing Then sKGDIN = ""

                Dim lKoKostenGrpDetailID As Long = 0
                ' The first catalogue entry whose DINNummer equals the number exactly wins; there
                ' is no trimming. An empty sKGDIN matches only an entry with an empty DINNummer.
                ' If nothing matches, the ID stays 0 and the detail goes to the catch-all branch.
                For Each iKoKostenGrpDetail As cKoKostenGrpDetail In iKoKostenGrpHead.KoKostenGrpDetailCol
                    If sKGDIN = iKoKostenGrpDetail.DINNummer Then
                        lKoKostenGrpDetailID = iKoKostenGrpDetail.ID
                        Exit For
                    End If
                Next

                If lKoKostenGrpDetailID <> 0 Then

                    ' The search starts at the root node of the target tree. If no Los or Bauteil
                    ' child matches the numbers from GetLosNr_BTNr, the search stays at the node
                    ' reached so far, and the cost group is created one level higher.
                    Dim iTreeNodeKG As TreeNode = iZNBKBNet.TvDetailTree.Nodes(0)
                    If bHasLos = True Or bHasBauteil = True Then
                        Dim sLosNrOfQKgGrp As String = ""
                        Dim sBauteilNrOfQKgGrp As String = ""
                        iKoBKBNetDetailParent.GetLosNr_BTNr(sLosNrOfQKgGrp, sBauteilNrOfQKgGrp)
                        If bHasLos = True Then
                            ' Each Los child's Tag is read as a cKoBKBNetDetail, and its Nr is
                            ' compared with the source's Los number. For example, Los number "02"
                            ' selects the child whose detail Nr is "02".
                            For Each iTreeNodeLos As TreeNode In iTreeNodeKG.Nodes

                                Dim iKoBKBNetDetailLos As cKoBKBNetDetail = iTreeNodeLos.Tag
                                If sLosNrOfQKgGrp = iKoBKBNetDetailLos.Nr Then
                                    iTreeNodeKG = iTreeNodeLos
                                    Exit For
                                End If
                            Next
                        End If

                        If bHasBauteil = True Then

                            ' The Bauteil search runs below the Los node if one was found, and
                            ' otherwise below the root.
                            For Each iTreeNodeBt As TreeNode In iTreeNodeKG.Nodes

                                Dim iKoBKBNetDetailBt As cKoBKBNetDetail = iTreeNodeBt.Tag

                                If sBauteilNrOfQKgGrp = iKoBKBNetDetailBt.Nr Then
                                    iTreeNodeKG = iTreeNodeBt
                                    Exit For
                                End If
                            Next

                        End If
                    End If


                    Dim iNewKoBKBNetDetailKG As cKoBKBNetDetail = Nothing

                    ' The first character of the node Name is dropped and the rest is read as the
                    ' parent's number, so a name like "X42" gives 42. A name without a numeric
                    ' tail makes CInt throw. The cost group is created under that node with the
                    ' matched number sKGDIN.
                    iNewKoBKBNetDetailKG = iZNBKBNet.insKostengruppeByNr(iKoKostenGrpHead, CInt(iTreeNodeKG.Name.Substring(1)), sKGDIN)


                    ' If no cost group comes back, the detail is skipped silently; the catch-all
                    ' group is not used as a fallback in that case.
                    If Not iNewKoBKBNetDetailKG Is Nothing Then


                        'einfügen kg vor
                        Dim dGpSchaetz As Decimal = New Decimal
                        Dim dEP As Decimal = New Decimal
                        Dim dMenge As Double = 0


                        ' The source detail's text-source collection is passed to each insPosition
                        ' call below; copyAst does not receive it.
                        Dim c As Collection = iKoBKBNetDetailParent.GetCollectionOfTextQuellen


                        ' Position copies, planning positions and embedding entries take
                        ' GPSchaetz, EP and Menge from the source. Element positions use ELEPreis
                        ' and ELEMenge and leave dGpSchaetz at zero, so the total write-back at
                        ' the end never applies to them.
                        If bPosRek = True Or bDinNr = True Or bFreiNr = True Or bEleR = True Then

                            dGpSchaetz = iKoBKBNetDetailParent.GPSchaetz
                            dEP = iKoBKBNetDetailParent.EP
                            dMenge = iKoBKBNetDetailParent.Menge

                        ElseIf bEleO = True Then
                            dEP = iKoBKBNetDetailParent.ELEPreis
                            dMenge = iKoBKBNetDetailParent.ELEMenge


                        End If


                        Dim iNewKoBKBNetDetail As cKoBKBNetDetail = Nothing

                        ' The child with the highest LfdNr under the new cost group becomes the
                        ' predecessor, and its next neighbour the successor, so the new entry goes
                        ' directly after the last child. With no children, both IDs stay 0.
                        If bPosRek = True Or bEleO = True Then
                            Dim iPreviousKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetDetailWithMAXLfdNrOfParent(iNewKoBKBNetDetailKG)
                            Dim lPreviousDetailID As Integer = 0
                            Dim lNextID As Integer = 0
                            If Not iPreviousKoBKBNetDetail Is Nothing Then
                                lPreviousDetailID = iPreviousKoBKBNetDetail.ID
                                Dim iNextKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetNachbarNext(iPreviousKoBKBNetDetail)
                                If Not iNextKoBKBNetDetail Is Nothing Then
                                    lNextID = iNextKoBKBNetDetail.ID
                                End If

                            End If


                            ' The factor starts as the detail's own EPFaktor. For element
                            ' positions, a factor other than 1 on the embedding ELENR parent
                            ' replaces it: own 1.0 with parent 1.15 gives 1.15, while a parent at
                            ' 1 keeps the own factor.
                            Dim dEPFaktor As Double = iKoBKBNetDetailParent.EPFaktor
                            If bEleO = True Then
                                Dim iKoBKBNetDetailELEN As cKoBKBNetDetail
                                iKoBKBNetDetailELEN = iKoBKBNetDetailParent.GetParentELENReingebunden
                                If Not iKoBKBNetDetailELEN Is Nothing Then
                                    If iKoBKBNetDetailELEN.EPFaktor <> 1 Then
                                        dEPFaktor = iKoBKBNetDetailELEN.EPFaktor
                                    End If
                                End If

                                If dEPFaktor <> 1 AndAlso Not iKoBKBNetDetailELEN Is Nothing Then dEPFaktor = iKoBKBNetDetailELEN.EPFaktor

                            End If

                            ' The new position copies the description, long text, text source, all
                            ' classification numbers and the recursive type from the source, and
                            ' uses the price, quantity and factor chosen above.
                            iNewKoBKBNetDetail = iZNBKBNet.insPosition( _
                                                            iNewKoBKBNetDetailKG.ID, _
                                                            lPreviousDetailID, _
                                                            lNextID, _
                                                            "", _
                                                            iKoBKBNetDetailParent.Bezeichnung, _
                                                            iKoBKBNetDetailParent.Langtext, _
                                                            iKoBKBNetDetailParent.LBNr, _
                                                            iKoBKBNetDetailParent.TextQuelle, _
                                                            iKoBKBNetDetailParent.DIN81Nr, _
                                                            iKoBKBNetDetailParent.DIN93Nr, _
                                                            iKoBKBNetDetailParent.DIN06Nr, _
                                                            iKoBKBNetDetailParent.DIN18Nr, _
                                                            iKoBKBNetDetailParent.AKSNr, _
                                                            iKoBKBNetDetailParent.DINFreiNr, _
                                                            dEP, _
                                                            iKoBKBNetDetailParent.Dimension, _
                                                            dMenge, _
                                                            iKoBKBNetDetailParent.PosTypRekursiv, _
                                                            c, _
                                                            dEPFaktor, _
                                                            0)

                            ' The source's quantity records are copied to the new position's
                            ' KSDETAIL rows. If that succeeds, the position is marked MengeKZ and
                            ' saved again so the mark is stored.
                            If iKoBKBNetDetailParent.MassenKopieren(iNewKoBKBNetDetail.FullDatabaseName, "KSDETAIL", iNewKoBKBNetDetail.ID, iNewKoBKBNetDetail.KoBKBNetParent.ProjektID, iNewKoBKBNetDetail.KoBKBNetParent.ID) = True Then
                                iNewKoBKBNetDetail.MengeKZ = True
                                iNewKoBKBNetDetail.Speichern()
                            End If

                        ElseIf bEleR = True Then
                            ' Embedding entries are copied as a complete branch from the source
                            ' structure and attached below the new cost group, after its last
                            ' child.
                            Dim iPreviousKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetDetailWithMAXLfdNrOfParent(iNewKoBKBNetDetailKG)
                            Dim lPreviousDetailID As Integer = 0
                            Dim lNextID As Integer = 0
                            If Not iPreviousKoBKBNetDetail Is Nothing Then
                                lPreviousDetailID = iPreviousKoBKBNetDetail.ID
                                Dim iNextKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetNachbarNext(iPreviousKoBKBNetDetail)
                                If Not iNextKoBKBNetDetail Is Nothing Then
                                    lNextID = iNextKoBKBNetDetail.ID
                                End If

                            End If

                            Dim dEPFaktor As Double = iKoBKBNetDetailParent.EPFaktor

                            iNewKoBKBNetDetail = iQNBKBNet.copyAst(iKoBKBNetDetailParent, iNewKoBKBNetDetailKG, lPreviousDetailID, lNextID, False, True)

                        Else
                            ' Planning positions (DINNR, and FRENR entries not of type POSITION)
                            ' work on local copies of all numbers. This lets one field be filled
                            ' without changing the source detail.
                            Dim sLBNR As String = iKoBKBNetDetailParent.LBNr
                            Dim sDIN06NR As String = iKoBKBNetDetailParent.DIN06Nr
                            Dim sDIN18NR As String = iKoBKBNetDetailParent.DIN18Nr
                            Dim sDIN93NR As String = iKoBKBNetDetailParent.DIN93Nr
                            Dim sDIN81NR As String = iKoBKBNetDetailParent.DIN81Nr
                            Dim sAKSNR As String = iKoBKBNetDetailParent.AKSNr
                            Dim sDINFREINR As String = iKoBKBNetDetailParent.DINFreiNr

                            ' For a DINNR detail, its own Nr goes into the number field that
                            ' matches the source classification (LB, DIN06, DIN93, DIN81, AKS,
                            ' otherwise DINFreiNr), but only if that field is Nothing or blank. An
                            ' existing value is kept by jumping past the assignment. For example,
                            ' with source "DIN06", an empty DIN06Nr and Nr "330", sDIN06NR becomes
                            ' "330"; a "DIN18" source falls into Case Else and fills DINFreiNr.
                            If bDinNr = True Then
                                Select Case iQNBKBNet.NachLBoderDIN
                                    Case "LB"
                                        If Not sLBNR Is Nothing Then
                                            If sLBNR.Trim <> "" Then GoTo lblNichtZuordenbareKG
                                        End If
                                        sLBNR = iKoBKBNetDetailParent.Nr
                                    Case "DIN06"
                                        If Not sDIN06NR Is Nothing Then
                                            If sDIN06NR.Trim <> "" Then GoTo lblNichtZuordenbareKG
                                        End If
                                        sDIN06NR = iKoBKBNetDetailParent.Nr

                                    Case "DIN93"
                                        If Not sDIN93NR Is Nothing Then
                                            If sDIN93NR.Trim <> "" Then GoTo lblNichtZuordenbareKG
                                        End If
                                        sDIN93NR = iKoBKBNetDetailParent.Nr

                                    Case "DIN81"
                                        If Not sDIN81NR Is Nothing Then
                                            If sDIN81NR.Trim <> "" Then GoTo lblNichtZuordenbareKG
                                        End If
                                        sDIN81NR = iKoBKBNetDetailParent.Nr

                                    Case "AKS"
                                        If Not sAKSNR Is Nothing Then
                                            If sAKSNR.Trim <> "" Then GoTo lblNichtZuordenbareKG
                                        End If
                                        sAKSNR = iKoBKBNetDetailParent.Nr

                                    Case Else
                                        'kein Zuordenbare Kg 
                                        If Not sDINFREINR Is Nothing Then
                                            If sDINFREINR.Trim <> "" Then GoTo lblNichtZuordenbareKG
                                        End If
                                        sDINFREINR = iKoBKBNetDetailParent.Nr
                                End Select
                            End If


' Both the filled case and the kept-value case continue here, and FRENR planning positions reach
' this point with their numbers unchanged.
lblNichtZuordenbareKG:

                            ' The description is the translated text for "<PLANUNG>", then the
                            ' source Nr in parentheses, then the source description. An empty or
                            ' missing unit becomes "psch".
                            Dim sBezeichnung As String = ModAllgTranNet.Trt("<PLANUNG>") & " (" & iKoBKBNetDetailParent.Nr & ") " & iKoBKBNetDetailParent.Bezeichnung
                            Dim sDimension As String = iKoBKBNetDetailParent.Dimension
                            If sDimension Is Nothing Then sDimension = ""
                            If sDimension.Trim = "" Then sDimension = "psch"

                            Dim iPreviousKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetDetailWithMAXLfdNrOfParent(iNewKoBKBNetDetailKG)
                            Dim lPreviousDetailID As Integer = 0
                            Dim lNextID As Integer = 0
                            If Not iPreviousKoBKBNetDetail Is Nothing Then
                                lPreviousDetailID = iPreviousKoBKBNetDetail.ID
                                Dim iNextKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetNachbarNext(iPreviousKoBKBNetDetail)
                                If Not iNextKoBKBNetDetail Is Nothing Then
                                    lNextID = iNextKoBKBNetDetail.ID
                                End If

                            End If

                            ' Planning positions in a matched cost group always get factor 1,
                            ' unlike the catch-all branch, which keeps the source's EPFaktor.
                            Dim dEPFaktor As Double = 1

                            iNewKoBKBNetDetail = iZNBKBNet.insPosition( _
                                                                        iNewKoBKBNetDetailKG.ID, _
                                                                        lPreviousDetailID, _
                                                                        lNextID, _
                                                                        "", _
                                                                        sBezeichnung, _
                                                                        iKoBKBNetDetailParent.Langtext, _
                                                                        sLBNR, _
                                                                        iKoBKBNetDetailParent.TextQuelle, _
                                                                        sDIN81NR, _
                                                                        sDIN93NR, _
                                                                        sDIN06NR, _
                                                                        sDIN18NR, _
                                                                        sAKSNR, _
                                                                        sDINFREINR, _
                                                                        dEP, _
                                                                        sDimension, _
                                                                        dMenge, _
                                                                        iKoBKBNetDetailParent.PosTypRekursiv, _
                                                                        c, _
                                                                        dEPFaktor, _
                                                                        0)

                        End If


                        ' When price or quantity is zero, a nonzero source GPSchaetz is set on the
                        ' new entry directly and saved. For example, Menge 0, EP 0 and GPSchaetz
                        ' 5000 gives the new entry GPSchaetz 5000. When both are nonzero, the
                        ' source total is not copied.
                        If dMenge = 0 OrElse dEP = 0 Then
                            If dGpSchaetz <> 0 Then
                                iNewKoBKBNetDetail.GPSchaetz = dGpSchaetz
                                iNewKoBKBNetDetail.Speichern()
                            End If
                        End If
                    End If
                Else
                    'KG-Nummer nicht vorhanden, dann Frei einfügen
                    Dim iTreeNodeKG As TreeNode = iZNBKBNet.TvDetailTree.Nodes(0)
                    ' This is the same Los and Bauteil descent as in the matched branch, so the
                    ' catch-all group sits where the cost group would have been.
                    If bHasLos = True Or bHasBauteil = True Then
                        Dim sLosNrOfQKgGrp As String = ""
                        Dim sBauteilNrOfQKgGrp As String = ""
                        iKoBKBNetDetailParent.GetLosNr_BTNr(sLosNrOfQKgGrp, sBauteilNrOfQKgGrp)
                        If bHasLos = True Then
                            For Each iTreeNodeLos As TreeNode In iTreeNodeKG.Nodes

                                Dim iKoBKBNetDetailLos As cKoBKBNetDetail = iTreeNodeLos.Tag
                                If sLosNrOfQKgGrp = iKoBKBNetDetailLos.Nr Then
                                    iTreeNodeKG = iTreeNodeLos
                                    Exit For
                                End If
                            Next
                        End If

                        If bHasBauteil = True Then

                            For Each iTreeNodeBt As TreeNode In iTreeNodeKG.Nodes

                                Dim iKoBKBNetDetailBt As cKoBKBNetDetail = iTreeNodeBt.Tag

                                If sBauteilNrOfQKgGrp = iKoBKBNetDetailBt.Nr Then
                                    iTreeNodeKG = iTreeNodeBt
                                    Exit For
                                End If
                            Next

                        End If
                    End If

                    Dim iKoBKBNetDetailFrei As cKoBKBNetDetail = Nothing

                    ' The catch-all group's number is "_" plus the unmatched number, e.g. "_330",
                    ' or "_???" when the detail has no number. The condition parses as (sKGDIN =
                    ' "") = False, meaning "not empty".
                    Dim sKGDINPrefix As String = "_???"
                    If sKGDIN = "" = False Then sKGDINPrefix = "_" & sKGDIN
                    ' Only the direct children of the node's detail are searched for an existing
                    ' catch-all group with that number. A group under another Los or Bauteil is
                    ' therefore not reused, and a separate one is created there.
                    Dim cKGDetailChild As Collection = iZNBKBNet.getAllDirectChildsBKBNetDetail(iTreeNodeKG.Tag)
                    Dim iKoBKBNetDetailKG_UnZuor As cKoBKBNetDetail = Nothing
                    For Each iKoBKBNetDetailKG As cKoBKBNetDetail In cKGDetailChild
                        If iKoBKBNetDetailKG.Nr = sKGDINPrefix Then
                            iKoBKBNetDetailKG_UnZuor = iKoBKBNetDetailKG
                            Exit For
                        End If
                    Next


                    If iKoBKBNetDetailKG_UnZuor Is Nothing Then
                        'nicht zuordnebare KG einfügen

                        Dim sKG_UnZuor As String = ModAllgTranNet.Trt("Nicht zuordenbare Positionen")
                        ' If no such group exists, it is created under the node's number with the
                        ' translated label "Nicht zuordenbare Positionen". If the result is
                        ' Nothing, the detail is left uncopied.
                        iKoBKBNetDetailKG_UnZuor = iZNBKBNet.insFreierEintrag(CInt(iTreeNodeKG.Name.Substring(1)), sKGDINPrefix, sKG_UnZuor)
                    End If

                    If Not iKoBKBNetDetailKG_UnZuor Is Nothing Then
                        'einfügen kg vor
                        Dim dGpSchaetz As Decimal = New Decimal
                        Dim dEP As Decimal = New Decimal
                        Dim dMenge As Double = 0


                        Dim c As Collection = iKoBKBNetDetailParent.GetCollectionOfTextQuellen


                        ' Unlike the matched branch, the source EPFaktor is kept here for every
                        ' non-element kind, including the planning positions built at the end.
                        Dim dEPFaktor As Double = 1

                        If bPosRek = True Or bDinNr = True Or bFreiNr = True Or bEleR = True Then

                            dGpSchaetz = iKoBKBNetDetailParent.GPSchaetz
                            dEP = iKoBKBNetDetailParent.EP
                            dMenge = iKoBKBNetDetailParent.Menge
                            dEPFaktor = iKoBKBNetDetailParent.EPFaktor

                        ElseIf bEleO = True Then
                            dEP = iKoBKBNetDetailParent.ELEPreis
                            dMenge = iKoBKBNetDetailParent.ELEMenge
                            dEPFaktor = 1

                            ' For element positions, the factor stays 1 unless the embedding ELENR
                            ' parent carries a factor other than 1.
                            Dim iKoBKBNetDetailELEN As cKoBKBNetDetail
                            iKoBKBNetDetailELEN = iKoBKBNetDetailParent.GetParentELENReingebunden
                            If Not iKoBKBNetDetailELEN Is Nothing Then
                                If iKoBKBNetDetailELEN.EPFaktor <> 1 Then
                                    dEPFaktor = iKoBKBNetDetailELEN.EPFaktor
                                End If
                            End If

                            If dEPFaktor <> 1 Then dEPFaktor = iKoBKBNetDetailELEN.EPFaktor

                        End If

                        Dim iNewKoBKBNetDetail As cKoBKBNetDetail = Nothing


                        ' Position copies and element positions are appended after the last child
                        ' of the catch-all group, and then their quantity records are copied as in
                        ' the matched branch.
                        If bPosRek = True Or bEleO = True Then
                            Dim iPreviousKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetDetailWithMAXLfdNrOfParent(iKoBKBNetDetailKG_UnZuor)
                            Dim lPreviousDetailID As Integer = 0
                            Dim lNextID As Integer = 0
                            If Not iPreviousKoBKBNetDetail Is Nothing Then
                                lPreviousDetailID = iPreviousKoBKBNetDetail.ID
                                Dim iNextKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetNachbarNext(iPreviousKoBKBNetDetail)
                                If Not iNextKoBKBNetDetail Is Nothing Then
                                    lNextID = iNextKoBKBNetDetail.ID
                                End If

                            End If

                            iNewKoBKBNetDetail = iZNBKBNet.insPosition( _
                                                            iKoBKBNetDetailKG_UnZuor.ID, _
                                                            lPreviousDetailID, _
                                                            lNextID, _
                                                            "", _
                                                            iKoBKBNetDetailParent.Bezeichnung, _
                                                            iKoBKBNetDetailParent.Langtext, _
                                                            iKoBKBNetDetailParent.LBNr, _
                                                            iKoBKBNetDetailParent.TextQuelle, _
                                                            iKoBKBNetDetailParent.DIN81Nr, _
                                                            iKoBKBNetDetailParent.DIN93Nr, _
                                                            iKoBKBNetDetailParent.DIN06Nr, _
                                                            iKoBKBNetDetailParent.DIN18Nr, _
                                                            iKoBKBNetDetailParent.AKSNr, _
                                                            iKoBKBNetDetailParent.DINFreiNr, _
                                                            dEP, _
                                                            iKoBKBNetDetailParent.Dimension, _
                                                            dMenge, _
                                                            iKoBKBNetDetailParent.PosTypRekursiv, _
                                                            c, _
                                                            dEPFaktor, _
                                                            0)

                            If iKoBKBNetDetailParent.MassenKopieren(iNewKoBKBNetDetail.FullDatabaseName, "KSDETAIL", iNewKoBKBNetDetail.ID, iNewKoBKBNetDetail.KoBKBNetParent.ProjektID, iNewKoBKBNetDetail.KoBKBNetParent.ID) = True Then
                                iNewKoBKBNetDetail.MengeKZ = True
                                iNewKoBKBNetDetail.Speichern()
                            End If

                        ElseIf bEleR = True Then
                            ' Embedding entries are copied as whole branches under the catch-all
                            ' group, after its last child.
                            Dim iPreviousKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetDetailWithMAXLfdNrOfParent(iKoBKBNetDetailKG_UnZuor)
                            Dim lPreviousDetailID As Integer = 0
                            Dim lNextID As Integer = 0
                            If Not iPreviousKoBKBNetDetail Is Nothing Then
                                lPreviousDetailID = iPreviousKoBKBNetDetail.ID
                                Dim iNextKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetNachbarNext(iPreviousKoBKBNetDetail)
                                If Not iNextKoBKBNetDetail Is Nothing Then
                                    lNextID = iNextKoBKBNetDetail.ID
                                End If

                            End If

                            iNewKoBKBNetDetail = iQNBKBNet.copyAst(iKoBKBNetDetailParent, iKoBKBNetDetailKG_UnZuor, lPreviousDetailID, lNextID, False, True)
                        Else

                            Dim sLBNR As String = iKoBKBNetDetailParent.LBNr
                            Dim sDIN06NR As String = iKoBKBNetDetailParent.DIN06Nr
                            Dim sDIN18NR As String = iKoBKBNetDetailParent.DIN18Nr
                            Dim sDIN93NR As String = iKoBKBNetDetailParent.DIN93Nr
                            Dim sDIN81NR As String = iKoBKBNetDetailParent.DIN81Nr
                            Dim sAKSNR As String = iKoBKBNetDetailParent.AKSNr
                            Dim sDINFREINR As String = iKoBKBNetDetailParent.DINFreiNr


                            ' The same fill-if-blank rule applies here: only a DINNR detail writes
                            ' its own Nr into the empty number field of the source classification.
                            If bDinNr = True Then
                                Select Case iQNBKBNet.NachLBoderDIN
                                    Case "LB"
                                        If Not sLBNR Is Nothing Then
                                            If sLBNR.Trim <> "" Then GoTo lblNichtZuordenbarenDetail
                                        End If
                                        sLBNR = iKoBKBNetDetailParent.Nr
                                    Case "DIN06"
                                        If Not sDIN06NR Is Nothing Then
                                            If sDIN06NR.Trim <> "" Then GoTo lblNichtZuordenbarenDetail
                                        End If
                                        sDIN06NR = iKoBKBNetDetailParent.Nr

                                    Case "DIN93"
                                        If Not sDIN93NR Is Nothing Then
                                            If sDIN93NR.Trim <> "" Then GoTo lblNichtZuordenbarenDetail
                                        End If
                                        sDIN93NR = iKoBKBNetDetailParent.Nr

                                    Case "DIN81"
                                        If Not sDIN81NR Is Nothing Then
                                            If sDIN81NR.Trim <> "" Then GoTo lblNichtZuordenbarenDetail
                                        End If
                                        sDIN81NR = iKoBKBNetDetailParent.Nr

                                    Case "AKS"
                                        If Not sAKSNR Is Nothing Then
                                            If sAKSNR.Trim <> "" Then GoTo lblNichtZuordenbarenDetail
                                        End If
                                        sAKSNR = iKoBKBNetDetailParent.Nr

                                    Case Else
                                        'kein Zuordenbare Kg 
                                        If Not sDINFREINR Is Nothing Then
                                            If sDINFREINR.Trim <> "" Then GoTo lblNichtZuordenbarenDetail
                                        End If
                                        sDINFREINR = iKoBKBNetDetailParent.Nr
                                End Select
                            End If
lblNichtZuordenbarenDetail:

                            ' The description prefix and the "psch" default are the same as in the
                            ' matched branch, but the factor set above is used instead of 1.
                            Dim sBezeichnung As String = ModAllgTranNet.Trt("<PLANUNG>") & " (" & iKoBKBNetDetailParent.Nr & ") " & iKoBKBNetDetailParent.Bezeichnung
                            Dim sDimension As String = iKoBKBNetDetailParent.Dimension
                            If sDimension Is Nothing Then sDimension = ""
                            If sDimension.Trim = "" Then sDimension = "psch"

                            Dim iPreviousKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetDetailWithMAXLfdNrOfParent(iKoBKBNetDetailKG_UnZuor)
                            Dim lPreviousDetailID As Integer = 0
                            Dim lNextID As Integer = 0
                            If Not iPreviousKoBKBNetDetail Is Nothing Then
                                lPreviousDetailID = iPreviousKoBKBNetDetail.ID
                                Dim iNextKoBKBNetDetail As cKoBKBNetDetail = iZNBKBNet.GetNachbarNext(iPreviousKoBKBNetDetail)
                                If Not iNextKoBKBNetDetail Is Nothing Then
                                    lNextID = iNextKoBKBNetDetail.ID
                                End If

                            End If

                            iNewKoBKBNetDetail = iZNBKBNet.insPosition( _
                                                                        iKoBKBNetDetailKG_UnZuor.ID, _
                                                                        lPreviousDetailID, _
                                                                        lNextID, _
                                                                        "", _
                                                                        sBezeichnung, _
                                                                        iKoBKBNetDetailParent.Langtext, _
                                                                        sLBNR, _
                                                                        iKoBKBNetDetailParent.TextQuelle, _
                                                                        sDIN81NR, _
                                                                        sDIN93NR, _
                                                                        sDIN06NR, _
                                                                        sDIN18NR, _
                                                                        sAKSNR, _
                                                                        sDINFREINR, _
                                                                        dEP, _
                                                                        sDimension, _
                                                                        dMenge, _
                                                                        iKoBKBNetDetailParent.PosTypRekursiv, _
                                                                        c, _
                                                                        dEPFaktor, _
                                                                        0)

                        End If

                        ' This is the same total write-back as in the matched branch: a nonzero
                        ' GPSchaetz is kept whenever price or quantity is zero.
                        If dMenge = 0 OrElse dEP = 0 Then
                            If dGpSchaetz <> 0 Then
                                iNewKoBKBNetDetail.GPSchaetz = dGpSchaetz
                                iNewKoBKBNetDetail.Speichern()
                            End If
                        End If

                    End If
                End If


            End If
' Skipped details and details whose placement ends without inserting anything jump here and go on
' with the next detail.
lblContinueWithNexteDetail:

        Next

' This is the single exit for an unknown property name or a missing catalogue, and the normal end
' after the loop.
lblFertig:


    End Sub

#End Region


End Class
