' Copies, collects and regroups the detail entries of a cost plan, which are held both in
' KoBKBNetDetailCol (keyed "D" plus ID) and in a TreeNode tree whose node Tags carry the same
' detail objects. copyAstRekursiv clones a source node and its subtree under a target node. It
' sets new running and item numbers only for the entry the caller picked, and it converts prices
' when the source and target nets differ in gross/net mode. The collector methods fill a Hashtable
' passed in by the caller or return a Collection. Some walk the tree, some scan the dictionary and
' one queries the database. insLos inserts a lot entry under a PRONR entry, moves existing entries
' beneath it, rebuilds the tree and recalculates both totals through NewCalcByColl.
Imports Qualevia.AldeTra.BPMassen
Imports mdlBP7DB
Imports Qualevia.Allgemein.BPSearchDialogNET


Imports Qualevia.AldeTra.BPStrukturIdReturn
Imports System.Runtime.CompilerServices
Imports GaebToolBoxV330
Imports System.Math
Imports Qualevia.Allgemein.DB
Imports BPBKBNetDetail_SchnittstellenExtern_VBNET

Partial Public Class cKoBKBNet
    Inherits cBaseBKBNet

#Region "Collection KoBKBNetDetailCol"

    ''' <summary>
    ''' Copies the detail on parNodeQuelle as a new child of the detail on parNodeZiel and adds it
    ''' to the target's net. It then calls itself for each source child under the new node, so the
    ''' whole subtree is copied depth-first. Returns the new detail, or Nothing when parNurStruktur
    ''' is set and the source is a DINNR entry; in that case the DINNR entry's children are skipped
    ''' too. Recursive calls pass 0 for both neighbour IDs, empty lot numbers and
    ''' parRecursivAufgerufen = True.
    ''' </summary>
    Private Function copyAstRekursiv(ByVal parNewLOSbzwBTNr As String, ByVal parNewLOSbzwBTBez As String,
                            ByVal parNodeQuelle As TreeNode, ByVal parNodeZiel As TreeNode,
                            ByVal parPrecessorBKBNetDetailID As Integer, ByVal parSuccessorBKBNetDetailID As Integer,
                            ByVal parNurStruktur As Boolean,
                            ByVal parRecursivAufgerufen As Boolean,
                            ByVal parUeberschreibePropertiesWennDa As Boolean,
                            ByVal parMitAufmass As Boolean) As cKoBKBNetDetail

        Dim locKoautNeu As cKoBKBNetDetail = Nothing
        Dim locKoautQuell As cKoBKBNetDetail = CType(parNodeQuelle.Tag, cKoBKBNetDetail)
        Dim locKoautZiel As cKoBKBNetDetail = CType(parNodeZiel.Tag, cKoBKBNetDetail)

        Dim locNewBruttoFlag As Boolean = False
        Dim locOldBruttoFlag As Boolean = False
        ' Conversion is needed only when both nets are known and their BruttoFlag values differ.
        ' locOldBruttoFlag then holds the target's flag, so True means source values are turned
        ' into gross values and False into net values.
        Dim locKoBKBNetQuell As cKoBKBNet = locKoautQuell.KoBKBNetParent
        Dim locKoBKBNetZiel As cKoBKBNet = locKoautZiel.KoBKBNetParent
        If locKoBKBNetQuell IsNot Nothing AndAlso locKoBKBNetZiel IsNot Nothing Then
            locNewBruttoFlag = locKoBKBNetQuell.BruttoFlag <> locKoBKBNetZiel.BruttoFlag
            If locNewBruttoFlag Then
                locOldBruttoFlag = locKoBKBNetZiel.BruttoFlag
            End If
        End If

        If parNurStruktur AndAlso locKoautQuell.Kennung = "DINNR" Then
            'do nothing
        Else
            ' Lets the UI process pending messages during long recursive copies, so event handlers
            ' may run at this point.
            Application.DoEvents()

            locKoautNeu = New cKoBKBNetDetail
            ' The new entry takes its database, KoID, net and parent from the target and sits one
            ' HierStufe below it; a target at level 2 gives level 3.
            locKoautNeu.FullDatabaseName = locKoautZiel.FullDatabaseName
            locKoautNeu.KoID = locKoautZiel.KoID
            locKoautNeu.KoBKBNetParent = locKoautZiel.KoBKBNetParent
            locKoautNeu.ParentID = locKoautZiel.ID
            locKoautNeu.HierStufe = locKoautZiel.HierStufe + 1

            locKoautNeu.Kennung = locKoautQuell.Kennung
            Dim locNr As String = locKoautQuell.Nr
            Dim locBez As String = locKoautQuell.Bezeichnung

            locKoautNeu.Menge = locKoautQuell.Menge
            ' MengeKZ is set only when measurements are copied and the source is a position or an
            ' integrated element with the flag set. The matching measurement rows are copied after
            ' the entry has been added.
            If parMitAufmass AndAlso (locKoautQuell.DetailIsPOSITION Or locKoautQuell.ELEEingebunden) Then
                If locKoautQuell.MengeKZ Then
                    locKoautNeu.MengeKZ = locKoautQuell.MengeKZ
                End If
            End If

            locKoautNeu.Dimension = locKoautQuell.Dimension
            locKoautNeu.DimIsKenngroesse = locKoautQuell.DimIsKenngroesse
            locKoautNeu.EP = locKoautQuell.EP
            locKoautNeu.ProNr = locKoautQuell.ProNr
            ' The update time is set to the copy time rather than taken from the source.
            locKoautNeu.Aktualisierung = Now
            locKoautNeu.MWSt = locKoautQuell.MWSt
            locKoautNeu.FRENRTyp = locKoautQuell.FRENRTyp
            locKoautNeu.Langtext = locKoautQuell.Langtext
            locKoautNeu.LBNr = locKoautQuell.LBNr
            locKoautNeu.DIN81Nr = locKoautQuell.DIN81Nr
            locKoautNeu.DIN93Nr = locKoautQuell.DIN93Nr
            locKoautNeu.DIN06Nr = locKoautQuell.DIN06Nr
            locKoautNeu.DIN18Nr = locKoautQuell.DIN18Nr
            locKoautNeu.DINFreiNr = locKoautQuell.DINFreiNr
            locKoautNeu.AKSNr = locKoautQuell.AKSNr
            locKoautNeu.TextQuelle = locKoautQuell.TextQuelle
            locKoautNeu.PosTyp = locKoautQuell.PosTyp
            locKoautNeu.GPBudget = locKoautQuell.GPBudget
            locKoautNeu.GPBudgetErrechnet = locKoautQuell.GPBudgetErrechnet
            locKoautNeu.GPSchaetz = locKoautQuell.GPSchaetz
            locKoautNeu.GPSchaetzErrechnet = locKoautQuell.GPSchaetzErrechnet
            locKoautNeu.TextQuelleHistory = locKoautQuell.TextQuelleHistory

            ' locLfdNr starts as the source's running number and is replaced below only for
            ' positions and headings in the top-level call and for integrated ELENR entries.
            Dim locLfdNr As Double = locKoautQuell.LfdNr
            Dim locLfdNrNeu As Double = locLfdNr

            If locKoautQuell.DetailIsPOSITION OrElse locKoautQuell.DetailIsROOTELEMENT OrElse locKoautQuell.DetailIsUEBERSCHRIFT Then
                'lfdNr is only important, and new calculated, if movedetail is a single pos, ueberschrift, root
                Dim locPrecessorDetail As cKoBKBNetDetail = Nothing
                ' Neighbours are looked up in this net's KoBKBNetDetailCol under "D" & ID; an ID
                ' of 0 or less means there is no neighbour.
                If parPrecessorBKBNetDetailID > 0 Then locPrecessorDetail = CType(KoBKBNetDetailCol("D" & CStr(parPrecessorBKBNetDetailID)), cKoBKBNetDetail)
                Dim locSuccessorDetail As cKoBKBNetDetail = Nothing
                If parSuccessorBKBNetDetailID > 0 Then
                    locSuccessorDetail = CType(KoBKBNetDetailCol("D" & CStr(parSuccessorBKBNetDetailID)), cKoBKBNetDetail)
                    If locSuccessorDetail IsNot Nothing Then
                        ' A hierarchy entry as successor gives no upper bound, so it is treated as
                        ' absent.
                        If locSuccessorDetail.DetailIsHIERARCHIE Then locSuccessorDetail = Nothing
                    End If
                End If
                ' Worked cases: no neighbours gives 1, a predecessor of 3 alone gives 4, a
                ' successor of 4 alone gives 2, and 3 with 4 gives 3.5, so an insertion falls
                ' between existing numbers without renumbering them. Except when the successor is
                ' KG or LB, a neighbour LfdNr of 0 falls back to half of
                ' GetMINDetailLfdNrOfParentNot0 for the target, or to 1 when that returns 0. In
                ' recursive calls both IDs are 0, so the value is 1.
                If locPrecessorDetail Is Nothing And locSuccessorDetail Is Nothing Then
                    locLfdNrNeu = 1
                ElseIf locPrecessorDetail IsNot Nothing AndAlso locSuccessorDetail Is Nothing Then
                    If locPrecessorDetail.LfdNr = 0 Then
                        Dim locLfdNrOfParent As Double = GetMINDetailLfdNrOfParentNot0(locKoautZiel)
                        If locLfdNrOfParent = 0 Then
                            locLfdNrNeu = 1
                        Else
                            locLfdNrNeu = locLfdNrOfParent / 2
                        End If
                    Else
                        locLfdNrNeu = locPrecessorDetail.LfdNr + 1
                    End If
                ElseIf locPrecessorDetail Is Nothing And locSuccessorDetail IsNot Nothing Then
                    If locSuccessorDetail.LfdNr = 0 Then
                        Dim locLfdNrOfParent As Double = GetMINDetailLfdNrOfParentNot0(locKoautZiel)
                        If locLfdNrOfParent = 0 Then
                            locLfdNrNeu = 1
                        Else
                            locLfdNrNeu = locLfdNrOfParent / 2
                        End If
                    Else
                        locLfdNrNeu = locSuccessorDetail.LfdNr / 2
                    End If
                ElseIf locPrecessorDetail IsNot Nothing And locSuccessorDetail IsNot Nothing Then
                    'Wenn SuccessorDetail KG oder LB ist, dann muss parallel die neue Position zum Precessor eingehelt werden (lfdNr von der neuen Position immer lfdNr von precessor + 1)
                    If locSuccessorDetail.DetailIsKGorLB OrElse locSuccessorDetail.DetailIsFREIEKGorLB Then
                        locLfdNrNeu = locPrecessorDetail.LfdNr + 1
                    Else
                        If locPrecessorDetail.LfdNr = 0 OrElse locSuccessorDetail.LfdNr = 0 Then
                            Dim locLfdNrOfParent As Double = GetMINDetailLfdNrOfParentNot0(locKoautZiel)
                            If locLfdNrOfParent = 0 Then
                                locLfdNrNeu = 1
                            Else
                                locLfdNrNeu = locLfdNrOfParent / 2
                            End If
                        Else
                            locLfdNrNeu = (locPrecessorDetail.LfdNr + locSuccessorDetail.LfdNr) / 2
                        End If
                    End If
                End If
            End If

            ' Only the entry the caller picked is renumbered. In recursive calls, positions and
            ' headings keep their source LfdNr and Nr, so the copied subtree keeps its internal
            ' numbering.
            If locKoautQuell.DetailIsPOSITION AndAlso Not parRecursivAufgerufen Then
                locLfdNr = locLfdNrNeu
                locNr = getHighestPosNrOfParent(locKoautZiel)
            ElseIf locKoautQuell.DetailIsUEBERSCHRIFT AndAlso Not parRecursivAufgerufen Then
                locLfdNr = locLfdNrNeu
                locNr = getHighestUeberschriftNrOfParent(locKoautZiel)
            ElseIf locKoautQuell.Kennung = "ELENR" And locKoautQuell.ELEEingebunden Then
                locLfdNr = locLfdNrNeu
                If Not parRecursivAufgerufen Then 'nummer nur von dier aufrufenden einzelpos errechnen, rekursive pos behalten ihre nummer
                    Dim locOldNr As String = locNr
                    Dim locHighestSubNr As Integer = -1
                    ' Scans the target's direct ELENR children whose Nr equals the source Nr or
                    ' starts with it plus "_", and the copy gets the highest numeric suffix plus
                    ' one. Example: for source "E1" and children "E1", "E1_2" and "E1_x", the
                    ' suffixes count as 0, 2 and -1, so the copy becomes "E1_3". With no match the
                    ' highest value stays -1 and Nr stays "E1". A child "E10" does not match
                    ' because the underscore is required.
                    Dim locKoBKBNetDetailColl As Collection = getAllDirectChildsBKBNetDetail(locKoautZiel)
                    For Each locKoBKBNetDetail As cKoBKBNetDetail In locKoBKBNetDetailColl
                        If locKoBKBNetDetail.Kennung = "ELENR" And (locKoBKBNetDetail.Nr = locOldNr Or locKoBKBNetDetail.Nr.StartsWith(locOldNr & "_")) Then
                            Dim locSubNr As Integer = 0
                            If locKoBKBNetDetail.Nr.Length > locOldNr.Length Then
                                ' The text after the source number and its underscore counts
                                ' only if it is an integer. A matching child without a
                                ' suffix counts as 0.
                                If Not Integer.TryParse(locKoBKBNetDetail.Nr.Substring(locOldNr.Length + 1), locSubNr) Then locSubNr = -1
                            End If
                            locHighestSubNr = Math.Max(locHighestSubNr, locSubNr)
                        End If
                    Next
                    If locHighestSubNr >= 0 Then locNr &= "_" & CStr(locHighestSubNr + 1)
                End If
            ElseIf locKoautQuell.Kennung = "LOSNR" Or locKoautQuell.Kennung = "BAUNR" Then
                ' Only the top-level call receives a replacement number or description. Recursive
                ' calls pass "", so nested lot or construction entries keep their own values, and
                ' an empty argument also leaves the source value.
                If parNewLOSbzwBTNr <> "" Then locNr = parNewLOSbzwBTNr
                If parNewLOSbzwBTBez <> "" Then locBez = parNewLOSbzwBTBez
            End If

            locKoautNeu.LfdNr = locLfdNr
            locKoautNeu.Nr = locNr
            locKoautNeu.Bezeichnung = locBez

            locKoautNeu.ELEEingebunden = locKoautQuell.ELEEingebunden
            locKoautNeu.ELEFaktor = locKoautQuell.ELEFaktor
            ' ELEFaktorKZ is reset and copied back only for sub-elements when measurements are
            ' copied, in step with the ELEFaktorMassenKopieren call further down.
            locKoautNeu.ELEFaktorKZ = False
            If parMitAufmass AndAlso (locKoautQuell.DetailIsSUBELE_POSITION Or locKoautQuell.DetailIsSUBELEMENT) Then
                If locKoautQuell.ELEFaktorKZ Then
                    locKoautNeu.ELEFaktorKZ = locKoautQuell.ELEFaktorKZ
                End If
            End If

            Dim locDezimalStellen As Integer = modKoFunc.MYDigitsEP
            locKoautNeu.ELEHinweistext = locKoautQuell.ELEHinweistext
            locKoautNeu.ELEKomplexbeschreibung = locKoautQuell.ELEKomplexbeschreibung
            locKoautNeu.ELEPreishinweis = locKoautQuell.ELEPreishinweis
            locKoautNeu.ELENRTyp = locKoautQuell.ELENRTyp
            ' Rounds to modKoFunc.MYDigitsEP places with midpoints away from zero; with 2 places
            ' 12.125 becomes 12.13, where the default rounding would give 12.12.
            locKoautNeu.ELEPreis = Math.Round(locKoautQuell.ELEPreis, locDezimalStellen, MidpointRounding.AwayFromZero)
            locKoautNeu.EPFaktor = locKoautQuell.EPFaktor
            If parMitAufmass AndAlso (locKoautQuell.DetailIsPOSITION Or locKoautQuell.ELEEingebunden) Then
                If locKoautQuell.EPFaktorKZ Then
                    locKoautNeu.EPFaktorKZ = locKoautQuell.EPFaktorKZ
                End If
            End If
            locKoautNeu.EPZuschlag = Math.Round(locKoautQuell.EPZuschlag, locDezimalStellen, MidpointRounding.AwayFromZero)

            ' When gross/net modes differ, a non-integrated ELENR entry gets EP from the converted
            ' ELEPreis times ELEFaktor and EPZuschlag from EP times EPFaktor. Other entries take
            ' the converted EP directly. In the gross branch every step is rounded to MYDigitsEP,
            ' while the net branch leaves these products unrounded.
            If locNewBruttoFlag Then
                'Kalkulation Brutto
                If locOldBruttoFlag Then
                    If locKoautQuell.Kennung = "ELENR" AndAlso locKoautQuell.ELEEingebunden = False Then
                        'copy is ELENR, NichtEingebunden
                        locKoautNeu.ELEPreis = Math.Round(locKoautQuell.ELEPreisBrutto, locDezimalStellen, MidpointRounding.AwayFromZero)
                        locKoautNeu.EP = Math.Round(CDec(locKoautNeu.ELEPreis * locKoautNeu.ELEFaktor), locDezimalStellen, MidpointRounding.AwayFromZero)
                        locKoautNeu.EPZuschlag = Math.Round(CDec(locKoautNeu.EP * locKoautNeu.EPFaktor), locDezimalStellen, MidpointRounding.AwayFromZero)
                    Else
                        locKoautNeu.EP = Math.Round(locKoautQuell.EPBrutto, locDezimalStellen, MidpointRounding.AwayFromZero)
                        locKoautNeu.EPZuschlag = Math.Round(CDec(locKoautNeu.EP * locKoautNeu.EPFaktor), locDezimalStellen, MidpointRounding.AwayFromZero)
                        ' An estimate is recalculated only if it was non-zero. With a non-zero
                        ' EPZuschlag and Menge, the second assignment replaces the first with
                        ' Menge times EPZuschlag rounded to MYDigitsEP, then rounded to 2 places;
                        ' Menge 3 and EPZuschlag 10.13 give 30.39. Otherwise the source's gross
                        ' estimate is used as is.
                        If locKoautNeu.GPSchaetz <> 0 Then
                            If (locKoautNeu.EPZuschlag <> 0) AndAlso (locKoautNeu.Menge <> 0) Then
                                locKoautNeu.GPSchaetz = CDec(locKoautNeu.EPZuschlag * locKoautNeu.Menge)
                                locKoautNeu.GPSchaetz = Math.Round(CDec(locKoautNeu.Menge * Math.Round(locKoautNeu.EPZuschlag, modKoFunc.MYDigitsEP)), 2)
                            Else
                                locKoautNeu.GPSchaetz = locKoautQuell.GPSchaetzBrutto
                            End If
                        End If
                        ' GPBudget is converted whenever it is non-zero, independent of
                        ' the estimate.
                        If locKoautNeu.GPBudget <> 0 Then
                            locKoautNeu.GPBudget = locKoautQuell.GPBudgetBrutto
                        End If

                    End If
                Else
                    If locKoautQuell.Kennung = "ELENR" AndAlso locKoautQuell.ELEEingebunden = False Then
                        'copy is ELENR, NichtEingebunden
                        locKoautNeu.ELEPreis = locKoautQuell.ELEPreisNetto
                        locKoautNeu.EP = CDec(locKoautNeu.ELEPreis * locKoautNeu.ELEFaktor)
                        locKoautNeu.EPZuschlag = CDec(locKoautNeu.EP * locKoautNeu.EPFaktor)
                    Else
                        locKoautNeu.EP = locKoautQuell.EPNetto
                        locKoautNeu.EPZuschlag = CDec(locKoautNeu.EP * locKoautNeu.EPFaktor)
                        ' Same rule for net values, but here EPZuschlag was not rounded
                        ' beforehand. The inner Math.Round uses round-half-to-even, so with 2
                        ' places an EPZuschlag of 10.125 becomes 10.12, and Menge 4 gives 40.48.
                        If locKoautNeu.GPSchaetz <> 0 Then
                            If (locKoautNeu.EPZuschlag <> 0) AndAlso (locKoautNeu.Menge <> 0) Then
                                locKoautNeu.GPSchaetz = CDec(locKoautNeu.EPZuschlag * locKoautNeu.Menge)
                                locKoautNeu.GPSchaetz = Math.Round(CDec(locKoautNeu.Menge * Math.Round(locKoautNeu.EPZuschlag, modKoFunc.MYDigitsEP)), 2)
                            Else
                                locKoautNeu.GPSchaetz = locKoautQuell.GPSchaetzNetto
                            End If
                        End If
                        If locKoautNeu.GPBudget <> 0 Then
                            locKoautNeu.GPBudget = locKoautQuell.GPBudgetNetto
                        End If

                    End If
                End If
            End If

            ' The entry is added through the target's net, not Me, so a copy between nets is
            ' registered in the destination. Everything after this reads locKoautNeu.ID and
            ' expects the entry's tree node to exist, so the add must come first.
            If parUeberschreibePropertiesWennDa Then
                locKoautZiel.KoBKBNetParent.AddBKBNetDetailTakeValues(locKoautNeu)
            Else
                locKoautZiel.KoBKBNetParent.AddBKBNetDetail(locKoautNeu)
            End If

            ' Measurement rows go from the source to the new ID in KSDETAIL, KSEPFAKTOR and
            ' KSELEFAKTOR. Each table is copied only when its flag on the source is set, using the
            ' same conditions under which the flags were copied above.
            If parMitAufmass Then
                If locKoautQuell.DetailIsPOSITION Or locKoautQuell.ELEEingebunden Then
                    If locKoautQuell.MengeKZ Then
                        locKoautQuell.MassenKopieren(locKoautNeu.FullDatabaseName, "KSDETAIL", locKoautNeu.ID, locKoautNeu.KoBKBNetParent.ProjektID, locKoautNeu.KoBKBNetParent.ID)
                    End If
                    If locKoautQuell.EPFaktorKZ Then
                        locKoautQuell.EPFaktorMassenKopieren(locKoautNeu.FullDatabaseName, "KSEPFAKTOR", locKoautNeu.ID, locKoautNeu.KoBKBNetParent.ProjektID, locKoautNeu.KoBKBNetParent.ID)
                    End If
                End If
                If locKoautQuell.DetailIsSUBELEMENT Or locKoautQuell.DetailIsSUBELE_POSITION Then
                    If locKoautQuell.ELEFaktorKZ Then
                        locKoautQuell.ELEFaktorMassenKopieren(locKoautNeu.FullDatabaseName, "KSELEFAKTOR", locKoautNeu.ID, locKoautNeu.KoBKBNetParent.ProjektID, locKoautNeu.KoBKBNetParent.ID)
                    End If
                End If
            End If

            Dim locNodeKeyNeu As String = "D" & CStr(locKoautNeu.ID)
            ' The new node is searched by key "D" & ID anywhere below the target node; if no such
            ' node exists, indexing the empty result throws.
            Dim locNodeNeu As TreeNode = parNodeZiel.Nodes.Find(locNodeKeyNeu, True)(0)
            ' Source children are copied in tree order, each under the new node rather than under
            ' the original target.
            For Each locNodeQuelleChild As TreeNode In parNodeQuelle.Nodes
                Dim locParentID As Integer = 0
                Dim locChildID As Integer = 0
                copyAstRekursiv("", "", locNodeQuelleChild, locNodeNeu, locParentID, locChildID, parNurStruktur, True, parUeberschreibePropertiesWennDa, parMitAufmass)
            Next
        End If
        Return locKoautNeu
    End Function

    ''' <summary>
    ''' Adds every leaf below the given node, keyed by node Name with its detail; a node without
    ''' children adds itself. Hashtable.Add throws on a key that is already present, so the table
    ''' must not already hold any of these keys.
    ''' </summary>
    Friend Sub getAllLeafsBKBNetDetailRekursiv(ByVal parNodeParent As TreeNode, ByVal parKeysCollection As System.Collections.Hashtable)

        If parNodeParent.Nodes.Count = 0 Then
            Dim locKoautParent As cKoBKBNetDetail = CType(parNodeParent.Tag, cKoBKBNetDetail)
            parKeysCollection.Add(parNodeParent.Name, locKoautParent)
            Exit Sub
        End If

        For Each locNodeChild As TreeNode In parNodeParent.Nodes
            getAllLeafsBKBNetDetailRekursiv(locNodeChild, parKeysCollection)
        Next

    End Sub

    'auch fuer spaltenberechnung
    Friend Sub getAllBKBNetDetail_ErrechnetFalse_WertNotNull(ByVal parSpalteToCalc As String,
                                            ByVal parKeysCollection As System.Collections.Hashtable)
        Dim locKoautNet As cKoBKBNetDetail
        ' Scans every detail in KoBKBNetDetailCol, not the tree, and keeps those whose chosen
        ' column was entered (its Errechnet flag is False) and is non-zero. The column name is
        ' matched case-insensitively. An unknown name shows a message box inside the loop and adds
        ' nothing. Keys are "D" & ID, the same form the dictionary uses.
        For Each locKoautNet In KoBKBNetDetailCol.Values
            Dim locHitRelevant As Boolean = False
            Select Case parSpalteToCalc.ToUpper
                Case "GPBUDGET"
                    If locKoautNet.GPBudgetErrechnet = False And locKoautNet.GPBudget <> 0 Then locHitRelevant = True
                Case "GPSCHAETZ"
                    If locKoautNet.GPSchaetzErrechnet = False And locKoautNet.GPSchaetz <> 0 Then locHitRelevant = True
                Case Else
                    MsgBox("getAllBKBNetDetail_ErrechnetFalse_WertNotNull: Column -> '" & parSpalteToCalc & "' is unknown")
            End Select
            If locHitRelevant Then parKeysCollection.Add("D" & CStr(locKoautNet.ID), locKoautNet)

        Next
    End Sub
    'auch fuer spaltenberechnung
    Friend Sub getAllBKBNetDetail_ErrechnetFalse_WertNotNull_ELEPOS(ByVal parSpalteToCalc As String,
                                            ByVal parKeysCollection As System.Collections.Hashtable)
        Dim locKoautNet As cKoBKBNetDetail
        For Each locKoautNet In KoBKBNetDetailCol.Values
            Dim locHitRelevant As Boolean = False
            Select Case parSpalteToCalc.ToUpper
                Case "GPBUDGET"
                    If locKoautNet.GPBudgetErrechnet = False And locKoautNet.GPBudget <> 0 Then locHitRelevant = True
                Case "GPSCHAETZ"
                    If locKoautNet.GPSchaetzErrechnet = False And locKoautNet.GPSchaetz <> 0 Then locHitRelevant = True
                Case Else
                    MsgBox("getAllBKBNetDetail_ErrechnetFalse_WertNotNull: Column -> '" & parSpalteToCalc & "' is unknown")
            End Select
            ' Besides entered non-zero values, this variant always keeps ELENR entries of type
            ' POSITION, root elements and positions, whatever their values.
            If locHitRelevant = False Then
                If locKoautNet.Kennung = "ELENR" AndAlso locKoautNet.ELENRTyp = "POSITION" Then locHitRelevant = True
            End If
            If locHitRelevant = False Then
                If locKoautNet.DetailIsROOTELEMENT Then locHitRelevant = True
            End If
            If locHitRelevant = False Then
                If locKoautNet.DetailIsPOSITION Then locHitRelevant = True
            End If

            If locHitRelevant Then parKeysCollection.Add("D" & CStr(locKoautNet.ID), locKoautNet)

        Next
    End Sub


    ''' <summary>
    ''' Keeps a detail if either GPBudget or GPSchaetz was entered and is non-zero.
    ''' </summary>
    Friend Sub getAllBKBNetDetail_ErrechnetFalse_WertNotNull(ByVal parKeysCollection As System.Collections.Hashtable)
        Dim locKoautNet As cKoBKBNetDetail
        For Each locKoautNet In KoBKBNetDetailCol.Values
            Dim locHitRelevant As Boolean = False
            If locKoautNet.GPBudgetErrechnet = False And locKoautNet.GPBudget <> 0 Then locHitRelevant = True
            If locKoautNet.GPSchaetzErrechnet = False And locKoautNet.GPSchaetz <> 0 Then locHitRelevant = True
            If locHitRelevant Then parKeysCollection.Add("D" & CStr(locKoautNet.ID), locKoautNet)
        Next
    End Sub

    ''' <summary>
    ''' Collects every descendant but not the start node, keyed by node Name; each child's subtree
    ''' is added before the child itself.
    ''' </summary>
    Friend Sub getAllChildsBKBNetDetailRekursiv(ByVal locNodeParent As TreeNode, ByVal parKeysCollection As System.Collections.Hashtable)
        For Each locNodeChild As TreeNode In locNodeParent.Nodes
            Dim locKoAut As cKoBKBNetDetail = CType(locNodeChild.Tag, cKoBKBNetDetail)
            getAllChildsBKBNetDetailRekursiv(locNodeChild, parKeysCollection)
            parKeysCollection.Add(locNodeChild.Name, locKoAut)
        Next
    End Sub

    ''' <summary>
    ''' Same walk, but adds only entries whose Kennung equals parKennung exactly; recursion still
    ''' passes through nodes that don't match.
    ''' </summary>
    Friend Sub getAllChildsBKBNetDetailRekursivOfKennung(ByVal parKennung As String, ByVal locNodeParent As TreeNode, ByVal parKeysCollection As System.Collections.Hashtable)
        For Each locNodeChild As TreeNode In locNodeParent.Nodes
            Dim locKoAut As cKoBKBNetDetail = CType(locNodeChild.Tag, cKoBKBNetDetail)
            getAllChildsBKBNetDetailRekursivOfKennung(parKennung, locNodeChild, parKeysCollection)
            If locKoAut.Kennung = parKennung Then
                parKeysCollection.Add(locNodeChild.Name, locKoAut)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds direct children by ParentID over the whole dictionary rather than the tree, so it
    ''' works while the tree is out of date. The result is keyed "D" &amp; ID, and its order follows
    ''' the dictionary's enumeration.
    ''' </summary>
    Friend Function getAllDirectChildsBKBNetDetail(ByVal locBKBNetDetail As cKoBKBNetDetail) As Collection
        Dim retColl As New Collection
        For Each locKoBKBNetDetail As cKoBKBNetDetail In KoBKBNetDetailCol.Values
            If locKoBKBNetDetail.ParentID = locBKBNetDetail.ID Then
                retColl.Add(locKoBKBNetDetail, "D" & locKoBKBNetDetail.ID)
            End If
        Next
        Return retColl
    End Function

    Friend Function getAllDirectChildsBKBNetDetailPositionenUeberschriftELEEingebundenByTree(ByVal locBKBNetDetail As cKoBKBNetDetail) As Collection
        Dim retColl As New Collection
        ' The parent's node comes from TvDetailTreeNodeCache, so the parent must be cached there;
        ' positions, root elements and headings are returned in tree order.
        Dim locTreeNodeParent As TreeNode = CType(TvDetailTreeNodeCache("D" & locBKBNetDetail.ID.ToString), TreeNode)
        For Each locTreeNodeChild As TreeNode In locTreeNodeParent.Nodes
            Dim locKoBKBNetDetailLosChild As cKoBKBNetDetail = CType(locTreeNodeChild.Tag, cKoBKBNetDetail)
            If locKoBKBNetDetailLosChild.DetailIsPOSITION OrElse locKoBKBNetDetailLosChild.DetailIsROOTELEMENT OrElse locKoBKBNetDetailLosChild.DetailIsUEBERSCHRIFT Then
                retColl.Add(locKoBKBNetDetailLosChild, "D" & locKoBKBNetDetailLosChild.ID.ToString)
            End If
        Next

        Return retColl
    End Function

    Friend Function getAllDirectChildsBKBNetDetailPositionen(ByVal locBKBNetDetail As cKoBKBNetDetail) As Collection
        Dim retColl As New Collection

        ' Selects the FRENR position children of the given entry in this net, ordered by LfdNr,
        ' with the integer IDs written into the query text.
        Dim locSql As String = "SELECT [ID] FROM BKBNetDetail " &
            "WHERE KoID = " & Me.ID &
            " AND ParentID = " & locBKBNetDetail.ID &
            " AND Kennung = 'FRENR'" &
            " AND FRENRTyp = 'POSITION' " &
            "ORDER BY LfdNr"

        Dim locKoArr As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(locBKBNetDetail.FullDatabaseName, locSql)
        For Each locRow As Hashtable In locKoArr
            Dim locKey As String = "D" & locRow("ID").ToString
            ' Only rows whose "D" & ID is loaded in KoBKBNetDetailCol are returned, keeping the
            ' query's LfdNr order and dropping entries that are not loaded.
            If KoBKBNetDetailCol.Contains(locKey) Then
                retColl.Add(KoBKBNetDetailCol(locKey), locKey)
            End If
        Next

        Return retColl
    End Function

    ''' <summary>
    ''' Inserts a LOSNR entry directly under the given parent only when that parent is loaded and
    ''' has Kennung PRONR; otherwise it returns Nothing and changes nothing. The new lot takes
    ''' MWStLosBauFre and EPFaktor 1. It is added before any move, because its ID becomes the
    ''' ParentID of the moved entries.
    ''' </summary>
    Public Function insLos(ByVal parParentBKBNetDetailID As Integer, ByVal parLosNr As String, ByVal parLosBez As String) As cKoBKBNetDetail
        Dim locKoBKBNetDetailPos As cKoBKBNetDetail = Nothing
        If KoBKBNetDetailCol.ContainsKey("D" & CStr(parParentBKBNetDetailID)) Then
            Dim locPasstUnterPRONR As Boolean = False
            Dim locKoBKBNetDetailParentPrefill As cKoBKBNetDetail = CType(KoBKBNetDetailCol("D" & CStr(parParentBKBNetDetailID)), cKoBKBNetDetail)
            If locKoBKBNetDetailParentPrefill.Kennung = "PRONR" Then locPasstUnterPRONR = True
            If locPasstUnterPRONR Then
                locKoBKBNetDetailPos = New cKoBKBNetDetail
                locKoBKBNetDetailPos.FullDatabaseName = Me.DBNameOfDetail
                locKoBKBNetDetailPos.KoID = Me.ID
                locKoBKBNetDetailPos.KoBKBNetParent = Me
                locKoBKBNetDetailPos.Kennung = "LOSNR"
                locKoBKBNetDetailPos.ParentID = parParentBKBNetDetailID
                locKoBKBNetDetailPos.HierStufe = locKoBKBNetDetailParentPrefill.HierStufe + 1
                locKoBKBNetDetailPos.Nr = parLosNr
                locKoBKBNetDetailPos.Bezeichnung = parLosBez
                locKoBKBNetDetailPos.MWSt = MWStLosBauFre
                locKoBKBNetDetailPos.EPFaktor = 1
                AddBKBNetDetail(locKoBKBNetDetailPos)

                ' If the parent has BAUNR entries, only these move under the new lot; otherwise
                ' its DINNR, FRENR and ELENR entries move together. After the tree is rebuilt,
                ' GPBudget and GPSchaetz are recalculated from each moved entry.
                Dim locKoBKBNetDetailBAUNRColl As System.Collections.Hashtable = getBKBDetailColOfKennung("BAUNR", locKoBKBNetDetailParentPrefill)
                If locKoBKBNetDetailBAUNRColl.Count > 0 Then
                    'die BAUNR finden und bei allen als parent die neue position eintragen
                    'die BAUNR nunmehr in der BKBNetDetailCol enthalten ist, darf die positon nicht mehr neu aufgenommen werden
                    giveNewParent(locKoBKBNetDetailBAUNRColl, locKoBKBNetDetailPos)

                    Me.fillTreeByColl()
                    NewCalcByColl(locKoBKBNetDetailBAUNRColl, "GPBudget")
                    NewCalcByColl(locKoBKBNetDetailBAUNRColl, "GPSchaetz")
                Else
                    Dim locKoBKBNetDetailDINNRColl As System.Collections.Hashtable = getBKBDetailColOfKennung("DINNR", locKoBKBNetDetailParentPrefill)
                    Dim locKoBKBNetDetailFRENRColl As System.Collections.Hashtable = getBKBDetailColOfKennung("FRENR", locKoBKBNetDetailParentPrefill)
                    Dim locKoBKBNetDetailELENRColl As System.Collections.Hashtable = getBKBDetailColOfKennung("ELENR", locKoBKBNetDetailParentPrefill)
                    If locKoBKBNetDetailDINNRColl.Count > 0 Or locKoBKBNetDetailFRENRColl.Count > 0 Or locKoBKBNetDetailELENRColl.Count > 0 Then

                        giveNewParent(locKoBKBNetDetailDINNRColl, locKoBKBNetDetailPos)
                        giveNewParent(locKoBKBNetDetailFRENRColl, locKoBKBNetDetailPos)
                        giveNewParent(locKoBKBNetDetailELENRColl, locKoBKBNetDetailPos)

                        Me.fillTreeByColl()
                        NewCalcByColl(locKoBKBNetDetailDINNRColl, "GPBudget")
                        NewCalcByColl(locKoBKBNetDetailDINNRColl, "GPSchaetz")
                        NewCalcByColl(locKoBKBNetDetailFRENRColl, "GPBudget")
                        NewCalcByColl(locKoBKBNetDetailFRENRColl, "GPSchaetz")
                        NewCalcByColl(locKoBKBNetDetailELENRColl, "GPBudget")
                        NewCalcByColl(locKoBKBNetDetailELENRColl, "GPSchaetz")
                    End If
                End If
            End If
        End If
        Return locKoBKBNetDetailPos
    End Function

    ''' <summary>
    ''' Sets each given entry's ParentID to the new parent's ID and saves it at once. It then
    ''' rebuilds the tree from the collection, even when nothing was passed, so the tree shows the
    ''' new parents before any recalculation.
    ''' </summary>
    Private Sub giveNewParent(ByVal parKoBKBNetDetailColl As System.Collections.Hashtable, ByVal parKoBKBNetDetailParent As cKoBKBNetDetail)

        'Die übergebenen Einträge unter den neuen Parent hängen
        If parKoBKBNetDetailColl IsNot Nothing And parKoBKBNetDetailParent IsNot Nothing Then
            For Each locKoBKBNetDetailEntrysStruktur As System.Collections.DictionaryEntry In parKoBKBNetDetailColl
                Dim locKoBKBNetDetail As cKoBKBNetDetail = CType(locKoBKBNetDetailEntrysStruktur.Value, cKoBKBNetDetail)
                locKoBKBNetDetail.ParentID = parKoBKBNetDetailParent.ID
                locKoBKBNetDetail.Speichern()
            Next
        End If

        Me.fillTreeByColl()

    End Sub

