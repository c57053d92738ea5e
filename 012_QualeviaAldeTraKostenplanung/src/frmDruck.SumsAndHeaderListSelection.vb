' Prepares and configures the printing of a cost list from a tree of detail records.
' setPrivateVars copies the dialog's options into private fields and turns each selected cost
' group and its ancestors into a list of DIN numbers. bereiteTreeAuf then uses those fields to
' copy the visible source nodes into a print tree, and records the ancestor IDs of selected nodes
' through FillParentIds2SumNew4Teilausdruck. KorrigierSum4Teilausdruck replaces leaf estimates
' with the values from the current project's detail tree. Summiere_Mwst groups net and VAT amounts
' by rate from a temporary print table. The selection buttons keep the chosen IDs in control Tags,
' and closing the form writes the options to the ini settings.
Option Strict Off
Option Explicit On
Imports Qualevia.Allgemein.DB
Imports Qualevia.AVA.Classes

Partial Public Class frmDruck
    Inherits System.Windows.Forms.Form

#Region "Private Variablen für Eigenschaften"
#End Region

    ''' <summary>
    ''' Only leaves are changed; inner nodes are just walked. Each leaf's estimate is set from the
    ''' node named "D" &amp; ID in the current project's detail tree, and only when that source
    ''' node's estimate is marked as computed.
    ''' </summary>
    Private Sub KorrigierSum4Teilausdruck(locDruckTreeNode As TreeNode)
        If locDruckTreeNode.Nodes.Count > 0 Then
            For Each locDetailTree2Node As TreeNode In locDruckTreeNode.Nodes
                KorrigierSum4Teilausdruck(locDetailTree2Node)
            Next
        Else
            Dim locKoBKBNetDetail2 As cKoBKBNetDetail = locDruckTreeNode.Tag
            Dim locDetailTree4ID As Integer = locKoBKBNetDetail2.ID
            Dim locDetailTreeNode As TreeNode = Nothing
            ' An ID of zero or less skips the search, so locDetailTreeNode stays Nothing and the
            ' leaf keeps its value.
            If locDetailTree4ID > 0 Then
                ' The search covers all depths; if several nodes match, the last match wins.
                For Each locTreeNode As TreeNode In KoProjektAktuell.KoBKBNetAktuell.TvDetailTree.Nodes.Find("D" & locDetailTree4ID, True)
                    locDetailTreeNode = locTreeNode
                Next
            End If
            If locDetailTreeNode IsNot Nothing Then
                Dim locKoBKBNetDetail As cKoBKBNetDetail = locDetailTreeNode.Tag
                If locKoBKBNetDetail.GPSchaetzErrechnet Then
                    ' BAUNR and LOSNR leaves get 0, so a computed total on a building part or lot
                    ' is not carried into the printed value.
                    If locKoBKBNetDetail.Kennung = "BAUNR" Or locKoBKBNetDetail.Kennung = "LOSNR" Then
                        locKoBKBNetDetail2.GPSchaetz = 0
                    Else
                        ' The copied value is an entered figure, so the computed flag is cleared;
                        ' BruttoFlag decides whether the gross or net estimate is taken.
                        locKoBKBNetDetail2.GPSchaetzErrechnet = False
                        If KoProjektAktuell.KoBKBNetAktuell.BruttoFlag = False Then
                            locKoBKBNetDetail2.GPSchaetz = locKoBKBNetDetail.GPSchaetzNetto
                        Else
                            locKoBKBNetDetail2.GPSchaetz = locKoBKBNetDetail.GPSchaetzBrutto
                        End If
                        If IsDesignNET() = True Then
                            Dim debugx As Decimal = locKoBKBNetDetail2.GPSchaetzNetto
                            Dim debugx2 As Decimal = locKoBKBNetDetail2.GPSchaetzBrutto
                        End If

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both totals are reset, then the GPSchaetz and GPBudget of the direct children are added.
    ''' Grandchildren are not included, and a node without children yields 0 and 0.
    ''' </summary>
    Private Sub GetSumOfChilden(parNode As TreeNode, ByRef GPSchaetz As Decimal, ByRef GPBudget As Decimal)
        GPSchaetz = Nothing
        GPBudget = Nothing
        For Each locDetailTree2Node As TreeNode In parNode.Nodes
            If locDetailTree2Node.Parent.Name = parNode.Name Then
                Dim locKoBKBNetDetail2 As cKoBKBNetDetail = locDetailTree2Node.Tag
                GPSchaetz += locKoBKBNetDetail2.GPSchaetz
                GPBudget += locKoBKBNetDetail2.GPBudget
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every cKoBKBNetDruck row of the temporary table is read with no filter or order. Amounts are
    ''' added into locMwstColl under the key "Mwst" &amp; rate, and existing entries there are added
    ''' to, not replaced. dAddierteGPNetto gets the net of every counted row, including rate-0 rows.
    ''' The function returns True in every case.
    ''' </summary>
    Private Function Summiere_Mwst(locTempDruckDBName As String, ByRef locMwstColl As Collection, Optional ByRef dAddierteGPNetto As Decimal = Nothing) As Boolean
        dAddierteGPNetto = Nothing
        Dim locDruck4MwstList As Collection = BPDBEngine.GetObjectResultColl(locTempDruckDBName, GetType(cKoBKBNetDruck), "", "", Nothing, Nothing)
        Dim locMwstWerte As clsMWSTWerte = Nothing
        Dim locGPNetto As Decimal
        Dim locSumMwstSatz As Double
        Dim locSumMWStBetrag As Decimal
        Dim NochNichtBerTxt As String = ""
        For Each locKoBKBNetDruck As cKoBKBNetDruck In locDruck4MwstList
            ' The row's own position type replaces the "NNN" default only when it is known; a type
            ' with OhneGP set excludes the row entirely.
            Dim locClsPosTyp As clsPosTyp = clsKoPosTypen.Liste("NNN")
            If locKoBKBNetDruck.DetailPosTypRek IsNot Nothing Then
                If clsKoPosTypen.Liste.ContainsKey(locKoBKBNetDruck.DetailPosTypRek) Then
                    locClsPosTyp = clsKoPosTypen.Liste(locKoBKBNetDruck.DetailPosTypRek)
                End If
            End If
            If locClsPosTyp.OhneGP = False Then
                If locKoBKBNetDruck.DetailKennung <> "ELENR" Then
                    ' A row without Kennung becomes a sum record when its label contains the text
                    ' Trt returns for "Summe", then a space, NochNichtBerTxt and three spaces. Its
                    ' net is then taken from the normal or the bold sum column.
                    If locKoBKBNetDruck.DetailKennung Is Nothing And InStr(locKoBKBNetDruck.SumBezNormal, Trt("Summe") & " " & NochNichtBerTxt & "   ") > 0 Then
                        locKoBKBNetDruck.DetailKennung = "SummenrecNormal"
                        locKoBKBNetDruck.GPSchaetzNetto = locKoBKBNetDruck.SumSchNetNormal
                    ElseIf locKoBKBNetDruck.DetailKennung Is Nothing And InStr(locKoBKBNetDruck.SumBezFett, Trt("Summe") & " " & NochNichtBerTxt & "   ") > 0 Then
                        locKoBKBNetDruck.DetailKennung = "SummenrecFett"
                        locKoBKBNetDruck.GPSchaetzNetto = locKoBKBNetDruck.SumSchNetFett
                    End If
                    ' Computed detail rows, and rows still without Kennung, are skipped. Only
                    ' entered values and recognised sum rows are counted.
                    If locKoBKBNetDruck.DetailGPSchaetzErrechnet Or locKoBKBNetDruck.DetailKennung Is Nothing Then
                        Continue For
                    End If
                Else
                    ' An ELENR row counts only if element content is suppressed or its ELENR type
                    ' is POSITION.
                    If privateUnterdrueckeElementeinhalt Or locKoBKBNetDruck.DetailELENRTyp = "POSITION" Then
                    Else
                        Continue For
                    End If
                End If
                locGPNetto = locKoBKBNetDruck.GPSchaetzNetto
                If locKoBKBNetDruck.DetailKennung = "SummenrecNormal" Then
                    NochNichtBerTxt = ""
                    locSumMwstSatz = locKoBKBNetDruck.SumMWSTPrzNormal
                ElseIf locKoBKBNetDruck.DetailKennung = "SummenrecFett" Then
                    NochNichtBerTxt = ""
                    locSumMwstSatz = locKoBKBNetDruck.SumMWSTPrzFett
                Else
                    ' For Decimal, Nothing means 0. A row with a net amount uses its actual rate
                    ' rounded away from zero, so 7.125 becomes 7.13, not the 7.12 of banker's
                    ' rounding.
                    If locGPNetto <> Nothing Then
                        NochNichtBerTxt = ""
                        locSumMwstSatz = Math.Round(locKoBKBNetDruck.MWStTatsaechlich, 2, MidpointRounding.AwayFromZero)
                    Else
                        ' A zero-net row remembers its DetailNr, so a later label such as "Summe "
                        ' & DetailNr & "   " is recognised as its sum record.
                        NochNichtBerTxt = locKoBKBNetDruck.DetailNr
                        locSumMwstSatz = 0
                    End If
                End If
                ' The net is added before the rate test, so rate-0 rows raise dAddierteGPNetto but
                ' create no VAT entry.
                dAddierteGPNetto += locGPNetto
                locSumMWStBetrag = locKoBKBNetDruck.MWStBetrag
                If locSumMwstSatz = 0 Then
                Else
                    ' A missing VAT amount is derived from the net, e.g. 1000 at 19 gives 1000 ×
                    ' 19 / 100 = 190.
                    If locGPNetto <> Nothing And locSumMWStBetrag = Nothing Then
                        locSumMWStBetrag = CDec(locGPNetto * locSumMwstSatz / 100)
                    End If
                    ' The key uses Double.ToString in the current culture, so rate 19 gives
                    ' "Mwst19", and equal rates always reach the same entry.
                    If locMwstColl.Contains("Mwst" & locSumMwstSatz.ToString) Then
                        locMwstWerte = locMwstColl.Item("Mwst" & locSumMwstSatz.ToString)
                        locMwstWerte.GPNetto += locGPNetto
                        locMwstWerte.MWSTBetrag += locSumMWStBetrag
                    Else
                        locMwstWerte = New clsMWSTWerte
                        locMwstWerte.GPNetto = locGPNetto
                        locMwstWerte.MWSTBetrag = locSumMWStBetrag
                        locMwstWerte.MWSTSatz = locSumMwstSatz
                        locMwstColl.Add(locMwstWerte, "Mwst" & locSumMwstSatz.ToString)
                    End If
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Child nodes that pass the filters are copied into parNodeZiel as new nodes with the same
    ''' Name and the same Tag object. Only shown nodes are descended into, so a hidden node hides
    ''' its whole subtree. The return value counts the nodes added at every depth.
    ''' </summary>
    Private Function bereiteTreeAuf(parNodeQuelle As TreeNode, parNodeZiel As TreeNode) As Integer
        ' Each call adds the counts returned by its recursive calls, so the top-level return
        ' includes nodes added at every depth.
        Dim locAnzahlKnoten As Integer = 0
        Static locKoKostenGrpHead As cKoKostenGrpHead = Nothing
        For Each locNodeQuelle As TreeNode In parNodeQuelle.Nodes
            Dim locKoBKBNetDetail As cKoBKBNetDetail = locNodeQuelle.Tag
            Dim locNodeZeigen As Boolean = True
            ' Zero lines (estimate and budget both 0) are hidden, except DIN06 numbers ending in
            ' "00" and headings while positions are printed.
            If locNodeZeigen = True And locKoBKBNetDetail.GPSchaetz = 0 And locKoBKBNetDetail.GPBudget = 0 And privateUnterdrueckeNullzeilen = True Then
                If KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = "DIN06" And Strings.Right(locKoBKBNetDetail.Nr, 2) = "00" Then
                Else
                    If locKoBKBNetDetail.FRENRTyp = "UEBERSCHRIFT" And privateOhnePositionen = False Then
                    Else
                        locNodeZeigen = False
                    End If
                End If
            End If
            ' When element content is printed, ELENR nodes that are not embedded are made visible
            ' again, which overrides the zero-line rule above.
            If privateUnterdrueckeElementeinhalt Then
                If locKoBKBNetDetail.Kennung = "ELENR" Then
                    If locKoBKBNetDetail.ELEEingebunden Then
                    Else
                        locNodeZeigen = False
                    End If
                End If
            Else
                If locKoBKBNetDetail.Kennung = "ELENR" Then
                    If locKoBKBNetDetail.ELEEingebunden Then
                    Else
                        locNodeZeigen = True
                    End If
                End If
            End If

            If locNodeZeigen = True Then
                ' And binds tighter than OrElse, so this reads as (FRENR and POSITION) or ELENR.
                ' Both kinds are hidden when positions are left out.
                If locKoBKBNetDetail.Kennung = "FRENR" And locKoBKBNetDetail.FRENRTyp = "POSITION" OrElse locKoBKBNetDetail.Kennung = "ELENR" Then
                    If privateOhnePositionen Then
                        locNodeZeigen = False
                    End If
                End If
            End If
            ' The lot list is given leading and trailing commas, and this change is kept in the
            ' field. "3,7" becomes ",3,7,", so ID 3 matches ",3," and never 13. The ancestors of
            ' each kept lot are recorded.
            If locNodeZeigen And locKoBKBNetDetail.Kennung = "LOSNR" And privateLosIDs.Trim <> "" Then
                If privateLosIDs.StartsWith(",") Then
                Else
                    privateLosIDs = "," & privateLosIDs
                End If
                If privateLosIDs.EndsWith(",") Then
                Else
                    privateLosIDs &= ","
                End If
                If privateLosIDs.Contains("," & locKoBKBNetDetail.ID & ",") Then
                Else
                    locNodeZeigen = False
                End If
                If locNodeZeigen = True Then
                    FillParentIds2SumNew4Teilausdruck(locNodeQuelle)
                End If
            End If
            ' Same filter as for lots, applied to building parts through privateBTIDs.
            If locNodeZeigen And locKoBKBNetDetail.Kennung = "BAUNR" And privateBTIDs.Trim <> "" Then
                If privateBTIDs.StartsWith(",") Then
                Else
                    privateBTIDs = "," & privateBTIDs
                End If
                If privateBTIDs.EndsWith(",") Then
                Else
                    privateBTIDs &= ","
                End If
                If privateBTIDs.Contains("," & locKoBKBNetDetail.ID & ",") Then
                Else
                    locNodeZeigen = False
                End If
                If locNodeZeigen = True Then
                    FillParentIds2SumNew4Teilausdruck(locNodeQuelle)
                End If
            End If
            ' Writes "" into the shared detail object, so the change outlasts this print.
            If locKoBKBNetDetail.FRENRTyp Is Nothing Then
                locKoBKBNetDetail.FRENRTyp = ""
            End If
            ' Cost group nodes are DINNR nodes, or FRENR nodes that are neither a position nor a
            ' heading. They are hidden below the chosen level, and when a number list exists, only
            ' listed numbers stay.
            If locNodeZeigen And (locKoBKBNetDetail.Kennung = "DINNR" _
                    Or locKoBKBNetDetail.Kennung = "FRENR" And locKoBKBNetDetail.FRENRTyp <> "POSITION" And locKoBKBNetDetail.FRENRTyp <> "UEBERSCHRIFT") Then
                If getLevelOfDINNR(locKoBKBNetDetail) > privateBisKostengruppenStufeDarstellen Then
                    locNodeZeigen = False
                End If
                If privateKgLbNRs.Trim <> "" Then
                    If privateKgLbNRs.StartsWith(",") Then
                    Else
                        privateKgLbNRs = "," & privateKgLbNRs
                    End If
                    If privateKgLbNRs.EndsWith(",") Then
                    Else
                        privateKgLbNRs &= ","
                    End If
                    ' Ancestors are recorded for a listed number even when the level test above
                    ' has already hidden the node.
                    If privateKgLbNRs.Contains("," & locKoBKBNetDetail.Nr & ",") Then
                        FillParentIds2SumNew4Teilausdruck(locNodeQuelle)
                    Else
                        locNodeZeigen = False
                    End If
                End If
            End If
            ' The copy adds 1 for itself and then the count its recursive call returns.
            If locNodeZeigen Then
                Dim locTempDruckNode As New TreeNode
                locTempDruckNode.Name = locNodeQuelle.Name
                locTempDruckNode.Tag = locNodeQuelle.Tag
                parNodeZiel.Nodes.Add(locTempDruckNode)
                locAnzahlKnoten += 1
                locAnzahlKnoten += bereiteTreeAuf(locNodeQuelle, locTempDruckNode)
            End If
        Next
        Return locAnzahlKnoten
    End Function

    Private Sub btnDrucken_Click(sender As Object, e As EventArgs) Handles btnDrucken.Click
        ' The options must be copied into the fields before printing, because the tree preparation
        ' and sums read those fields.
        privateMitVorschau = False
        setPrivateVars()
        druckeListe()
    End Sub

    Private Sub setPrivateVars()
        ' Each "Mit" box means "include", so it is negated into the suppression flags.
        privateUnterdrueckeNullzeilen = Not chkMitNullzeilen.Checked
        privateUnterdrueckeElementeinhalt = Not chkMitElementeinhalt.Checked
        privateOhnePositionen = chkOhnePositionen.Checked
        privateMitMassenberechnung = chkMitMassenberechnung.Checked
        privateMitLangtext = chkMitLangtext.Checked
        privateMitKomplexbeschreibung = chkMitKomplexbeschreibung.Checked

        privateBisKostengruppenStufeDarstellen = nupBisKoGrpStufe.Value
        privateSummenFuerKostengruppenStufe = nupSumBisKoGrpStufe.Value
        privateProjektZusammenfassung = False
        ' Each Tag holds a comma-separated list of IDs; a missing Tag becomes "".
        privateLosIDs = IIf(txtLose.Tag Is Nothing, "", CStr(txtLose.Tag)).ToString
        privateBTIDs = IIf(txtBTs.Tag Is Nothing, "", CStr(txtBTs.Tag)).ToString
        privateKgLbIDs = IIf(txtKGsLBs.Tag Is Nothing, "", CStr(txtKGsLBs.Tag)).ToString
        privateKgLbNRs = ""
        ' privateKgLbNRs is still empty here, so only the ID lists decide whether this is a
        ' partial print.
        privateTeilausdruck = privateKgLbIDs.Trim <> "" Or privateKgLbNRs.Trim <> "" Or privateBTIDs.Trim <> "" Or privateLosIDs <> ""
        ' The list is reset for every run, because bereiteTreeAuf only ever adds to it.
        privateIds2SumNew4Teilausdruck = ""
        If privateKgLbIDs.Trim <> "" Then
            ' Non-numeric entries are ignored. For each group found, its DIN number and every
            ' ancestor's number are added as ",n,", skipping any already present. A group 331
            ' under 330 and 300 gives ",331,,330,,300,".
            For Each locKgLbID As String In privateKgLbIDs.Split(",")
                Dim locKgLbIDint As Integer = 0
                If Integer.TryParse(locKgLbID, locKgLbIDint) Then
                    Dim locTN As TreeNode = privateKoKostenGrpHead.GetTreeNodeById(locKgLbIDint)
                    If locTN IsNot Nothing Then
                        Dim locKGD As cKoKostenGrpDetail = locTN.Tag
                        Do Until locKGD Is Nothing
                            Dim DINNummer As String = locKGD.DINNummer
                            DINNummer = "," & DINNummer & ","
                            If privateKgLbNRs.Contains(DINNummer) Then
                            Else
                                privateKgLbNRs &= DINNummer
                            End If
                            locKGD = privateKoKostenGrpHead.GetParent(locKGD)
                        Loop
                    End If
                End If
            Next
            If privateKgLbNRs = "" Then
            Else
                ' ",331,,330,,300," becomes ",331,330,300," and then "331,330,300". bereiteTreeAuf
                ' adds the edge commas back before matching.
                privateKgLbNRs = privateKgLbNRs.Replace(",,", ",")
                If privateKgLbNRs.StartsWith(",") Then
                    privateKgLbNRs = privateKgLbNRs.Substring(1)
                End If
                If privateKgLbNRs.EndsWith(",") Then
                    privateKgLbNRs = privateKgLbNRs.Substring(0, privateKgLbNRs.Length - 1)
                End If
            End If
        End If
        ' Header sums are always switched off for this dialog, whatever the other options are.
        privateKeineSummenInHeader = True
        privateMitBemerkung = chkMitBemerkung.Checked

        mvarUeberschrift = txtUeberschrift.Text.Trim
    End Sub

    ''' <summary>
    ''' Walks from the node up to the root and records each ancestor's ID as "|id|"; the node itself
    ''' is not recorded. The ID is the name after its first character, e.g. "D42" gives 42. Names of
    ''' one character, non-numeric names and IDs of zero or less are skipped.
    ''' </summary>
    Private Sub FillParentIds2SumNew4Teilausdruck(locTreeNode As TreeNode)
        Dim curPar As TreeNode = locTreeNode
        Do While curPar.Parent IsNot Nothing
            Dim ParentID As Integer = 0
            Dim ParentIDstr As String = ""
            If Len(curPar.Parent.Name) > 1 Then
                ParentIDstr = Mid(curPar.Parent.Name, 2)
            End If
            If Integer.TryParse(ParentIDstr, ParentID) Then
                If ParentID > 0 Then
                    ' An ID already present is removed and then appended again, so each ID appears
                    ' once and the last recorded one is at the end.
                    If InStr(privateIds2SumNew4Teilausdruck, "|" & ParentID & "|") > 0 Then
                        privateIds2SumNew4Teilausdruck = Replace(privateIds2SumNew4Teilausdruck, "|" & ParentID & "|", "")
                    End If
                    privateIds2SumNew4Teilausdruck &= "|" & ParentID & "|"
                End If
            End If
            curPar = curPar.Parent
        Loop
    End Sub

    ''' <summary>
    ''' Loads the "KopfZeilen" list names and preselects the entry whose trimmed name equals the
    ''' text, ignoring case. A positive RetID stores the ID in Tag and the name in the text. With no
    ''' names nothing is shown.
    ''' </summary>
    Private Sub btnDruckKopfAuswahl_Click(sender As Object, e As EventArgs) Handles btnDruckKopfAuswahl.Click
        Dim locKoListHeader As New cKoListHeader
        locKoListHeader.ListTyp = "KopfZeilen"
        locKoListHeader.Laden()
        If locKoListHeader.KoListNamenCol.Count > 0 Then
            Dim locPosToSelect As Integer = 0
            If txtDruckKopf.Text.Trim <> "" Then
                For Each locKoListNamen As cKoListNamen In locKoListHeader.KoListNamenCol
                    If locKoListNamen.ListName.Trim.ToUpper = txtDruckKopf.Text.Trim.ToUpper Then
                        locPosToSelect = locKoListNamen.Id
                        Exit For
                    End If
                Next
            End If
            Dim frmAusw As New frmAuswahl
            frmAusw.typeOfObjects = GetType(cKoListNamen)
            frmAusw.CollOfSingleDBObjects = locKoListHeader.KoListNamenCol
            frmAusw.lIDToPositionTo = locPosToSelect
            frmAusw.ShowDialog()
            If frmAusw.RetID > 0 Then
                txtDruckKopf.Tag = frmAusw.RetID
                ' The collection is looked up with the key "I" & ID, so the chosen ID must be a
                ' key in it.
                txtDruckKopf.Text = CType(locKoListHeader.KoListNamenCol("I" & frmAusw.RetID), cKoListNamen).ListName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same selection as for the header, but over the "Kostenschaetzung" list names; the ID is kept
    ''' in txtDruckListe.Tag.
    ''' </summary>
    Private Sub btnDruckListeAuswahl_Click(sender As Object, e As EventArgs) Handles btnDruckListeAuswahl.Click
        Dim locKoListHeader As New cKoListHeader
        locKoListHeader.ListTyp = "Kostenschaetzung"
        locKoListHeader.Laden()
        If locKoListHeader.KoListNamenCol.Count > 0 Then
            Dim locPosToSelect As Integer = 0
            If txtDruckListe.Text.Trim <> "" Then
                For Each locKoListNamen As cKoListNamen In locKoListHeader.KoListNamenCol
                    If locKoListNamen.ListName.Trim.ToUpper = txtDruckListe.Text.Trim.ToUpper Then
                        locPosToSelect = locKoListNamen.Id
                        Exit For
                    End If
                Next
            End If
            Dim frmAusw As New frmAuswahl
            frmAusw.typeOfObjects = GetType(cKoListNamen)
            frmAusw.CollOfSingleDBObjects = locKoListHeader.KoListNamenCol
            frmAusw.lIDToPositionTo = locPosToSelect
            frmAusw.ShowDialog()
            If frmAusw.RetID > 0 Then
                txtDruckListe.Tag = frmAusw.RetID
                txtDruckListe.Text = CType(locKoListHeader.KoListNamenCol("I" & frmAusw.RetID), cKoListNamen).ListName
            End If
        End If
    End Sub


    ''' <summary>
    ''' Only currencies with a positive ID are offered, keyed "I" &amp; ID, and the one matching the
    ''' current text is preselected. If none exist, a message is shown and nothing changes.
    ''' </summary>
    Private Sub btnWaehrungAuswahl_Click(sender As Object, e As EventArgs) Handles btnWaehrungAuswahl.Click
        Dim locWaehrungCol As Collection
        Dim locWaehrungCol2 As New Collection
        Dim WhereClause As String = ""
        Dim OrderClause As String = "Waehrung"
        locWaehrungCol = BPDBEngine.GetObjectResultColl(CType(New cKoWaehrung(), cBaseWaehrung).FullDatabaseName, GetType(cKoWaehrung), WhereClause, OrderClause, Nothing, Nothing)
        Dim locAktWaehrCBOItemID As Integer = 0
        locWaehrungCol2.Clear()
        For Each locWaehr As cKoWaehrung In locWaehrungCol
            If locWaehr.ID > 0 Then
                If locWaehr.Waehrung = txtWaehrung.Text Then
                    locAktWaehrCBOItemID = locWaehr.ID
                End If
                locWaehrungCol2.Add(locWaehr, "I" & locWaehr.ID)
            End If
        Next
        If locWaehrungCol2.Count <= 0 Then
            MsgBox("Es wurden keine Währungen gefunden. Zunächst sind Einträge in der Währungs-DB vorzunehmen.")
            Exit Sub
        End If
        Dim tmpAuswahlForm As New frmAuswahl()
        tmpAuswahlForm.typeOfObjects = GetType(cKoWaehrung)
        tmpAuswahlForm.CollOfSingleDBObjects = locWaehrungCol2
        tmpAuswahlForm.lIDToPositionTo = locAktWaehrCBOItemID
        tmpAuswahlForm.ShowDialog()
        ' Tag takes RetID even when it is not positive; the text changes only for a real choice.
        txtWaehrung.Tag = tmpAuswahlForm.RetID
        If tmpAuswahlForm.RetID > 0 Then
            txtWaehrung.Text = CType(locWaehrungCol2("I" & tmpAuswahlForm.RetID), cKoWaehrung).Waehrung
        End If

    End Sub

    ''' <summary>
    ''' Options are written under the application section. The "Unterdruecke" keys store the boxes'
    ''' Checked values as they are, not negated.
    ''' </summary>
    Private Sub frmDruck_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckUnterdrueckeNullzeilen", chkMitNullzeilen.Checked.ToString)
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckUnterdrueckeElementeinhalt", chkMitElementeinhalt.Checked.ToString)

        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckOhnePositionen", chkOhnePositionen.Checked.ToString)
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckMitMassenberechnung", chkMitMassenberechnung.Checked.ToString)
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckMitLangtext", chkMitLangtext.Checked.ToString)
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckBisKoGrpStufe", nupBisKoGrpStufe.Value.ToString)
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckSumBisKoGrpStufe", nupSumBisKoGrpStufe.Value.ToString)
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckMitBemerkung", chkMitBemerkung.Checked.ToString)
        ' With a project loaded, the levels are also stored per DIN/LB mode, so each mode keeps
        ' its own levels.
        If KoProjektAktuell Is Nothing OrElse KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
        Else
            Dim DINoderLB As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
            ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckBisKoGrpStufe" & DINoderLB, nupBisKoGrpStufe.Value.ToString)
            ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckSumBisKoGrpStufe" & DINoderLB, nupSumBisKoGrpStufe.Value.ToString)
        End If

        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckWaehrungStr", txtWaehrung.Text)
        ' The header name goes to the shared "Allg-Opts" section rather than the application
        ' section.
        ModBpIniNET.Bechwin_Schreiben("Allg-Opts", "Druckkopf", txtDruckKopf.Text)
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckListNamenStr", txtDruckListe.Text)
        ' CLng turns an empty Tag into 0, so no list selection is stored as "0".
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "FRMDruckListNamenID", CLng(txtDruckListe.Tag).ToString)
    End Sub

End Class
