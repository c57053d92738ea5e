' Builds one of seven grouped tree views (LB, DIN18, DIN06, DIN93, DIN81, FreieKG, AKS) in a
' C1FlexGrid from the detail positions of _KoBKBNet. fillDataIntoFlex filters the positions and
' sorts them by the chosen view's number. It adds a level-0 header row for each distinct number
' and puts each position under it as a child node. Header rows are tagged in UserData with "KGLB"
' plus the number, or "KGLB???" when the cost group head has no matching detail, and position rows
' with "D" plus the ID; later steps find rows again by these tags. Headers accumulate their
' children's GP, the grid's Tag receives the grand total, and Redraw and the AfterRowColChange
' handler are switched off during the fill.
Imports BPCoreNet

Partial Public Class frmAnsichtLB_DIN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the grid of the view named by the parameter, which must be one of LB, DIN18, DIN06,
    ''' DIN93, DIN81, FreieKG or AKS, compared case-insensitively; any other value selects no grid
    ''' in the Select Case below. Rows are appended to whatever the grid already holds, and a header
    ''' row whose tag already exists is reused rather than added twice.
    ''' </summary>
    Private Sub fillDataIntoFlex(ByVal parKostenGrpHeadNameBzwFreieKG As String)

        Dim varKostenGrpHeadName As String
        Dim varKoKostenGrpHead As cKoKostenGrpHead

        ' Normally the parameter is also the cost group head name; only the FreieKG view takes its
        ' head name from the project setting KGFrei_Name1.
        varKostenGrpHeadName = parKostenGrpHeadNameBzwFreieKG

        varKoKostenGrpHead = Nothing
        If parKostenGrpHeadNameBzwFreieKG.ToUpper = "FreieKG".ToUpper Then
            varKostenGrpHeadName = _KoProjekt.KGFrei_Name1
        End If

        ' The head supplies the descriptions of the group headers through its
        ' KoKostenGrpDetailCol; without it the method leaves before touching the grid.
        varKoKostenGrpHead = getKoKostenGrpHead(varKostenGrpHeadName)

        If varKoKostenGrpHead Is Nothing Then Exit Sub  ' KGHead nicht gefunden

        Dim varFlex1 As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
        Dim varKoVis As Object = Nothing

        ' A Static local is initialised only on the first call for this form instance, so this
        ' count is taken once and reused on later calls. Its filter matches the one in each view
        ' query below, so on that first call it equals the number of loop iterations and serves as
        ' the progress bar maximum.
        Static varAnz As Integer = (From x As cKoBKBNetDetail In _KoBKBNet.KoBKBNetDetailCol.Values
                                        Where (x.Kennung = "FRENR" AndAlso x.FRENRTyp = "POSITION") OrElse
                                            (x.Kennung = "ELENR" AndAlso x.ELENRTyp = "POSITION") OrElse
                                            (Not x.GPSchaetzErrechnet AndAlso
                                            x.GPSchaetz <> 0 AndAlso
                                            Not x.Kennung = "ELENR")).Count

        ' Each branch picks the grid and tab of the view and a query with the same filter: FRENR
        ' and ELENR entries typed POSITION, plus any non-ELENR entry whose GP estimate was entered
        ' rather than computed and is non-zero. Sorting by the view's own number first, then Nr,
        ' puts each group's positions next to each other, which the group-change test in the loop
        ' relies on. The queries are deferred and run when the loop enumerates them.
        Select Case parKostenGrpHeadNameBzwFreieKG.ToUpper
            Case "LB".ToUpper
                varFlex1 = Me.C1FlexGridLB
                TabControlAnsichten.SelectedTab = TabPageLB
                varKoVis = (From locPos In _KoBKBNet.KoBKBNetDetailCol.Values
                                        Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") OrElse
                                            (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") OrElse
                                            (locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0 AndAlso
                                                  Not locPos.Kennung = "ELENR")
                                       Order By locPos.LBNr, locPos.Nr
                                       Select locPos)
            Case "DIN18".ToUpper
                varFlex1 = Me.C1FlexGridDIN18
                TabControlAnsichten.SelectedTab = TabPageDIN18
                varKoVis = (From locPos In _KoBKBNet.KoBKBNetDetailCol.Values
                                        Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") OrElse
                                            (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") OrElse
                                            (locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0 AndAlso
                                                Not locPos.Kennung = "ELENR")
                                       Order By locPos.DIN18Nr, locPos.Nr
                                       Select locPos)
            Case "DIN06".ToUpper
                varFlex1 = Me.C1FlexGridDIN06
                TabControlAnsichten.SelectedTab = TabPageDIN06
                varKoVis = (From locPos In _KoBKBNet.KoBKBNetDetailCol.Values
                                        Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") OrElse
                                            (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") OrElse
                                            (locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0 AndAlso
                                                Not locPos.Kennung = "ELENR")
                                       Order By locPos.DIN06Nr, locPos.Nr
                                       Select locPos)
            Case "DIN93".ToUpper
                varFlex1 = Me.C1FlexGridDIN93
                TabControlAnsichten.SelectedTab = TabPageDIN93
                varKoVis = (From locPos In _KoBKBNet.KoBKBNetDetailCol.Values
                                        Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") OrElse
                                            (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") OrElse
                                            (locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0 AndAlso
                                                Not locPos.Kennung = "ELENR")
                                       Order By locPos.DIN93Nr, locPos.Nr
                                       Select locPos)
            Case "DIN81".ToUpper
                varFlex1 = Me.C1FlexGridDIN81
                TabControlAnsichten.SelectedTab = TabPageDIN81
                varKoVis = (From locPos In _KoBKBNet.KoBKBNetDetailCol.Values
                                        Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") OrElse
                                            (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") OrElse
                                            (locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0 AndAlso
                                                Not locPos.Kennung = "ELENR")
                                       Order By locPos.DIN81Nr, locPos.Nr
                                       Select locPos)
            Case "FreieKG".ToUpper
                varFlex1 = Me.C1FlexGridFreieKG
                TabControlAnsichten.SelectedTab = TabPageFreieKG
                varKoVis = (From locPos In _KoBKBNet.KoBKBNetDetailCol.Values
                                        Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") OrElse
                                            (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") OrElse
                                            (locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0 AndAlso
                                                Not locPos.Kennung = "ELENR")
                                       Order By locPos.DINFreiNr, locPos.Nr
                                       Select locPos)
            Case "AKS".ToUpper
                varFlex1 = Me.C1FlexGridAKS
                TabControlAnsichten.SelectedTab = TabPageAKS
                varKoVis = (From locPos In _KoBKBNet.KoBKBNetDetailCol.Values
                                        Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") OrElse
                                            (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") OrElse
                                            (locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0 AndAlso
                                                Not locPos.Kennung = "ELENR")
                                       Order By locPos.AKSNr, locPos.Nr
                                       Select locPos)
        End Select

        ' With nothing to count the bar stays hidden; the loop raises Value by one for each
        ' position.
        PBFortschritt.Value = 0
        If varAnz > 0 Then
            PBFortschritt.Visible = True
            PBFortschritt.Maximum = varAnz
        End If
        ' Redraw stays off until the end so the many row and cell changes are painted once.
        varFlex1.Redraw = False

        Me.SetStatusBarLabels(Trt("Daten werden aufbereitet"), "", "")

        ' Detached while rows are added, so that adding nodes does not raise AfterRowColChange for
        ' half-built rows; it is attached again after the loop.
        RemoveHandler varFlex1.AfterRowColChange, New C1.Win.C1FlexGrid.RangeEventHandler(AddressOf Me.C1FlexGrid_AfterRowColChange)

        ' varLastKey holds the formatted group number of the previous position; varTotalZE sums
        ' the GP of all counted positions across all groups.
        Dim varLastKey As String = Nothing
        Dim varTotalZE As Decimal = 0

        For Each varX As cKoBKBNetDetail In varKoVis
            Dim varBaseRowIndex As Integer
            Dim varNewGroup As Boolean
            With varX
                PBFortschritt.Value += 1
                varNewGroup = False

                ' Because the query is sorted by this view's number, a key that differs from the
                ' previous one starts a new group. Example: keys 300, 300, 330 start a group at
                ' the first and third positions only. varLastKey is updated on every position, so
                ' the header lookup below always uses the current key.
                Select Case parKostenGrpHeadNameBzwFreieKG.ToUpper
                    Case "LB".ToUpper
                        If varLastKey Is Nothing OrElse Not varLastKey = FeldStr(varX.LBNr) Then
                            varNewGroup = True
                        End If
                        varLastKey = FeldStr(varX.LBNr)
                    Case "DIN18".ToUpper
                        If varLastKey Is Nothing OrElse Not varLastKey = FeldStr(varX.DIN18Nr) Then
                            varNewGroup = True
                        End If
                        varLastKey = FeldStr(varX.DIN18Nr)
                    Case "DIN06".ToUpper
                        If varLastKey Is Nothing OrElse Not varLastKey = FeldStr(varX.DIN06Nr) Then
                            varNewGroup = True
                        End If
                        varLastKey = FeldStr(varX.DIN06Nr)
                    Case "DIN93".ToUpper
                        If varLastKey Is Nothing OrElse Not varLastKey = FeldStr(varX.DIN93Nr) Then
                            varNewGroup = True
                        End If
                        varLastKey = FeldStr(varX.DIN93Nr)
                    Case "DIN81".ToUpper
                        If varLastKey Is Nothing OrElse Not varLastKey = FeldStr(varX.DIN81Nr) Then
                            varNewGroup = True
                        End If
                        varLastKey = FeldStr(varX.DIN81Nr)
                    Case "FreieKG".ToUpper
                        If varLastKey Is Nothing OrElse Not varLastKey = FeldStr(varX.DINFreiNr) Then
                            varNewGroup = True
                        End If
                        varLastKey = FeldStr(varX.DINFreiNr)
                    Case "AKS".ToUpper
                        If varLastKey Is Nothing OrElse Not varLastKey = FeldStr(varX.AKSNr) Then
                            varNewGroup = True
                        End If
                        varLastKey = FeldStr(varX.AKSNr)
                End Select


                ' -1 marks that no row has been created yet for this position.
                varBaseRowIndex = -1
                If varNewGroup Then
                    ' The group's cost group detail is the one whose number is the formatted key.
                    Dim varKoKostenGrpDets = From x As Object In varKoKostenGrpHead.KoKostenGrpDetailCol
                                                    Where x.DINNummer = varLastKey

                    ' No detail of the head carries this number, so the group goes under a single
                    ' catch-all header tagged "KGLB???"; the existence check creates that header
                    ' only once, however many unmatched groups occur.
                    If varKoKostenGrpDets.Count = 0 Then
                        Dim varKennung As String = "KGLB???"

                        If (From locRow As C1.Win.C1FlexGrid.Row In varFlex1.Rows
                                        Where locRow.UserData = varKennung).Count = 0 Then
                            varFlex1.Rows.Add()

                            varBaseRowIndex = varFlex1.Rows.Count - 1

                            varFlex1.Item(varBaseRowIndex, "NR") = ""
                            varFlex1.Item(varBaseRowIndex, "BEZEICHNUNG") = parKostenGrpHeadNameBzwFreieKG.ToUpper
                            ' The caption names the project database file without its path; only
                            ' the LB view calls it Leistungsbereiche, all others Kostengruppen.
                            If parKostenGrpHeadNameBzwFreieKG.ToUpper = "LB" Then
                                varFlex1.Item(varBaseRowIndex, "BEZEICHNUNG") = Trt("Leistungsbereiche") & " " & Trt("Projekt") & ": " & OhnePfad(_KoBKBNet.DBNameOfDetail, True)
                            Else
                                varFlex1.Item(varBaseRowIndex, "BEZEICHNUNG") = Trt("Kostengruppen") & " " & Trt("Projekt") & ": " & OhnePfad(_KoBKBNet.DBNameOfDetail, True)
                            End If
                            varFlex1.Item(varBaseRowIndex, "POSTYP") = ""
                            varFlex1.Item(varBaseRowIndex, "LBNR") = ""
                            varFlex1.Item(varBaseRowIndex, "DIN18NR") = ""
                            varFlex1.Item(varBaseRowIndex, "DIN06NR") = ""
                            varFlex1.Item(varBaseRowIndex, "DIN93NR") = ""
                            varFlex1.Item(varBaseRowIndex, "DIN81NR") = ""
                            varFlex1.Item(varBaseRowIndex, "FREIENR") = ""
                            varFlex1.Item(varBaseRowIndex, "AKSNR") = ""
                            varFlex1.Item(varBaseRowIndex, "DIMENSION") = ""
                            varFlex1.Item(varBaseRowIndex, "GPSCHAETZ") = ""
                            varFlex1.Item(varBaseRowIndex, "MENGE") = ""
                            varFlex1.Item(varBaseRowIndex, "EP") = ""
                            ' Making the row a level-0 node lets positions be added as its
                            ' children and lets Tree.Show(0) collapse the view to headers.
                            varFlex1.Rows(varBaseRowIndex).IsNode = True
                            varFlex1.Rows(varBaseRowIndex).Node.Level = 0

                            varFlex1.Rows(varBaseRowIndex).UserData = varKennung
                            varFlex1.Rows(varBaseRowIndex).Style = varFlex1.Styles("KGLB")
                        End If
                    Else
                        ' Matched groups get a header tagged "KGLB" plus the key, e.g. "KGLB330",
                        ' captioned with the first matching detail's description; the check avoids
                        ' a second header with the same tag.
                        Dim varKennung As String = "KGLB" & varLastKey

                        If (From locRow As C1.Win.C1FlexGrid.Row In varFlex1.Rows
                                        Where locRow.UserData = varKennung).Count = 0 Then
                            varFlex1.Rows.Add()
                            varBaseRowIndex = varFlex1.Rows.Count - 1

                            varFlex1.Item(varBaseRowIndex, "NR") = ""
                            varFlex1.Item(varBaseRowIndex, "BEZEICHNUNG") = varKoKostenGrpDets(0).Bezeichnung.ToString
                            varFlex1.Item(varBaseRowIndex, "POSTYP") = ""
                            ' The number columns are copied from the first position of the group;
                            ' those right of the tree column are blanked again after the loop.
                            varFlex1.Item(varBaseRowIndex, "LBNR") = varX.LBNr
                            varFlex1.Item(varBaseRowIndex, "DIN18NR") = varX.DIN18Nr
                            varFlex1.Item(varBaseRowIndex, "DIN06NR") = varX.DIN06Nr
                            varFlex1.Item(varBaseRowIndex, "DIN93NR") = varX.DIN93Nr
                            varFlex1.Item(varBaseRowIndex, "DIN81NR") = varX.DIN81Nr
                            varFlex1.Item(varBaseRowIndex, "FREIENR") = varX.DINFreiNr
                            varFlex1.Item(varBaseRowIndex, "AKSNR") = varX.AKSNr
                            varFlex1.Item(varBaseRowIndex, "DIMENSION") = ""
                            varFlex1.Item(varBaseRowIndex, "GPSCHAETZ") = ""
                            varFlex1.Item(varBaseRowIndex, "MENGE") = ""
                            varFlex1.Item(varBaseRowIndex, "EP") = ""
                            varFlex1.Rows(varBaseRowIndex).IsNode = True
                            varFlex1.Rows(varBaseRowIndex).Node.Level = 0

                            varFlex1.Rows(varBaseRowIndex).UserData = varKennung
                            varFlex1.Rows(varBaseRowIndex).Style = varFlex1.Styles("KGLB")
                        End If
                    End If
                End If

                ' The parent header is looked up by tag for every position, not only on a new
                ' group. A group without matching detail has no "KGLB" plus key row, so the lookup
                ' falls back to the catch-all. Example: key 999 without detail looks for
                ' "KGLB999", finds none and uses "KGLB???".
                Dim varKoKostenGrpHead_KGNr As String = "KGLB" & varLastKey
                Dim varLBRows = From locRow As C1.Win.C1FlexGrid.Row In varFlex1.Rows
                                           Where locRow.UserData = varKoKostenGrpHead_KGNr

                If varLBRows.Count = 0 Then
                    varKoKostenGrpHead_KGNr = "KGLB???"
                    varLBRows = From locRow As C1.Win.C1FlexGrid.Row In varFlex1.Rows
                                           Where locRow.UserData = varKoKostenGrpHead_KGNr
                End If

                ' If neither header exists the position is skipped, though the progress bar was
                ' already advanced.
                If varLBRows.Count > 0 Then
                    Dim varLBRow As C1.Win.C1FlexGrid.Row = varLBRows(0)
                    ' The header's running GP total is kept only as formatted text in its
                    ' GPSCHAETZ cell and read back here; an empty cell fails to parse and leaves
                    ' 0. Decimal.TryParse with the current culture accepts the group separators
                    ' written by the same format.
                    Dim varCurrGP As Decimal = 0

                    If Not varLBRow.Item("GPSCHAETZ") Is Nothing Then
                        Decimal.TryParse(varLBRow.Item("GPSCHAETZ").ToString, varCurrGP)
                    End If

                    Dim varPosRow As C1.Win.C1FlexGrid.Node = Nothing

                    ' Adding as last child keeps positions in query order below their header.
                    If varLBRow.Node.Children = 0 Then
                        varPosRow = varLBRow.Node.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.FirstChild, Nothing)
                    Else
                        varPosRow = varLBRow.Node.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, Nothing)
                    End If

                    ' The new node's row index is where all cells of this position are written.
                    varBaseRowIndex = varPosRow.Row.Index
                    varFlex1.Item(varBaseRowIndex, "NR") = .Nr
                    varFlex1.Item(varBaseRowIndex, "BEZEICHNUNG") = .Bezeichnung
                    Dim varPosTypStr As String = .PosTypRekursiv
                    varFlex1.Item(varBaseRowIndex, "POSTYP") = varPosTypStr
                    varFlex1.Item(varBaseRowIndex, "LBNR") = .LBNr
                    varFlex1.Item(varBaseRowIndex, "DIN18NR") = .DIN18Nr
                    varFlex1.Item(varBaseRowIndex, "DIN06NR") = .DIN06Nr
                    varFlex1.Item(varBaseRowIndex, "DIN93NR") = .DIN93Nr
                    varFlex1.Item(varBaseRowIndex, "DIN81NR") = .DIN81Nr
                    varFlex1.Item(varBaseRowIndex, "FREIENR") = .DINFreiNr
                    varFlex1.Item(varBaseRowIndex, "AKSNR") = .AKSNr
                    varFlex1.Item(varBaseRowIndex, "DIMENSION") = .Dimension
                    Dim varGPSchaetz As Decimal = .GPSchaetz
                    varFlex1.Item(varBaseRowIndex, "GPSCHAETZ") = .GPSchaetz.ToString("#,###,###,##0.00")
                    varFlex1.Item(varBaseRowIndex, "MENGE") = .Menge.ToString("#,###,###,##0.000")
                    varFlex1.Item(varBaseRowIndex, "EP") = .EPZuschlag.ToString("#,###,###,##0.00")

                    ' ELENR entries show element quantity and price instead of the generic values,
                    ' scaled by the EPFaktor of the parent element when one is found, else by 1.
                    ' Example: ELEMenge 2.5, ELEPreis 40, factor 1.1 give EP 44.00 and GP 110.00;
                    ' this computed GP also replaces the value summed below.
                    If .Kennung = "ELENR" Then
                        Dim varFaktor As Double = 1

                        Dim locKoBKBNetElePos As cKoBKBNetDetail = .GetParentELENReingebunden
                        If Not locKoBKBNetElePos Is Nothing Then
                            ' hier muss auch der HG-Index mit einge-rechnet werden für die Massenumrechung
                            varFaktor = locKoBKBNetElePos.EPFaktor
                        End If

                        Dim varEPMenge As Decimal = .ELEMenge * .ELEPreis * varFaktor

                        varGPSchaetz = varEPMenge
                        varFlex1.Item(varBaseRowIndex, "GPSCHAETZ") = varEPMenge.ToString("#,###,###,##0.00")
                        varFlex1.Item(varBaseRowIndex, "MENGE") = .ELEMenge.ToString("#,###,###,##0.000")

                        Dim varEPPar As Decimal = (.ELEPreis * varFaktor)
                        varFlex1.Item(varBaseRowIndex, "EP") = varEPPar.ToString("#,###,###,##0.00")
                    End If

                    ' DINNR entries and non-position FRENR entries only pass the query through an
                    ' entered non-zero GP estimate, and are marked as planning values. Their own
                    ' Nr goes into the number column of the view chosen by the parent's
                    ' NachLBoderDIN; the AKS case writes AKSNr instead of Nr, and any unlisted
                    ' value writes FREIENR.
                    If .Kennung = "DINNR" Or (.Kennung = "FRENR" AndAlso Not .FRENRTyp = "POSITION") Then
                        varFlex1.Item(varBaseRowIndex, "NR") = varFlex1.Item(varBaseRowIndex, "NR") & " " & Trt("<PLANUNG>")

                        Select Case .KoBKBNetParent.NachLBoderDIN
                            Case "LB"
                                varFlex1.Item(varBaseRowIndex, "LBNR") = .Nr
                            Case "DIN18"
                                varFlex1.Item(varBaseRowIndex, "DIN18NR") = .Nr
                            Case "DIN06"
                                varFlex1.Item(varBaseRowIndex, "DIN06NR") = .Nr
                            Case "DIN93"
                                varFlex1.Item(varBaseRowIndex, "DIN93NR") = .Nr
                            Case "DIN81"
                                varFlex1.Item(varBaseRowIndex, "DIN81NR") = .Nr
                            Case "AKS"
                                varFlex1.Item(varBaseRowIndex, "AKSNR") = .AKSNr
                            Case Else
                                varFlex1.Item(varBaseRowIndex, "FREIENR") = .Nr
                        End Select

                    End If
                    ' A position type missing from clsKoPosTypen.Liste falls back to the "NNN"
                    ' entry.
                    Dim varPosTyp As clsPosTyp = Nothing
                    If Not clsKoPosTypen.Liste.ContainsKey(varPosTypStr) Then
                        varPosTyp = clsKoPosTypen.Liste("NNN")
                    Else
                        varPosTyp = clsKoPosTypen.Liste(varPosTypStr)
                    End If

                    ' Types flagged OhneGP get their own style and add nothing to the header total
                    ' or to varTotalZE. Otherwise the header cell is rewritten after every
                    ' position, so it always shows the sum so far, e.g. 1,234.50 plus 100 becomes
                    ' 1,334.50.
                    varFlex1.Rows(varBaseRowIndex).Style = varFlex1.Styles("POS")
                    If varPosTyp.OhneGP Then
                        varFlex1.Rows(varBaseRowIndex).Style = varFlex1.Styles("POSOHNEGP")
                    Else
                        varTotalZE += varGPSchaetz
                        varCurrGP += varGPSchaetz
                        varLBRow.Item("GPSCHAETZ") = varCurrGP.ToString("#,###,###,##0.00")
                    End If

                    ' The "D" prefix keeps position tags apart from the "KGLB" header tags
                    ' searched for elsewhere in this method.
                    Dim varUserData As String = "D" & .ID.ToString
                    varFlex1.Rows(varBaseRowIndex).UserData = varUserData
                End If
            End With
        Next

        ' Attached again once all rows exist; the bar is then filled and hidden.
        AddHandler varFlex1.AfterRowColChange, New C1.Win.C1FlexGrid.RangeEventHandler(AddressOf Me.C1FlexGrid_AfterRowColChange)
        If PBFortschritt.Visible Then
            PBFortschritt.Value = PBFortschritt.Maximum
            PBFortschritt.Visible = False
        End If

        Dim varLBKGRows As IEnumerable(Of C1.Win.C1FlexGrid.Row)

        Dim varKorappel As String = "KGLB"

        ' This is a prefix match. Rows whose UserData starts with "KGLB" are cleared here.
        varLBKGRows = From locRow As C1.Win.C1FlexGrid.Row In varFlex1.Rows
                                           Where locRow.UserData IsNot Nothing AndAlso locRow.UserData.ToString.StartsWith(varKorappel, StringComparison.Ordinal)

        ' For every header row, the number columns right of the tree column are blanked, so only
        ' the tree column and those left of it keep the group number copied earlier; the catch-all
        ' header's columns are already empty.
        If varLBKGRows.Count > 0 Then
            Dim locRow As C1.Win.C1FlexGrid.Row

            For Each locRow In varLBKGRows
                If varFlex1.Cols("LBNR").Index > varFlex1.Tree.Column Then
                    varFlex1.Item(locRow.Index, "LBNR") = ""
                End If
                If varFlex1.Cols("DIN18NR").Index > varFlex1.Tree.Column Then
                    varFlex1.Item(locRow.Index, "DIN18NR") = ""
                End If
                If varFlex1.Cols("DIN06NR").Index > varFlex1.Tree.Column Then
                    varFlex1.Item(locRow.Index, "DIN06NR") = ""
                End If
                If varFlex1.Cols("DIN93NR").Index > varFlex1.Tree.Column Then
                    varFlex1.Item(locRow.Index, "DIN93NR") = ""
                End If
                If varFlex1.Cols("DIN81NR").Index > varFlex1.Tree.Column Then
                    varFlex1.Item(locRow.Index, "DIN81NR") = ""
                End If
                If varFlex1.Cols("FREIENR").Index > varFlex1.Tree.Column Then
                    varFlex1.Item(locRow.Index, "FREIENR") = ""
                End If
                If varFlex1.Cols("AKSNR").Index > varFlex1.Tree.Column Then
                    varFlex1.Item(locRow.Index, "AKSNR") = ""
                End If
            Next

        End If

        ' The LB, DIN18 and DIN06 columns stay as they are; the other four number columns are
        ' hidden unless the project uses that classification.
        If Not _NachDIN93 Then
            varFlex1.Cols("DIN93NR").Visible = False
        End If
        If Not _NachDIN81 Then
            varFlex1.Cols("DIN81NR").Visible = False
        End If
        If Not _NachFreieKG Then
            varFlex1.Cols("FREIENR").Visible = False
        End If
        If Not _NachAKS Then
            varFlex1.Cols("AKSNR").Visible = False
        End If

        ' The catch-all header is moved first among its sibling nodes unless it already sits on
        ' the first non-fixed row, so unmatched positions are listed before all named groups.
        Dim varDummyprefix As String = "KGLB???"

        Dim varDummyRows As IEnumerable(Of C1.Win.C1FlexGrid.Row)

        varDummyRows = From locRow As C1.Win.C1FlexGrid.Row In varFlex1.Rows
                                   Where locRow.UserData = varDummyprefix

        If varDummyRows.Count > 0 Then
            Dim varLBKGRow As C1.Win.C1FlexGrid.Row = varDummyRows(0)
            If Not varLBKGRow.Index = varFlex1.Rows.Fixed Then
                varLBKGRow.Node.Move(C1.Win.C1FlexGrid.NodeMoveEnum.First)
            End If
        End If

        ' The total includes the ELENR values computed above and excludes OhneGP types, across all
        ' groups of this view.
        varFlex1.Tag = varTotalZE

        varFlex1.AutoSizeCols()
        ' Tree.Show(0) collapses the tree to level 0, so at first only header rows are shown.
        varFlex1.Tree.Show(0)

        ' The cursor moves to the first non-fixed row only when the grid holds data rows.
        If varFlex1.Rows.Count > varFlex1.Rows.Fixed Then
            varFlex1.Row = varFlex1.Rows.Fixed
        End If

        ' After collapsing, the catch-all header is expanded again when it sits at row index 1, so
        ' its unmatched positions are visible at once.
        If varFlex1.Rows.Count > 1 Then
            If varFlex1.Rows(1).UserData = "KGLB???" Then
                varFlex1.Rows(1).Node.Collapsed = False
            End If
        End If

        ' Turning Redraw back on paints all changes of this fill in one pass.
        varFlex1.Redraw = True
    End Sub

End Class