#End Region

#Region "Schnittstellen Extern"


    Public Sub VerschiebeEintrag(ByVal parKoBKBNetDetailToMove As cKoBKBNetDetail, ByVal parKoBKBNetDetailParent As cKoBKBNetDetail,
                                 ByVal parPrecessorBKBNetDetailID As Long, ByVal parSuccessorBKBNetDetailID As Long)

        ' Moves the entry by handing all arguments unchanged to moveAst.
        moveAst(parKoBKBNetDetailToMove, parKoBKBNetDetailParent, parPrecessorBKBNetDetailID, parSuccessorBKBNetDetailID)

    End Sub

    Public Function KopiereEintrag(ByVal parKoBKBNetDetailToCopy As cKoBKBNetDetail, ByVal parKoBKBNetDetailParent As cKoBKBNetDetail,
                                   ByVal parPrecessorBKBNetDetailID As Integer, ByVal parSuccessorBKBNetDetailID As Integer) As cKoBKBNetDetail

        ' Copies the entry by handing it to copyAst with the two flag arguments fixed to False and
        ' True, returning the detail that copyAst gives back.
        Return copyAst(parKoBKBNetDetailToCopy, parKoBKBNetDetailParent, parPrecessorBKBNetDetailID, parSuccessorBKBNetDetailID, False, True)

    End Function

#End Region

    Public Sub NewCalcByColl(ByVal parKoBKBNetDetailColl As System.Collections.Hashtable, ByVal parSpalteToCalc As String,
                             Optional ByVal parSaveChangedOnly As Boolean = False)
        ' Gets one connection for DBNameOfDetail and passes it to NewCalc for every entry, so all
        ' recalculations share it. DoEvents runs once before the loop. A Nothing collection does
        ' nothing beyond getting the connection, and parSaveChangedOnly is passed through
        ' unchanged.
        Dim locConnection As OleDbStandIn.OleDbConnection = Nothing
        locConnection = Qualevia.Allgemein.DB.BPDBEngine.getConnection(DBNameOfDetail, 0)
        If parKoBKBNetDetailColl IsNot Nothing Then
            Application.DoEvents()
            For Each locKoBKBNetDetailEntry As System.Collections.DictionaryEntry In parKoBKBNetDetailColl
                Dim locKoBKBNetDetail As cKoBKBNetDetail = CType(locKoBKBNetDetailEntry.Value, cKoBKBNetDetail)
                NewCalc(locKoBKBNetDetail, parSpalteToCalc, locConnection, parSaveChangedOnly)
            Next
        End If
    End Sub


End Class
