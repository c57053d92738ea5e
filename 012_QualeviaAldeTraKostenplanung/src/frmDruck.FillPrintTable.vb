' Walks a cost-estimate tree recursively in depth-first order and fills the print table
' BKBNetDruck, with one detail row per tree node plus extra rows for sums and quantity
' calculations. Each node is first copied into a cKoBKBNetDruck and stored through Speichern. An
' UPDATE on that row's ID then clears the sum and key-figure columns and, when header sums are
' suppressed, the amount columns too. After that come the quantity-calculation rows and the
' children. Sum rows are inserted either before the children (top-down) or after the last child of
' a parent (bottom-up). The node numbering and the deepest level seen are shared across calls
' through Static locals and the ByRef nStrukTiefe. The form fields named private* and the current
' project KoProjektAktuell steer which rows and columns are written.
Option Strict Off
Option Explicit On

Imports Qualevia.Allgemein.DB.BPDBEngine
Imports Qualevia.AldeTra.BPMassen

Partial Public Class frmDruck
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles parNode and then calls itself for each child in order, so rows go into BKBNetDruck
    ''' in pre-order. Sum rows of a parent are added while the recursion unwinds. parNode.Tag must
    ''' hold a cKoBKBNetDetail. nStrukTiefe only ever grows, to the largest TreeNode.Level visited,
    ''' so the caller decides its start value. parSummenTopDown picks whether cost-group sum rows
    ''' come before or after the group's children. parSummenEinruecken indents their labels.
    ''' </summary>
    Private Sub fill_BKBNetDruckRekursiv(ByVal parDatabaseName As String, ByVal parNode As System.Windows.Forms.TreeNode, _
                                        ByVal parListeIsNettoPur As Boolean, ByVal parMitLangtext As Boolean, _
                                        ByVal parMitKomplexbeschreibung As Boolean, ByVal parMitBemerkung As Boolean, _
                                        ByVal parMassenansatz As List(Of clsMassenansatz), _
                                        ByRef nStrukTiefe As Integer, ByVal parSummenEinruecken As Boolean, _
                                        ByVal parSummenTopDown As Boolean)

        ' Holds an SQL SET fragment naming the difference column or columns left empty for this
        ' row. It is spliced into the UPDATE statement further down.
        Dim sDifferenz As String
        ' Reused for every estimate-minus-budget difference in this method. Its sign decides
        ' whether a value goes to a Red or a Green column.
        Dim decWert As Decimal
        Dim objBKBNet As cKoBKBNetDetail
        Dim objBKBNetDruck As cKoBKBNetDruck

        ' A fresh print object for this node's detail row. The database name is set before any
        ' field, and the object is saved once at the end of the With block.
        objBKBNetDruck = New cKoBKBNetDruck

        objBKBNetDruck.FullDatabaseName = parDatabaseName

        With objBKBNetDruck


            ' Option Strict Off lets the Tag object be assigned without a cast. A Tag of any other
            ' type fails here at run time.
            objBKBNet = parNode.Tag


            ' Project and estimate header columns are copied onto every detail row from the
            ' current estimate KoProjektAktuell.KoBKBNetAktuell, not from the node.
            .ProjektID = KoProjektAktuell.ID
            .ProjektProNr = KoProjektAktuell.ProNr
            .ProjektProBez = KoProjektAktuell.ProBez

            .BKBNetID = KoProjektAktuell.KoBKBNetAktuell.ID
            .BKBNetNachLBoderDIN = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
            .NachLBoderDINBez = ""
            .BKBNetbVergl = KoProjektAktuell.KoBKBNetAktuell.bVergl
            .BKBNetLfdNr = KoProjektAktuell.KoBKBNetAktuell.LfdNr
            .BKBNetBez = KoProjektAktuell.KoBKBNetAktuell.Bezeichnung
            .BKBNetCreaDat = KoProjektAktuell.KoBKBNetAktuell.Erstellungsdatum

            .DetailID = objBKBNet.ID
            .DetailKennung = objBKBNet.Kennung
            .DetailNr = objBKBNet.Nr

            ' Levels 0 to 3 each get their own hierarchy column, and every deeper level shares
            ' DetailHierXNr. For example, a node at Level 2 with Nr "300" fills DetailHier3Nr
            ' only.
            Select Case parNode.Level
                Case 0
                    .DetailHier1Nr = .DetailNr
                Case 1
                    .DetailHier2Nr = .DetailNr
                Case 2
                    .DetailHier3Nr = .DetailNr
                Case 3
                    .DetailHier4Nr = .DetailNr
                Case Else
                    .DetailHierXNr = .DetailNr
            End Select
            ' Keeps the deepest level seen. Because the parameter is ByRef, the maximum survives
            ' the recursion and reaches the caller.
            If parNode.Level > nStrukTiefe Then
                nStrukTiefe = parNode.Level
            End If


            .DetailBez = objBKBNet.Bezeichnung

            .DetailDim = objBKBNet.Dimension
            ' A DBD dimension is printed as "psch" only when quantity and element factor are both
            ' 1 and the element type is not POSITION. Otherwise the text-source branch below may
            ' choose the dimension.
            If .DetailDim = "DBD" And
                    objBKBNet.Menge = 1 And objBKBNet.ELENRTyp <> "POSITION" And objBKBNet.ELEFaktor = 1 Then

                'SG-7991 
                .DetailDim = "psch"

            ElseIf objBKBNet IsNot Nothing AndAlso objBKBNet.TextQuelle IsNot Nothing AndAlso
                (objBKBNet.TextQuelle.ToUpper = "DBD-KOSELE" OrElse objBKBNet.TextQuelle.ToUpper = "DBD-BIMELE") Then

                'SG-8209
                Dim lBB As Collection = objBKBNet.GetCollectionOfTextQuellen
                ' Only text sources whose run-time type name equals cTextQuelleSTLBBau are looked
                ' at. If several match, the last one processed decides DetailDim.
                For Each lUnknownIt As Object In lBB

                    If lUnknownIt.GetType.Name = GetType(cTextQuelleSTLBBau).Name Then

                        ' The variable string is split at ";". Exactly one entry means a single
                        ' variable definition, which is then split at "=".
                        Dim splitVariablen As String() = CType(lUnknownIt, cTextQuelleSTLBBau).STLBDBDKosEleVariablen.Split(";")

                        If splitVariablen.Length = 1 Then

                            Dim splitVariable As String() = splitVariablen(0).Split("=")

                            ' With exactly four "="-separated parts, the third part (index 2)
                            ' becomes the printed dimension. For example, "a=b=m2=c" yields "m2".
                            ' Any other shape falls back to "psch", but only for DBD or BIM
                            ' dimensions.
                            If splitVariable.Length = 4 Then
                                'SG-8447 in dem Fall nicht die 3 Dimension für Detaildim holen
                                'sondern die dimension des AVA-Elements
                                .DetailDim = splitVariable(2)
                            ElseIf objBKBNet.Dimension = "DBD" Or objBKBNet.Dimension = "BIM" Then
                                .DetailDim = "psch"
                            End If
                        ElseIf objBKBNet.Dimension = "DBD" Or objBKBNet.Dimension = "BIM" Then
                            .DetailDim = "psch"
                        End If

                    End If

                Next

            End If

            ' Unit price and factor are taken first. Both may be overwritten below for element
            ' nodes that are not embedded.
            .DetailELePreis = objBKBNet.ELEPreis

            ' Positions and root elements print their EP factor. Every other node keeps the
            ' element factor.
            .DetailFaktor = objBKBNet.ELEFaktor
            If objBKBNet.DetailIsPOSITION OrElse objBKBNet.DetailIsROOTELEMENT Then
                .DetailFaktor = objBKBNet.EPFaktor
            End If

            ' The remark column stays unset unless the caller asked for remarks.
            If parMitBemerkung = True Then
                .DetailBemerkung = objBKBNet.Bemerkung
            End If

            .DetailMWSt = objBKBNet.MWSt

            ' The VAT amount is rounded to two places with midpoint away from zero, so 12.345
            ' becomes 12.35. MWStBetrag is the gross-minus-net difference of the stored estimate.
            .MWStTatsaechlich = Math.Round(objBKBNet.MWStTatsaechlichNeu("GPSchaetz"), 2, MidpointRounding.AwayFromZero)
            .MWStBetrag = objBKBNet.GPSchaetzBrutto - objBKBNet.GPSchaetzNetto

            ' The project-wide estimated and calculated totals are repeated on every row, taken
            ' from the current estimate.
            .GPProjGeschaetzt = KoProjektAktuell.KoBKBNetAktuell.GPProjSchaetz
            .GPProjErrechnet = KoProjektAktuell.KoBKBNetAktuell.GPProjBudget

            ' The gross/net label is translated through Trt. A net-only list always ends up with
            ' the net label, even for a gross estimate.
            If KoProjektAktuell.KoBKBNetAktuell.BruttoFlag = True Then
                .StrBruttoNetto = Trt("Brutto")
            Else
                .StrBruttoNetto = Trt("Netto")
            End If

            If parListeIsNettoPur = True And KoProjektAktuell.KoBKBNetAktuell.BruttoFlag = True Then
                .StrBruttoNetto = Trt("Netto")
            End If

            ' bMarkAlsLos suppresses bold for a cost group or LB node that is shown as a leaf in
            ' the view without positions. This applies when the node has no children, its DIN
            ' level is at least the display depth, and that depth is above 1. For example, with
            ' display depth 2 a childless level-2 cost group prints non-bold.
            Dim bMarkAlsLos As Boolean = False


            If objBKBNet.DetailIsKGorLB = True And privateOhnePositionen = True AndAlso (privateBisKostengruppenStufeDarstellen <= getLevelOfDINNR(parNode) And parNode.Nodes.Count = 0 And privateBisKostengruppenStufeDarstellen > 1) Then
                bMarkAlsLos = True
            End If

            ' Exactly one of ZeileFett and ZeileNichtFett receives "X". Lots, building parts and
            ' cost groups not marked above are bold.
            If objBKBNet.DetailIsLOS = True OrElse objBKBNet.DetailIsBAUTEIL = True OrElse (objBKBNet.DetailIsKGorLB = True And bMarkAlsLos = False) Then
                .ZeileFett = "X"
            Else
                .ZeileNichtFett = "X"
            End If

            ' An element number that is not embedded is priced from its own quantity and price.
            ' The factor of the nearest embedded element ancestor is applied when that factor
            ' differs from 1.
            If objBKBNet.Kennung = "ELENR" AndAlso
                    objBKBNet.ELEEingebunden = False Then

                Dim dblIncParentFactor As Double = 1

                ' GetParentELENReingebunden may return Nothing. In that case the factor stays 1.
                Dim ObjEMSuperParent As cKoBKBNetDetail = objBKBNet.GetParentELENReingebunden

                If ObjEMSuperParent IsNot Nothing AndAlso
                        ObjEMSuperParent.EPFaktor <> 1 Then
                    dblIncParentFactor = ObjEMSuperParent.EPFaktor
                End If

                ' The gross/net choice comes from the estimate that owns the node, not from
                ' KoProjektAktuell.
                Dim bIsBrutto As Boolean = objBKBNet.KoBKBNetParent.BruttoFlag

                ' Quantity times price times parent factor, rounded to cents with midpoint away
                ' from zero. For example, quantity 2, gross price 12.50 and factor 3 give 75.00.
                .GPSchaetzBrutto = Math.Round(CDec(objBKBNet.ELEMenge) * objBKBNet.ELEPreisBrutto * CDec(dblIncParentFactor), 2, MidpointRounding.AwayFromZero)
                .GPSchaetzNetto = Math.Round(CDec(objBKBNet.ELEMenge) * objBKBNet.ELEPreisNetto * CDec(dblIncParentFactor), 2, MidpointRounding.AwayFromZero)

                .DetailFaktor = objBKBNet.ELEFaktor

                ' The printed unit price carries the parent factor, so unit price times quantity
                ' matches the rounded totals above.
                .DetailELePreis = objBKBNet.ELEPreis * dblIncParentFactor

                ' A quantity is printed only for elements of type POSITION.
                If objBKBNet.ELENRTyp = "POSITION" Then

                    'SG-8228
                    .DetailEleMenge = objBKBNet.ELEMenge

                End If

                ' The estimate column uses EP scaled by the same parent factor, not the rounded
                ' gross or net total.
                .DetailGPSchaetz = objBKBNet.EP * dblIncParentFactor

                ' VAT is recomputed from the rounded totals, so gross minus net on the printed row
                ' always equals this value.
                .MWStBetrag = .GPSchaetzBrutto - .GPSchaetzNetto

                ' The share is measured against the budget of the estimate tree's first root node.
                ' The guard on that node's GPBudget keeps the share at 0 when the root budget is
                ' zero. For example, a gross total of 500 against a root gross budget of 20000
                ' gives 2.5.
                .PRZvonGPProjGeschaetzt = 0

                ' hier wird der Anteil des GPBudget des Projektes ermittelt
                ' und dann der Anteil des GPSchatz zu diesen berechnet
                If CType(objBKBNet.KoBKBNetParent.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPBudget <> 0 Then
                    If bIsBrutto = True Then
                        .PRZvonGPProjGeschaetzt =
                                (.GPSchaetzBrutto / CType(objBKBNet.KoBKBNetParent.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPBudgetBrutto) * 100
                    Else
                        .PRZvonGPProjGeschaetzt =
                                (.GPSchaetzNetto / CType(objBKBNet.KoBKBNetParent.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPBudgetNetto) * 100
                    End If
                End If


            Else

                ' All other nodes print their stored values unchanged. IsNotELESubObj marks the
                ' row as not being an element sub-object.
                .GPSchaetzNetto = objBKBNet.GPSchaetzNetto 'SG-7987
                .PRZvonGPProjGeschaetzt = objBKBNet.PrzVonGP    'SG-7987
                .DetailMenge = objBKBNet.Menge
                .DetailEP = objBKBNet.EPZuschlag
                .DetailGPSchaetz = objBKBNet.GPSchaetz
                .GPSchaetzBrutto = objBKBNet.GPSchaetzBrutto
                .IsNotELESubObj = "X"


            End If

            'bei Schätzung nach ELEMENTEN die sech hier auch schon ganz anders aus
            If objBKBNet.KoBKBNetParent.IsSchaetzungNachELEMENTE = True Then

                ' In estimates by elements, bold is decided again. Root elements are always bold,
                ' and other nodes are bold unless element content is suppressed or the node is a
                ' sub-element position. This replaces the earlier choice.
                If objBKBNet.DetailIsROOTELEMENT = True Or (privateUnterdrueckeElementeinhalt = False And objBKBNet.DetailIsSUBELE_POSITION = False) Then
                    .ZeileFett = "X"
                    .ZeileNichtFett = ""
                Else
                    .ZeileFett = ""
                    .ZeileNichtFett = "X"
                End If

            End If

            'ACHTUNG, hier fehlt die Einrückung
            Dim odPT As clsPosTyp

            ' "NNN" is the default position type and must be present in clsKoPosTypen.Liste. It is
            ' replaced only when the recursive position type is set and found in the list.
            odPT = clsKoPosTypen.Liste("NNN")


            If objBKBNet.PosTypRekursiv IsNot Nothing Then
                If clsKoPosTypen.Liste.ContainsKey(objBKBNet.PosTypRekursiv) = True Then
                    odPT = clsKoPosTypen.Liste.Item(objBKBNet.PosTypRekursiv)
                End If
            End If

            'SG-8899 hier muss nur PosTypRekursiv berücksichtigt werden
            .DetailPosTypRek = odPT.PosTyp

            ' Position types without a total price blank every amount on the row. The budget is
            ' assigned afterwards, so it still prints.
            If odPT.OhneGP = True Then
                .GPSchaetzNetto = 0  'SG-7987
                .PRZvonGPProjGeschaetzt = 0 'SG-7987
                .DetailELePreis = .DetailELePreis



                .DetailGPSchaetz = 0
                .GPSchaetzBrutto = 0
                .MWStBetrag = 0
            End If

            ' The budget has to be set before the difference is computed on the next line.
            .DetailGPBudget = objBKBNet.GPBudget

            ' Estimate minus budget goes to the Red column when positive and to the Green column
            ' otherwise. sDifferenz names the other column so that the later UPDATE nulls it. For
            ' example, an estimate of 1200 against a budget of 1000 stores 200 in DetailDiffRed,
            ' and DetailDiffGreen is nulled. When both values are zero, both columns are nulled.
            decWert = .DetailGPSchaetz - .DetailGPBudget      'diese Spalte wird berechnet

            If decWert > 0 And (.DetailGPSchaetz <> 0 Or .DetailGPBudget <> 0) Then
                .DetailDiffRed = decWert
                sDifferenz = "DetailDiffGreen = NULL, "
            ElseIf decWert <= 0 And (.DetailGPSchaetz <> 0 Or .DetailGPBudget <> 0) Then
                .DetailDiffGreen = decWert
                sDifferenz = "DetailDiffRed = NULL, "
            Else
                sDifferenz = "DetailDiffRed = NULL, DetailDiffGreen = NULL, "
            End If

            ' Gross and net budgets are stored next to the combined budget. The project percentage
            ' comes from the current estimate.
            .GPBudgetBrutto = objBKBNet.GPBudgetBrutto
            .GPBudgetNetto = objBKBNet.GPBudgetNetto
            .PRZProj = KoProjektAktuell.KoBKBNetAktuell.PRZProj

            .DetailFRENRTyp = objBKBNet.FRENRTyp
            .DetailELENRTyp = objBKBNet.ELENRTyp
            ' DetailGPSchaetzErrechnet marks a computed estimate. In the view without positions, a
            ' childless node never keeps the mark.
            .DetailGPSchaetzErrechnet = objBKBNet.GPSchaetzErrechnet

            If .DetailGPSchaetzErrechnet = True And privateOhnePositionen = True AndAlso parNode.Nodes.Count = 0 Then
                .DetailGPSchaetzErrechnet = False
            End If

            'SG-7926 die GPSchaetz ausgeben wenn sie bereits von dem Bearbeiter
            'der die Kostenberechnung erstellt hat gesetzt wurde
            'SG-8466
            If .DetailGPSchaetzErrechnet = True And
                    (objBKBNet.Kennung = "DINNR" Or
                            (objBKBNet.Kennung = "FRENR" And objBKBNet.FRENRTyp <> "POSITION" And objBKBNet.FRENRTyp <> "UEBERSCHRIFT")) AndAlso
                            (privateBisKostengruppenStufeDarstellen = getLevelOfDINNR(parNode) And
                             parNode.Nodes.Count = 0) Then

                ' A cost group, or a non-position and non-heading free number, that sits exactly
                ' at the display depth and has no children loses the computed mark. It also gets
                ' its own stored net estimate and VAT back.
                .DetailGPSchaetzErrechnet = False
                .GPSchaetzNetto = objBKBNet.GPSchaetzNetto
                .MWStTatsaechlich = objBKBNet.MWStTatsaechlichNeu("GPSCHAETZ")

            End If

            ' DetailNrForm starts as the plain number. Lot, building part and cost group numbers
            ' below prefix it with the numbers remembered from earlier calls.
            .DetailELEEingebunden = objBKBNet.ELEEingebunden
            .DetailNrForm = .DetailNr

            'alle wichtigen Nr zwischenspeichern für weitere Berechnungen
            Static sAktLOSNR As String = ""
            ' These Static locals keep their values between calls on the same form instance. The
            ' numbering therefore depends on pre-order traversal: a LOSNR node sets the lot number
            ' before its building parts and cost groups are visited. Lot and building part numbers
            ' are cleared at the root or project node, and a new LOSNR also clears sAktBAUNR.
            If objBKBNet.Kennung = "PRONR" OrElse parNode.Parent Is Nothing Then
                sAktLOSNR = ""
            End If
            ' A lot number is remembered for every later building part and cost group row until
            ' another lot or the root resets it.
            If objBKBNet.Kennung = "LOSNR" Then
                sAktLOSNR = objBKBNet.Nr
            End If

            ' sAktBAUNR is cleared on project, lot and root nodes. As a result, a building part
            ' number never carries over into the next lot.
            Static sAktBAUNR As String = ""
            If objBKBNet.Kennung = "PRONR" OrElse objBKBNet.Kennung = "LOSNR" OrElse parNode.Parent Is Nothing Then
                sAktBAUNR = ""
            End If
            If objBKBNet.Kennung = "BAUNR" Then
                sAktBAUNR = objBKBNet.Nr
                ' A building part prints as "lot.part". Without a lot, the leading dot is removed
                ' further down.
                .DetailNrForm = sAktLOSNR & "." & .DetailNr
            End If

            Static sAktDINNR As String = ""
            ' A cost group, or a free number without a type, prints as "lot.part.number" using the
            ' remembered lot and part.
            If objBKBNet.Kennung = "DINNR" Or
                (objBKBNet.Kennung = "FRENR" AndAlso objBKBNet.FRENRTyp = "") Then
                sAktDINNR = objBKBNet.Nr
                .DetailNrForm = sAktLOSNR & "." & sAktBAUNR & "." & .DetailNr
            End If

            ' Free-number positions show "Pos " and their own number, with no lot or part prefix.
            If objBKBNet.Kennung = "FRENR" AndAlso objBKBNet.FRENRTyp = "POSITION" Then
                sAktDINNR = objBKBNet.Nr
                .DetailNrForm = "Pos " & .DetailNr
            End If

            ' Empty lot or part numbers leave doubled or leading dots, and these two steps remove
            ' them. For example, with no lot and part "B1", ".B1.300" becomes "B1.300". With
            ' neither, "..300" becomes ".300" and then "300".
            .DetailNrForm = .DetailNrForm.Replace("..", ".")
            If .DetailNrForm.StartsWith(".") = True Then
                .DetailNrForm = .DetailNrForm.Substring(1)
            End If

            ' Headings print a single space instead of a number.
            If objBKBNet.Kennung = "FRENR" AndAlso objBKBNet.FRENRTyp = "UEBERSCHRIFT" Then
                .DetailNrForm = " "
            End If

            'hier wird jetzt die Formung nach der Eben Vorgenommen

            'jetzt nochmals alle nötigen Nr zählen um den Formatierung sicherzustellen
            Dim iCount As Integer = 0
            ' iCount counts how many of the lot and building part prefixes are active. These
            ' levels are already visible in the number, so they are not indented again.
            If sAktLOSNR <> "" Then iCount += 1
            If sAktBAUNR <> "" Then iCount += 1

            Dim sVorschub As String = ""
            ' Three spaces of indent per level below 1, minus the active prefixes. For example, a
            ' Level 4 node inside a lot and a building part gets 4 - 1 - 2 = 1 step of three
            ' spaces. A negative or zero bound adds nothing.
            For i As Integer = 1 To parNode.Level - 1 - iCount
                sVorschub = "   " & sVorschub
            Next

            ' The indent is put in front of the number, so the number column shows the tree
            ' structure.
            .DetailNrForm = sVorschub & .DetailNrForm

            'dito mit Ueberschrift
            If Ueberschrift.Trim = "" Then
                ' With no heading set on the form, one is built from the estimate name, the
                ' translated word for "nach", a label for the norm and the gross/net label. An
                ' unknown norm code is printed as it stands.
                .Ueberschrift = .BKBNetBez & " " & Trt("nach") & " "
                Select Case .BKBNetNachLBoderDIN
                    Case "DIN81"
                        .Ueberschrift = .Ueberschrift & "DIN 276 '81 "
                    Case "DIN93"
                        .Ueberschrift = .Ueberschrift & "DIN 276 '93 "
                    Case "DIN06"
                        .Ueberschrift = .Ueberschrift & "DIN 276 '06 "
                    Case "AKS"
                        .Ueberschrift = .Ueberschrift & "AKS "
                    Case "LB"
                        .Ueberschrift = .Ueberschrift & "LB "
                    Case cKoKostenGrpHead.NachElemente
                        .Ueberschrift = .Ueberschrift & "ELEMENTE "
                    Case Else
                        .Ueberschrift = .Ueberschrift & .BKBNetNachLBoderDIN & " "
                End Select
                .Ueberschrift = .Ueberschrift & .StrBruttoNetto
            Else
                .Ueberschrift = Ueberschrift.Trim
                ' A given heading gets the gross/net label only if it contains " nach " followed
                ' by the raw norm code, such as "DIN06", rather than the printed norm label.
                If InStr(.Ueberschrift, " " & Trt("nach") & " " & .BKBNetNachLBoderDIN) > 0 Then
                    .Ueberschrift = .Ueberschrift & " " & .StrBruttoNetto
                End If

            End If

            'SG-7926 Sonderzeilen (LOS /Bauteil / KG / DIN / LB ) hervorheben
            If objBKBNet.Kennung = "PRONR" Or objBKBNet.Kennung = "LOSNR" Or
                    objBKBNet.Kennung = "BAUNR" Or
                    (getLevelOfDINNR(parNode) = 1 And
                        privateBisKostengruppenStufeDarstellen > 1 And
                         KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN <> "LB") Then

                ' Project, lot and building part rows, and top-level cost groups when deeper
                ' levels are shown in a non-LB estimate, are flagged for highlighting.
                .Hervorheben = "X"

            End If

            ' In estimates by elements, root elements are highlighted as well.
            If objBKBNet.KoBKBNetParent.IsSchaetzungNachELEMENTE = True AndAlso objBKBNet.DetailIsROOTELEMENT = True Then

                .Hervorheben = "X"

            End If

            ' The long text column is filled with the long text for positions. When descriptions
            ' are requested, it takes the complex description for elements instead.
            If parMitLangtext = True Then
                If objBKBNet.DetailIsPOSITION = True OrElse objBKBNet.DetailIsSUBELE_POSITION Then
                    .DetailLangtext = objBKBNet.Langtext
                End If
            End If

            If parMitKomplexbeschreibung = True Then
                If objBKBNet.DetailIsROOTELEMENT = True OrElse objBKBNet.DetailIsSUBELEMENT = True Then
                    .DetailLangtext = objBKBNet.ELEKomplexbeschreibung
                End If
            End If

            ' Speichern writes this detail row. The UPDATE further down addresses the row through
            ' objBKBNetDruck.ID, so it relies on Speichern having stored it and set ID.
            .Speichern()
            'die Anderen kümmern sich um die Summen
        End With

        'Diese Zeile muss als EXTRAZEILE eingefügt werden!
        'SG-7926 auch die Kostengruppen einbeziehen, aber nur hier und nicht wie unten maschieren
        Dim bKostengruppeGeschaftelt As Boolean = False
        ' A level-1 cost group gets no separate sum row when both the sum depth and the display
        ' depth are 1. Its amounts already show on its own row, so both the top-down sum below and
        ' the header blanking skip it.
        If (objBKBNet.Kennung = "DINNR" Or
            (objBKBNet.Kennung = "FRENR" And objBKBNet.FRENRTyp <> "POSITION")) _
            And privateSummenFuerKostengruppenStufe = 1 _
                And getLevelOfDINNR(parNode) = 1 And privateBisKostengruppenStufeDarstellen = 1 _
                Then
            bKostengruppeGeschaftelt = True
        End If

        ' A separate print object is used only to carry the sum values. The row itself is written
        ' as a raw INSERT.
        Dim objBKBKGrpNetpDruck As cKoBKBNetDruck = New cKoBKBNetDruck
        objBKBKGrpNetpDruck.FullDatabaseName = parDatabaseName

        Dim bSumD As Boolean = False
        Dim sSql As String = ""
        ' Only cost groups and non-position free numbers whose DIN level is within the sum depth
        ' build a "normal" sum row here.
        If objBKBNet.Kennung = "DINNR" Or (objBKBNet.Kennung = "FRENR" And objBKBNet.FRENRTyp <> "POSITION") Then
            Dim nLvlofDin As Integer = getLevelOfDINNR(objBKBNet)
            If privateSummenFuerKostengruppenStufe >= nLvlofDin And bKostengruppeGeschaftelt = False Then
                With objBKBKGrpNetpDruck
                    Dim sVorschub As String = ""

                    ' The sum label is indented for deeper DIN hierarchy levels: three spaces plus
                    ' three per level above 1. For example, hierarchy 3 gives 3 + 6 = 9 spaces. If
                    ' reading the hierarchy throws, the label is not indented.
                    If parSummenEinruecken = True Then
                        Dim sEinzug As String = "   "
                        Try

                            If objBKBNet.Kennung = "DINNR" AndAlso objBKBNet.DINNRHierarchie > 1 Then
                                sVorschub = "   "
                                For i As Integer = 1 To objBKBNet.DINNRHierarchie - 1
                                    sVorschub = sVorschub & sEinzug
                                Next i
                            End If
                        Catch ex As Exception
                            sVorschub = ""
                        End Try
                    End If
                    ' The label reads as the translated "Summe", the number, three spaces and the
                    ' name. Single quotes in it are doubled before it is placed into the SQL
                    ' literal.
                    .SumBezNormal = sVorschub & Trt("Summe") & " " & objBKBNet.Nr & "   " & objBKBNet.Bezeichnung

                    .SumBudBrutNormal = objBKBNet.GPBudgetBrutto
                    .SumBudNetNormal = objBKBNet.GPBudgetNetto
                    .SumBudBrutNetNormal = objBKBNet.GPBudget
                    .SumSchBrutNormal = objBKBNet.GPSchaetzBrutto
                    .SumSchNetNormal = objBKBNet.GPSchaetzNetto
                    .SumSchBrutNetNormal = objBKBNet.GPSchaetz
                    .SumMWSTPrzNormal = objBKBNet.MWSt
                    .SumMWSTBetrNormal = objBKBNet.MWStTatsaechlichNeu("GPSCHAETZ")
                    .SumPrzAnteilNormal = objBKBNet.PrzVonGP

                    ' The same red/green rule as for the detail row. The three INSERT variants
                    ' differ only in whether SumDiffRedNormal, SumDiffGreenNormal or neither is
                    ' written. Str formats numbers with a period as decimal separator whatever the
                    ' culture.
                    decWert = .SumSchBrutNetNormal - .SumBudBrutNetNormal

                    If decWert > 0 And (.SumSchBrutNetNormal <> 0 Or .SumBudBrutNetNormal <> 0) Then
                        .SumDiffRedNormal = decWert
                        sSql = "INSERT INTO BKBNetDruck (SumBezNormal, SumBudBrutNormal, SumBudNetNormal, SumBudBrutNetNormal, SumSchBrutNormal, SumSchNetNormal, SumSchBrutNetNormal, SumMWSTPrzNormal, SumMWSTBetrNormal, SumPrzAnteilNormal, SumDiffRedNormal) "
                        sSql = sSql & "VALUES ('" & Replace(.SumBezNormal, "'", "''") & "', " & Str(.SumBudBrutNormal) & ", " & Str(.SumBudNetNormal) & ", " & Str(.SumBudBrutNetNormal) & ", " & Str(.SumSchBrutNormal) & ", " & Str(.SumSchNetNormal) & ", " & Str(.SumSchBrutNetNormal) & ", " & Str(.SumMWSTPrzNormal) & ", " & Str(.SumMWSTBetrNormal) & ", " & Str(.SumPrzAnteilNormal) & ", " & Str(.SumDiffRedNormal) & " )"
                    ElseIf decWert <= 0 And (.SumSchBrutNetNormal <> 0 Or .SumBudBrutNetNormal <> 0) Then
                        .SumDiffGreenNormal = decWert
                        sSql = "INSERT INTO BKBNetDruck (SumBezNormal, SumBudBrutNormal, SumBudNetNormal, SumBudBrutNetNormal, SumSchBrutNormal, SumSchNetNormal, SumSchBrutNetNormal, SumMWSTPrzNormal, SumMWSTBetrNormal, SumPrzAnteilNormal, SumDiffGreenNormal) "
                        sSql = sSql & "VALUES ('" & Replace(.SumBezNormal, "'", "''") & "', " & Str(.SumBudBrutNormal) & ", " & Str(.SumBudNetNormal) & ", " & Str(.SumBudBrutNetNormal) & ", " & Str(.SumSchBrutNormal) & ", " & Str(.SumSchNetNormal) & ", " & Str(.SumSchBrutNetNormal) & ", " & Str(.SumMWSTPrzNormal) & ", " & Str(.SumMWSTBetrNormal) & ", " & Str(.SumPrzAnteilNormal) & ", " & Str(.SumDiffGreenNormal) & " )"
                    Else
                        sSql = "INSERT INTO BKBNetDruck (SumBezNormal, SumBudBrutNormal, SumBudNetNormal, SumBudBrutNetNormal, SumSchBrutNormal, SumSchNetNormal, SumSchBrutNetNormal, SumMWSTPrzNormal, SumMWSTBetrNormal, SumPrzAnteilNormal) "
                        sSql = sSql & "VALUES ('" & Replace(.SumBezNormal, "'", "''") & "', " & Str(.SumBudBrutNormal) & ", " & Str(.SumBudNetNormal) & ", " & Str(.SumBudBrutNetNormal) & ", " & Str(.SumSchBrutNormal) & ", " & Str(.SumSchNetNormal) & ", " & Str(.SumSchBrutNetNormal) & ", " & Str(.SumMWSTPrzNormal) & ", " & Str(.SumMWSTBetrNormal) & ", " & Str(.SumPrzAnteilNormal) & ")"
                    End If

                    bSumD = True
                End With
            Else
                bSumD = False
            End If

            ' In bottom-up mode the prepared statement is dropped. The same sum row is then
            ' written after the children by one of the blocks at the end.
            If bSumD = True Then
                bSumD = parSummenTopDown
            End If


            If bSumD = True Then
                SetUpNonSELECT(parDatabaseName, sSql)
                bSumD = False
            End If

        End If


        ' This UPDATE runs for every node after its detail row is saved. It clears the columns
        ' that belong to sum and key-figure rows.
        sSql = ""

        sSql = "UPDATE BKBNetDruck SET "
        ' Summen Leeren für Hierarchiestufen
        If privateKeineSummenInHeader = True AndAlso (objBKBNet.Kennung = "PRONR" _
            Or (objBKBNet.Kennung = "LOSNR" And objBKBNet.GPSchaetzErrechnet = True) _
            Or (objBKBNet.Kennung = "BAUNR" And objBKBNet.GPSchaetzErrechnet = True) _
            Or ((objBKBNet.Kennung = "DINNR" Or (objBKBNet.Kennung = "FRENR" And objBKBNet.FRENRTyp <> "POSITION")) And (privateSummenFuerKostengruppenStufe >= getLevelOfDINNR(parNode) And objBKBNet.GPSchaetzErrechnet = True) _
            And bKostengruppeGeschaftelt = False)) Then

            ' Header rows of the project, and of lots, building parts or cost groups whose totals
            ' are computed, lose all amount columns when header sums are suppressed. Their totals
            ' then appear only in the sum rows.
            sSql = sSql & "GPSchaetzBrutto = NULL, GPSchaetzNetto = NULL,"    'SG-7898
            sSql = sSql & "GPBudgetBrutto = NULL, GPBudgetNetto = NULL,"      'SG-7898
            sSql = sSql & "DetailGPSchaetz = NULL, DetailGPBudget = NULL, PRZvonGPProjGeschaetzt = NULL, DetailDiffRed = NULL, DetailDiffGreen = NULL,"
            sSql = sSql & "MWStBetrag = NULL,"
            sSql = sSql & "MWStTatsaechlich = NULL, "
            ' The difference columns were already nulled above. Clearing sDifferenz keeps the
            ' UPDATE from naming them a second time.
            sDifferenz = ""
        End If

        ' Summen Leeren sonst
        sSql = sSql & "SumBezNormal = NULL, SumBudBrutNormal = NULL, SumBudNetNormal = NULL, SumBudBrutNetNormal = NULL, SumSchBrutNormal = NULL, SumSchNetNormal = NULL, SumSchBrutNetNormal = NULL, "
        ' Every bold, normal and lower sum column is cleared on the detail row, together with the
        ' leftover difference column from sDifferenz.
        sSql = sSql & "SumBezFett = NULL, SumBudBrutFett = NULL, SumBudNetFett = NULL, SumBudBrutNetFett = NULL, SumSchBrutFett = NULL, SumSchNetFett = NULL, SumSchBrutNetFett = NULL, "
        sSql = sSql & "SumBezUnter = NULL, SumBudBrutUnter = NULL, SumBudNetUnter = NULL, SumBudBrutNetUnter = NULL, SumSchBrutUnter = NULL, SumSchNetUnter = NULL, SumSchBrutNetUnter = NULL, "
        sSql = sSql & "SumDiffRedUnter = NULL, SumDiffRedFett = NULL, SumDiffRedNormal = NULL, SumDiffGreenUnter = NULL, SumDiffGreenFett = NULL, SumDiffGreenNormal = NULL, " & sDifferenz   'SG-7898
        sSql = sSql & "GPProjSchaetzBrutto = NULL, GPProjSchaetzMwstBetr = NULL, "  'SG-7898
        sSql = sSql & "SumMWSTPrzNormal = NULL, SumMWSTBetrNormal = NULL, SumPrzAnteilNormal = NULL, "
        sSql = sSql & "SumMWSTPrzFett = NULL, SumMWSTBetrFett = NULL, SumPrzAnteilFett = NULL, "
        sSql = sSql & "SumMWSTPrzUnter = NULL, SumMWSTBetrUnter = NULL, SumPrzAnteilUnter = NULL, "
        ' Keine Kenngröße

        'SG-9789
        sSql = sSql & "KoKennKuerzel = NULL, KoKennBezeichnung = NULL, KoKennDimension = NULL, KoKennMenge = NULL, KoEPProKenn = NULL, KoKennFormel = NULL"

        ' The key-figure list ends without a comma. Each IIf part therefore either adds a leading
        ' comma with its NULL assignment or a single space, so the statement stays well formed
        ' before WHERE.
        sSql = sSql & IIf(objBKBNetDruck.DetailMenge = 0, ", DetailMenge = NULL ", " ").ToString
        sSql = sSql & IIf(objBKBNetDruck.DetailEP = 0, ", DetailEP = NULL ", " ").ToString 'SG-7898
        ' Only this node's detail row is changed, found through the ID set by Speichern.
        sSql = sSql & "WHERE ID = " & objBKBNetDruck.ID

        SetUpNonSELECT(parDatabaseName, sSql)

        'Zweig für Massenberechnung

        Dim bErstesMal As Boolean = True
        ' Quantity calculation rows are written only when the form has quantity calculation
        ' switched on and a list of quantity approaches was passed.
        Dim bPraefixFaktorErlaubt As Boolean = privateMitMassenberechnung
        ' Set for each quantity row: true when the trimmed calculation text starts with a single
        ' or double quote and the line sum is 0. Such a row gets NULL instead of a line sum.
        Dim bReplaceWithNull As Boolean = False

        If bPraefixFaktorErlaubt = True Then
            If parMassenansatz IsNot Nothing Then
                ' bErstesMal is shared across all quantity approaches. Only the very first
                ' matching line for this node, in whichever approach, is treated as the first row.
                For Each objMa In parMassenansatz

                    ' bNurRechenText stays true only when every line of the approach has the same
                    ' head factor times line factor. For example, factors 2, 2, 2 keep it true,
                    ' while 2 and then 3 make it false. A product of 0 is not kept as a reference.
                    Dim bNurRechenText As Boolean = True

                    Dim dblFaktor As Double = 0
                    For Each cBaro In objMa.CollOfBPMassenTabMassen
                        If dblFaktor <> 0 AndAlso dblFaktor <> objMa.BPMassenTabMasHead.Faktor * cBaro.ZlFaktor Then
                            bNurRechenText = False
                            Exit For
                        Else
                            dblFaktor = objMa.BPMassenTabMasHead.Faktor * cBaro.ZlFaktor
                        End If
                    Next

                    ' Only quantity lines whose IdVon equals the current node's ID become print
                    ' rows. They are inserted right after the node's detail row and before its
                    ' children.
                    For Each cBaro In objMa.CollOfBPMassenTabMassen
                        If cBaro.IdVon = objBKBNet.ID Then

                            With objBKBNetDruck
                                ' The detail print object is only used to carry the quantity
                                ' values into the SQL text. It is not saved again.
                                .MasFaktor = objMa.BPMassenTabMasHead.Faktor * cBaro.ZlFaktor
                                .MasRechenText = cBaro.RechenText
                                .MasZeilenSumme = cBaro.ZlSum
                                .MasKZ = cBaro.KZ

                                If bErstesMal = True Then
                                    sSql = "INSERT INTO BKBNetDruck ("
                                    sSql = sSql & "ProjektID,"
                                    sSql = sSql & "ProjektProNr,"
                                    sSql = sSql & "ProjektProBez,"
                                    sSql = sSql & "BKBNetID,"
                                    sSql = sSql & "MasFaktor,"
                                    sSql = sSql & "MasRechenText,"
                                    sSql = sSql & "MasZeilenSumme,"
                                    sSql = sSql & "BKBNetNachLBoderDIN,"
                                    sSql = sSql & "MasKZ) "
                                    sSql = sSql & "VALUES (" & Str(KoProjektAktuell.ID) & ", '"
                                    sSql = sSql & Replace(KoProjektAktuell.ProNr, "'", "''") & "', '"
                                    sSql = sSql & Replace(KoProjektAktuell.ProBez, "'", "''") & "', "
                                    sSql = sSql & Str(KoProjektAktuell.KoBKBNetAktuell.ID) & ", "
                                    sSql = sSql & Str(.MasFaktor) & ", "
                                    sSql = sSql & QuoteForSql(.MasRechenText) & ", "
                                    If String.IsNullOrEmpty(Trim(.MasRechenText)) = False Then
                                        ' First is the first character of the trimmed text. A text
                                        ' that starts with a quote and has a zero line sum prints
                                        ' without a line sum.
                                        bReplaceWithNull = (CStr(Trim(.MasRechenText).First) = "'" Or CStr(Trim(.MasRechenText).First) = Chr(34)) And .MasZeilenSumme = 0
                                    Else
                                        bReplaceWithNull = False
                                    End If
                                    If bReplaceWithNull = False Then
                                        sSql = sSql & Str(.MasZeilenSumme) & ", '"
                                    Else
                                        sSql = sSql & "NULL, '"
                                    End If
                                    sSql = sSql & Replace(KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN, "'", "''") & "', '"
                                    sSql = sSql & Replace(.MasKZ, "'", "''") & "')"

                                    SetUpNonSELECT(parDatabaseName, sSql)

                                    ' From here on, later lines of this node are inserted as
                                    ' follow-up rows.
                                    bErstesMal = False

                                Else

                                    ' With a uniform factor, follow-up rows leave out MasFaktor,
                                    ' so the factor shows only on the first line. With differing
                                    ' factors, every row repeats its own factor.
                                    If bNurRechenText = True Then
                                        'Für nachfolgende Zeilen nicht den Faktor ausgeben sondern NULL eintragen?
                                        sSql = "INSERT INTO BKBNetDruck ("
                                        sSql = sSql & "ProjektID,"
                                        sSql = sSql & "ProjektProNr,"
                                        sSql = sSql & "ProjektProBez,"
                                        sSql = sSql & "BKBNetID,"
                                        sSql = sSql & "MasRechenText,"
                                        sSql = sSql & "MasZeilenSumme,"
                                        sSql = sSql & "BKBNetNachLBoderDIN,"
                                        sSql = sSql & "MasKZ) "
                                        sSql = sSql & "VALUES (" & Str(KoProjektAktuell.ID) & ", '"
                                        sSql = sSql & Replace(KoProjektAktuell.ProNr, "'", "''") & "', '"
                                        sSql = sSql & Replace(KoProjektAktuell.ProBez, "'", "''") & "', "
                                        sSql = sSql & Str(KoProjektAktuell.KoBKBNetAktuell.ID) & ", "
                                        sSql = sSql & QuoteForSql(.MasRechenText) & ", "
                                        If String.IsNullOrEmpty(Trim(.MasRechenText)) = False Then
                                            bReplaceWithNull = (CStr(Trim(.MasRechenText).First) = "'" Or CStr(Trim(.MasRechenText).First) = Chr(34)) And .MasZeilenSumme = 0
                                        Else
                                            bReplaceWithNull = False
                                        End If
                                        If bReplaceWithNull = False Then
                                            sSql = sSql & Str(.MasZeilenSumme) & ", '"
                                        Else
                                            sSql = sSql & "NULL, '"
                                        End If
                                        sSql = sSql & Replace(KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN, "'", "''") & "', '"
                                        sSql = sSql & Replace(.MasKZ, "'", "''") & "')"

                                        SetUpNonSELECT(parDatabaseName, sSql)


                                    Else

                                        sSql = "INSERT INTO BKBNetDruck ("
                                        sSql = sSql & "ProjektID,"
                                        sSql = sSql & "ProjektProNr,"
                                        sSql = sSql & "ProjektProBez,"
                                        sSql = sSql & "BKBNetID,"
                                        sSql = sSql & "MasFaktor,"
                                        sSql = sSql & "MasRechenText,"
                                        sSql = sSql & "MasZeilenSumme,"
                                        sSql = sSql & "BKBNetNachLBoderDIN,"
                                        sSql = sSql & "MasKZ) "
                                        sSql = sSql & "VALUES (" & Str(KoProjektAktuell.ID) & ", '"
                                        sSql = sSql & Replace(KoProjektAktuell.ProNr, "'", "''") & "', '"
                                        sSql = sSql & Replace(KoProjektAktuell.ProBez, "'", "''") & "', "
                                        sSql = sSql & Str(KoProjektAktuell.KoBKBNetAktuell.ID) & ", "
                                        sSql = sSql & Str(.MasFaktor) & ", "
                                        sSql = sSql & QuoteForSql(.MasRechenText) & ", "
                                        If String.IsNullOrEmpty(Trim(.MasRechenText)) = False Then
                                            bReplaceWithNull = (CStr(Trim(.MasRechenText).First) = "'" Or CStr(Trim(.MasRechenText).First) = Chr(34)) And .MasZeilenSumme = 0
                                        Else
                                            bReplaceWithNull = False
                                        End If
                                        If bReplaceWithNull = False Then
                                            sSql = sSql & Str(.MasZeilenSumme) & ", '"
                                        Else
                                            sSql = sSql & "NULL, '"
                                        End If
                                        sSql = sSql & Replace(KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN, "'", "''") & "', '"
                                        sSql = sSql & Replace(.MasKZ, "'", "''") & "')"

                                        SetUpNonSELECT(parDatabaseName, sSql)


                                    End If


                                End If
                            End With
                        End If
                    Next
                Next
            End If
        End If     'Ende der Massenberecnung


        ' Children are handled in TreeView order. nStrukTiefe is passed on so that the deepest
        ' level propagates back up.
        For Each objBKBNetChild As TreeNode In parNode.Nodes
            fill_BKBNetDruckRekursiv(parDatabaseName, objBKBNetChild, parListeIsNettoPur, parMitLangtext, parMitKomplexbeschreibung, parMitBemerkung, parMassenansatz, nStrukTiefe, parSummenEinruecken, parSummenTopDown)
        Next

        ' One progress step per node, taken once its whole subtree is done.
        ProgressBarDruck.PerformStep()

        'Diverse Leerzeilen aufgrund Ebenenwechsel auffüllen
        If Not parNode.Parent Is Nothing Then

            ' A leaf cost group gets its own sum row right after itself. This happens only when
            ' sums are not top-down, because in top-down mode the block before the recursion
            ' already wrote it.
            If parNode.Nodes.Count = 0 Then

                '-----------------------------------------------------------------------------------------
                'diesen Block nur dann ausführen wenn es sich um die letzte Detailebene handelt
                'den gleichen Block noch im unteren Teil der Fuktion !!!!

                '------------- Insert in Bezug auf Parent Level-----------------

                Dim objBKBNetSum As cKoBKBNetDetail
                ' The leaf's own sum row uses a separate object and statement. It is built only
                ' for leaf cost groups and non-position free numbers within the sum depth.
                Dim objBKBNetDruckSum As cKoBKBNetDruck = New cKoBKBNetDruck
                objBKBNetDruckSum.FullDatabaseName = parDatabaseName
                Dim bSumDiffi As Boolean = False
                Dim strSqll As String = ""

                objBKBNetSum = parNode.Tag

                If objBKBNetSum.Kennung = "DINNR" Or (objBKBNetSum.Kennung = "FRENR" And objBKBNetSum.FRENRTyp <> "POSITION") Then
                    Dim nLvlofDin As Integer = getLevelOfDINNR(objBKBNetSum)
                    ' This check is the same as the one before the recursion. The row is written
                    ' only when that earlier block did not write it, that is, when
                    ' parSummenTopDown is false.
                    If privateSummenFuerKostengruppenStufe >= nLvlofDin And bKostengruppeGeschaftelt = False Then
                        With objBKBNetDruckSum
                            Dim sVorschub As String = ""

                            If parSummenEinruecken = True Then
                                Dim sEinzug As String = "   "
                                Try

                                    If objBKBNetSum.Kennung = "DINNR" AndAlso objBKBNetSum.DINNRHierarchie > 1 Then
                                        sVorschub = "   "
                                        For i As Integer = 1 To objBKBNetSum.DINNRHierarchie - 1
                                            sVorschub = sVorschub & sEinzug
                                        Next i
                                    End If
                                Catch ex As Exception
                                    sVorschub = ""
                                End Try
                            End If

                            ' The label is built as in the top-down block, so both modes print
                            ' identical sum rows.
                            .SumBezNormal = sVorschub & Trt("Summe") & " " & objBKBNetSum.Nr & "   " & objBKBNetSum.Bezeichnung

                            .SumBudBrutNormal = objBKBNetSum.GPBudgetBrutto
                            .SumBudNetNormal = objBKBNetSum.GPBudgetNetto
                            .SumBudBrutNetNormal = objBKBNetSum.GPBudget
                            .SumSchBrutNormal = objBKBNetSum.GPSchaetzBrutto
                            .SumSchNetNormal = objBKBNetSum.GPSchaetzNetto
                            .SumSchBrutNetNormal = objBKBNetSum.GPSchaetz
                            .SumMWSTPrzNormal = objBKBNetSum.MWSt
                            .SumMWSTBetrNormal = objBKBNetSum.MWStTatsaechlichNeu("GPSCHAETZ")
                            .SumPrzAnteilNormal = objBKBNetSum.PrzVonGP

                            decWert = .SumSchBrutNetNormal - .SumBudBrutNetNormal

                            If decWert > 0 And (.SumSchBrutNetNormal <> 0 Or .SumBudBrutNetNormal <> 0) Then
                                .SumDiffRedNormal = decWert
                                strSqll = "INSERT INTO BKBNetDruck (SumBezNormal, SumBudBrutNormal, SumBudNetNormal, SumBudBrutNetNormal, SumSchBrutNormal, SumSchNetNormal, SumSchBrutNetNormal, SumMWSTPrzNormal, SumMWSTBetrNormal, SumPrzAnteilNormal, SumDiffRedNormal) "
                                strSqll = strSqll & "VALUES ('" & Replace(.SumBezNormal, "'", "''") & "', " & Str(.SumBudBrutNormal) & ", " & Str(.SumBudNetNormal) & ", " & Str(.SumBudBrutNetNormal) & ", " & Str(.SumSchBrutNormal) & ", " & Str(.SumSchNetNormal) & ", " & Str(.SumSchBrutNetNormal) & ", " & Str(.SumMWSTPrzNormal) & ", " & Str(.SumMWSTBetrNormal) & ", " & Str(.SumPrzAnteilNormal) & ", " & Str(.SumDiffRedNormal) & " )"
                            ElseIf decWert <= 0 And (.SumSchBrutNetNormal <> 0 Or .SumBudBrutNetNormal <> 0) Then
                                .SumDiffGreenNormal = decWert
                                strSqll = "INSERT INTO BKBNetDruck (SumBezNormal, SumBudBrutNormal, SumBudNetNormal, SumBudBrutNetNormal, SumSchBrutNormal, SumSchNetNormal, SumSchBrutNetNormal, SumMWSTPrzNormal, SumMWSTBetrNormal, SumPrzAnteilNormal, SumDiffGreenNormal) "
                                strSqll = strSqll & "VALUES ('" & Replace(.SumBezNormal, "'", "''") & "', " & Str(.SumBudBrutNormal) & ", " & Str(.SumBudNetNormal) & ", " & Str(.SumBudBrutNetNormal) & ", " & Str(.SumSchBrutNormal) & ", " & Str(.SumSchNetNormal) & ", " & Str(.SumSchBrutNetNormal) & ", " & Str(.SumMWSTPrzNormal) & ", " & Str(.SumMWSTBetrNormal) & ", " & Str(.SumPrzAnteilNormal) & ", " & Str(.SumDiffGreenNormal) & " )"
                            Else
                                strSqll = "INSERT INTO BKBNetDruck (SumBezNormal, SumBudBrutNormal, SumBudNetNormal, SumBudBrutNetNormal, SumSchBrutNormal, SumSchNetNormal, SumSchBrutNetNormal, SumMWSTPrzNormal, SumMWSTBetrNormal, SumPrzAnteilNormal) "
                                strSqll = strSqll & "VALUES ('" & Replace(.SumBezNormal, "'", "''") & "', " & Str(.SumBudBrutNormal) & ", " & Str(.SumBudNetNormal) & ", " & Str(.SumBudBrutNetNormal) & ", " & Str(.SumSchBrutNormal) & ", " & Str(.SumSchNetNormal) & ", " & Str(.SumSchBrutNetNormal) & ", " & Str(.SumMWSTPrzNormal) & ", " & Str(.SumMWSTBetrNormal) & ", " & Str(.SumPrzAnteilNormal) & ")"
                            End If

                            bSumDiffi = True

                        End With
                    Else
                        bSumDiffi = False
                    End If

                    ' In top-down mode the prepared leaf sum is dropped, because the block before
                    ' the recursion already inserted it.
                    If objBKBNetSum.Kennung = "DINNR" Or objBKBNetSum.Kennung = "FRENR" Then
                        If bSumDiffi = True Then
                            bSumDiffi = Not parSummenTopDown
                        End If
                    End If

                    If bSumDiffi = True Then
                        SetUpNonSELECT(parDatabaseName, strSqll)
                        bSumDiffi = False
                    End If

                End If

            End If

            '------------- Insert in Bezug auf Nextnode==Nothing-----------------
            If parNode.NextNode Is Nothing Then

                ' When this node is the last child, its parent's totals are written as a closing
                ' sum row. The rows cascade upward as the recursion unwinds: a lot's last child
                ' closes the lot, and once that lot's own call ends, if it is the last child too,
                ' the project sum follows.
                Dim objBKBNetSum As cKoBKBNetDetail
                objBKBNetSum = parNode.Parent.Tag

                Dim objBKBNetDruckSum As cKoBKBNetDruck = New cKoBKBNetDruck
                objBKBNetDruckSum.FullDatabaseName = parDatabaseName
                Dim sSqll As String = ""
                Dim bSumDiffi As Boolean = False

                With objBKBNetDruckSum

                    ' The project total is always inserted, whatever the sum mode. Only its label
                    ' depends on whether this is a partial print.
                    If objBKBNetSum.Kennung = "PRONR" Then     ' Gesamtsumme (Projekt)
                        'SG-7898 in einem Teilausdruck die Summen nicht erfassen
                        If privateTeilausdruck = True Then
                            .SumBezUnter = Trt("Summe")
                        Else
                            .SumBezUnter = Trt("Summe") & " " & Trt("Projekt")
                        End If

                        ' The "Unter" columns hold the project totals.
                        .SumBudBrutUnter = objBKBNetSum.GPBudgetBrutto      'SG-7898
                        .SumBudNetUnter = objBKBNetSum.GPBudgetNetto
                        .SumBudBrutNetUnter = objBKBNetSum.GPBudget
                        .SumSchNetUnter = objBKBNetSum.GPSchaetzNetto       'SG-7898
                        .SumSchBrutNetUnter = objBKBNetSum.GPSchaetz
                        .SumPrzAnteilUnter = objBKBNetSum.PrzVonGP
                        .SumMWSTPrzUnter = objBKBNetSum.MWSt
                        ' The gross project sum on the next line is built from the net sum and
                        ' this VAT amount, each rounded to cents first. For example, 1000.004 net
                        ' and 190.005 VAT give 1000.00 + 190.01 = 1190.01, so the printed figures
                        ' add up.
                        .SumMWSTBetrUnter = objBKBNetSum.MWStTatsaechlichNeu("GPSCHAETZ")

                        'SG-8213 auf der letzten Summenebene stimmt der Wert im Druck nicht
                        .SumSchBrutUnter = Math.Round(.SumSchNetUnter, 2, MidpointRounding.AwayFromZero) + Math.Round(.SumMWSTBetrUnter, 2, MidpointRounding.AwayFromZero)

                        decWert = .SumSchBrutNetUnter - .SumBudBrutNetUnter
                        ' The gross/net choice is read from the estimate that owns the current
                        ' child node.
                        Dim bIsBrutto As Boolean = objBKBNet.KoBKBNetParent.BruttoFlag
                        ' The two project VAT columns are appended to every INSERT variant below
                        ' through this leading-comma fragment. For gross estimates their values
                        ' are Null. For net estimates they hold the VAT and the rounded gross sum.
                        Dim strErsetzungMwstVor As String = ",GPProjSchaetzMwstBetr,GPProjSchaetzBrutto "
                        Dim strErsetzungMwstNach As String = ""
                        If bIsBrutto = True Then
                            strErsetzungMwstNach = ", Null, Null "
                        Else
                            strErsetzungMwstNach = ", " & Str(.SumMWSTBetrUnter) & ", " & Str(.SumSchBrutUnter) & " "
                        End If


                        ' The same red/green rule, applied to the project totals.
                        If decWert > 0 And (.SumSchBrutNetUnter <> 0 Or .SumBudBrutNetUnter <> 0) Then
                            .SumDiffRedUnter = decWert
                            sSqll = "INSERT INTO BKBNetDruck (SumBezUnter, SumBudBrutUnter, SumBudNetUnter, SumBudBrutNetUnter, SumSchBrutUnter, SumSchNetUnter, SumSchBrutNetUnter, SumMWSTPrzUnter, SumMWSTBetrUnter, SumPrzAnteilUnter, SumDiffRedUnter " & strErsetzungMwstVor & ") "
                            sSqll = sSqll & "VALUES ('" & Replace(.SumBezUnter, "'", "''") & "', " & Str(.SumBudBrutUnter) & ", " & Str(.SumBudNetUnter) & ", " & Str(.SumBudBrutNetUnter) & ", " & Str(.SumSchBrutUnter) & ", " & Str(.SumSchNetUnter) & ", " & Str(.SumSchBrutNetUnter) & ", " & Str(.SumMWSTPrzUnter) & ", " & Str(.SumMWSTBetrUnter) & ", " & Str(.SumPrzAnteilUnter) & ", " & Str(.SumDiffRedUnter) & strErsetzungMwstNach & " )"
                        ElseIf decWert <= 0 And (.SumSchBrutNetUnter <> 0 Or .SumBudBrutNetUnter <> 0) Then
                            .SumDiffGreenUnter = decWert
                            sSqll = "INSERT INTO BKBNetDruck (SumBezUnter, SumBudBrutUnter, SumBudNetUnter, SumBudBrutNetUnter, SumSchBrutUnter, SumSchNetUnter, SumSchBrutNetUnter, SumMWSTPrzUnter, SumMWSTBetrUnter, SumPrzAnteilUnter, SumDiffGreenUnter " & strErsetzungMwstVor & ") "
                            sSqll = sSqll & "VALUES ('" & Replace(.SumBezUnter, "'", "''") & "', " & Str(.SumBudBrutUnter) & ", " & Str(.SumBudNetUnter) & ", " & Str(.SumBudBrutNetUnter) & ", " & Str(.SumSchBrutUnter) & ", " & Str(.SumSchNetUnter) & ", " & Str(.SumSchBrutNetUnter) & ", " & Str(.SumMWSTPrzUnter) & ", " & Str(.SumMWSTBetrUnter) & ", " & Str(.SumPrzAnteilUnter) & ", " & Str(.SumDiffGreenUnter) & strErsetzungMwstNach & " )"
                        Else
                            sSqll = "INSERT INTO BKBNetDruck (SumBezUnter, SumBudBrutUnter, SumBudNetUnter, SumBudBrutNetUnter, SumSchBrutUnter, SumSchNetUnter, SumSchBrutNetUnter, SumMWSTPrzUnter, SumMWSTBetrUnter, SumPrzAnteilUnter " & strErsetzungMwstVor & ") "
                            sSqll = sSqll & "VALUES ('" & Replace(.SumBezUnter, "'", "''") & "', " & Str(.SumBudBrutUnter) & ", " & Str(.SumBudNetUnter) & ", " & Str(.SumBudBrutNetUnter) & ", " & Str(.SumSchBrutUnter) & ", " & Str(.SumSchNetUnter) & ", " & Str(.SumSchBrutNetUnter) & ", " & Str(.SumMWSTPrzUnter) & ", " & Str(.SumMWSTBetrUnter) & ", " & Str(.SumPrzAnteilUnter) & strErsetzungMwstNach & " )"
                        End If
                        bSumDiffi = True

                    End If

                    'die Anderen Stufen schreiben dann immer in die nächst höhere Zeile wegen oberer Teil des Codes, also bei ELENR endet die BauNR-Stufe
                    If objBKBNetSum.Kennung = "LOSNR" Or objBKBNetSum.Kennung = "BAUNR" Then       ' LOS + BAUNR (fett)
                        ' Lots and building parts get a bold sum row without a number or indent,
                        ' always inserted when this block runs.
                        .SumBezFett = Trt("Summe") & " " & objBKBNetSum.Bezeichnung
                        .SumBudBrutFett = objBKBNetSum.GPBudgetBrutto
                        .SumBudNetFett = objBKBNetSum.GPBudgetNetto
                        .SumBudBrutNetFett = objBKBNetSum.GPBudget
                        .SumSchBrutFett = objBKBNetSum.GPSchaetzBrutto
                        .SumSchNetFett = objBKBNetSum.GPSchaetzNetto
                        .SumSchBrutNetFett = objBKBNetSum.GPSchaetz
                        .SumMWSTPrzFett = objBKBNetSum.MWSt
                        .SumMWSTBetrFett = objBKBNetSum.MWStTatsaechlichNeu("GPSCHAETZ")
                        .SumPrzAnteilFett = objBKBNetSum.PrzVonGP

                        ' The difference rule again, this time on the bold columns.
                        decWert = .SumSchBrutNetFett - .SumBudBrutNetFett

                        If decWert > 0 And (.SumSchBrutNetFett <> 0 Or .SumBudBrutNetFett <> 0) Then
                            .SumDiffRedFett = decWert
                            sSqll = "INSERT INTO BKBNetDruck (SumBezFett, SumBudBrutFett, SumBudNetFett, SumBudBrutNetFett, SumSchBrutFett, SumSchNetFett, SumSchBrutNetFett, SumMWSTPrzFett, SumMWSTBetrFett, SumPrzAnteilFett, SumDiffRedFett) "
                            sSqll = sSqll & "VALUES ('" & Replace(.SumBezFett, "'", "''") & "', " & Str(.SumBudBrutFett) & ", " & Str(.SumBudNetFett) & ", " & Str(.SumBudBrutNetFett) & ", " & Str(.SumSchBrutFett) & ", " & Str(.SumSchNetFett) & ", " & Str(.SumSchBrutNetFett) & ", " & Str(.SumMWSTPrzFett) & ", " & Str(.SumMWSTBetrFett) & ", " & Str(.SumPrzAnteilFett) & ", " & Str(.SumDiffRedFett) & " )"
                        ElseIf decWert <= 0 And (.SumSchBrutNetFett <> 0 Or .SumBudBrutNetFett <> 0) Then
                            .SumDiffGreenFett = decWert
                            sSqll = "INSERT INTO BKBNetDruck (SumBezFett, SumBudBrutFett, SumBudNetFett, SumBudBrutNetFett, SumSchBrutFett, SumSchNetFett, SumSchBrutNetFett, SumMWSTPrzFett, SumMWSTBetrFett, SumPrzAnteilFett, SumDiffGreenFett ) "
                            sSqll = sSqll & "VALUES ('" & Replace(.SumBezFett, "'", "''") & "', " & Str(.SumBudBrutFett) & ", " & Str(.SumBudNetFett) & ", " & Str(.SumBudBrutNetFett) & ", " & Str(.SumSchBrutFett) & ", " & Str(.SumSchNetFett) & ", " & Str(.SumSchBrutNetFett) & ", " & Str(.SumMWSTPrzFett) & ", " & Str(.SumMWSTBetrFett) & ", " & Str(.SumPrzAnteilFett) & ", " & Str(.SumDiffGreenFett) & " )"
                        Else
                            sSqll = "INSERT INTO BKBNetDruck (SumBezFett, SumBudBrutFett, SumBudNetFett, SumBudBrutNetFett, SumSchBrutFett, SumSchNetFett, SumSchBrutNetFett, SumMWSTPrzFett, SumMWSTBetrFett, SumPrzAnteilFett) "
                            sSqll = sSqll & "VALUES ('" & Replace(.SumBezFett, "'", "''") & "', " & Str(.SumBudBrutFett) & ", " & Str(.SumBudNetFett) & ", " & Str(.SumBudBrutNetFett) & ", " & Str(.SumSchBrutFett) & ", " & Str(.SumSchNetFett) & ", " & Str(.SumSchBrutNetFett) & ", " & Str(.SumMWSTPrzFett) & ", " & Str(.SumMWSTBetrFett) & ", " & Str(.SumPrzAnteilFett) & ")"
                        End If

                        bSumDiffi = True

                    End If


                    ' A cost group parent gets its normal sum row here. This block checks only the
                    ' sum depth.
                    If objBKBNetSum.Kennung = "DINNR" Or (objBKBNetSum.Kennung = "FRENR" And objBKBNetSum.FRENRTyp <> "POSITION") Then      ' Kostengruppe
                        Dim nLvlOfDinSum As Integer = getLevelOfDINNR(objBKBNetSum)
                        If privateSummenFuerKostengruppenStufe >= nLvlOfDinSum Then
                            Dim sVorschub As String = ""

                            ' The indent follows the parent's DIN hierarchy, in the same way as
                            ' the other sum rows.
                            If parSummenEinruecken = True Then
                                Dim sEinzug As String = "   "
                                Try

                                    If objBKBNetSum.Kennung = "DINNR" AndAlso objBKBNetSum.DINNRHierarchie > 1 Then
                                        sVorschub = "   "
                                        For i As Integer = 1 To objBKBNetSum.DINNRHierarchie - 1
                                            sVorschub = sVorschub & sEinzug
                                        Next i
                                    End If
                                Catch ex As Exception
                                    sVorschub = ""
                                End Try
                            End If

                            ' Same label layout as the leaf and top-down sum rows, with the
                            ' parent's values.
                            .SumBezNormal = sVorschub & Trt("Summe") & " " & objBKBNetSum.Nr & "   " & objBKBNetSum.Bezeichnung
                            .SumBudBrutNormal = objBKBNetSum.GPBudgetBrutto
                            .SumBudNetNormal = objBKBNetSum.GPBudgetNetto
                            .SumBudBrutNetNormal = objBKBNetSum.GPBudget
                            .SumSchBrutNormal = objBKBNetSum.GPSchaetzBrutto
                            .SumSchNetNormal = objBKBNetSum.GPSchaetzNetto
                            .SumSchBrutNetNormal = objBKBNetSum.GPSchaetz
                            .SumMWSTPrzNormal = objBKBNetSum.MWSt
                            .SumMWSTBetrNormal = objBKBNetSum.MWStTatsaechlichNeu("GPSCHAETZ")
                            .SumPrzAnteilNormal = objBKBNetSum.PrzVonGP

                            decWert = .SumSchBrutNetNormal - .SumBudBrutNetNormal

                            If decWert > 0 And (.SumSchBrutNetNormal <> 0 Or .SumBudBrutNetNormal <> 0) Then
                                .SumDiffRedNormal = decWert
                                sSqll = "INSERT INTO BKBNetDruck (SumBezNormal, SumBudBrutNormal, SumBudNetNormal, SumBudBrutNetNormal, SumSchBrutNormal, SumSchNetNormal, SumSchBrutNetNormal, SumMWSTPrzNormal, SumMWSTBetrNormal, SumPrzAnteilNormal, SumDiffRedNormal) "
                                sSqll = sSqll & "VALUES ('" & Replace(.SumBezNormal, "'", "''") & "', " & Str(.SumBudBrutNormal) & ", " & Str(.SumBudNetNormal) & ", " & Str(.SumBudBrutNetNormal) & ", " & Str(.SumSchBrutNormal) & ", " & Str(.SumSchNetNormal) & ", " & Str(.SumSchBrutNetNormal) & ", " & Str(.SumMWSTPrzNormal) & ", " & Str(.SumMWSTBetrNormal) & ", " & Str(.SumPrzAnteilNormal) & ", " & Str(.SumDiffRedNormal) & " )"
                            ElseIf decWert <= 0 And (.SumSchBrutNetNormal <> 0 Or .SumBudBrutNetNormal <> 0) Then
                                .SumDiffGreenNormal = decWert
                                sSqll = "INSERT INTO BKBNetDruck (SumBezNormal, SumBudBrutNormal, SumBudNetNormal, SumBudBrutNetNormal, SumSchBrutNormal, SumSchNetNormal, SumSchBrutNetNormal, SumMWSTPrzNormal, SumMWSTBetrNormal, SumPrzAnteilNormal, SumDiffGreenNormal) "
                                sSqll = sSqll & "VALUES ('" & Replace(.SumBezNormal, "'", "''") & "', " & Str(.SumBudBrutNormal) & ", " & Str(.SumBudNetNormal) & ", " & Str(.SumBudBrutNetNormal) & ", " & Str(.SumSchBrutNormal) & ", " & Str(.SumSchNetNormal) & ", " & Str(.SumSchBrutNetNormal) & ", " & Str(.SumMWSTPrzNormal) & ", " & Str(.SumMWSTBetrNormal) & ", " & Str(.SumPrzAnteilNormal) & ", " & Str(.SumDiffGreenNormal) & " )"
                            Else
                                sSqll = "INSERT INTO BKBNetDruck (SumBezNormal, SumBudBrutNormal, SumBudNetNormal, SumBudBrutNetNormal, SumSchBrutNormal, SumSchNetNormal, SumSchBrutNetNormal, SumMWSTPrzNormal, SumMWSTBetrNormal, SumPrzAnteilNormal) "
                                sSqll = sSqll & "VALUES ('" & Replace(.SumBezNormal, "'", "''") & "', " & Str(.SumBudBrutNormal) & ", " & Str(.SumBudNetNormal) & ", " & Str(.SumBudBrutNetNormal) & ", " & Str(.SumSchBrutNormal) & ", " & Str(.SumSchNetNormal) & ", " & Str(.SumSchBrutNetNormal) & ", " & Str(.SumMWSTPrzNormal) & ", " & Str(.SumMWSTBetrNormal) & ", " & Str(.SumPrzAnteilNormal) & ")"
                            End If

                            bSumDiffi = True
                        Else
                            bSumDiffi = False
                        End If

                        If bSumDiffi = True Then
                            ' In top-down mode this row was already inserted before the parent's
                            ' children, so it is skipped here.
                            bSumDiffi = Not parSummenTopDown
                        End If

                    End If

                    ' At most one closing row is written per call. A parent is never both a
                    ' project and a lot or cost group, so at most one of the branches above fills
                    ' sSqll.
                    If bSumDiffi = True Then
                        SetUpNonSELECT(parDatabaseName, sSqll)
                        bSumDiffi = False
                    End If

                End With

            End If

        End If

    End Sub

End Class
