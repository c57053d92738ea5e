' Fills one of the form's tree grids with the cost positions and elements of the loaded BKB data,
' grouped under a header row for each cost group or work area. The parameter chooses the grid, the
' tab to show, and the number field that both sorts the records and decides where a new group
' header begins. Each header row carries a running total of its children's estimated prices, and
' the grand total is left in the grid's Tag. While filling, painting and the AfterRowColChange
' handler are switched off, and both are restored at the end. The grid is then collapsed to its
' headers.
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient

Imports BPNET_MDIEinlesen.AllgUtils
Imports BPNET_MDIEinlesen.Exp
Imports Qualevia.Allgemein.BPNET_MDIEinlesen
Imports BPNET_MDIEinlesen.ModAllgTranNet
Imports BPNET_MDIEinlesen.DBImportErsteller

Partial Public Class frmAnsichtLB_DIN
    Inherits System.Windows.Forms.Form

#Region "frmAnsichtLB_DIN.vb: Basisroutin - Anzeigeroutinen und Status"

#Region "frmAnsichtLB_DIN.vb: Announ Basis (Anzeigeroutinen)"
#Region "frmAnsichtLB_DIN.vb: .Announ Aktuelle Kostengrupppe Leistungsbereich und DIN"
''' <summary>
''' Daten in das Positionen-Grid einfüllen
''' </summary>
Private Sub fillDataIntoFlexPosUndELE(parKostenGrpHeadNameBzwFreieKG As String)
    ' For the free cost group view, the group head is looked up under the project's KGFrei_Name1
    ' instead of the literal "FreieKG"; the original parameter is still used below to pick the
    ' grid and sort field.
    Dim locKostenGrpHeadName As String = parKostenGrpHeadNameBzwFreieKG
    If parKostenGrpHeadNameBzwFreieKG.ToUpper = "FreieKG".ToUpper Then
        locKostenGrpHeadName = _KoProjekt.KGFrei_Name1
    End If

    ' When no group head is found for the name, the method does nothing: no grid is touched and
    ' the progress bar is left alone.
    Dim cKoGrpHead As cKoKostenGrpHead = getKoKostenGrpHead(locKostenGrpHeadName)
    If Not cKoGrpHead Is Nothing Then

        Dim flexPos As C1FlexGrid = Nothing 'Grid von parPosTyp
        Dim qSorted = Nothing
        ' Because this local is Static, the count of FRENR and ELENR records of type POSITION is
        ' computed only on the first call for this form instance; every later call reuses that
        ' number as the progress bar maximum.
        Static locAnzahlkBK As Integer = (From locDetail As cKoBKBNetDetail In _KoBKBNet.KoBKBNetDetailCol.Values
                                          Where (locDetail.Kennung = "FRENR" AndAlso locDetail.FRENRTyp = "POSITION") _
                                          OrElse (locDetail.Kennung = "ELENR" AndAlso locDetail.ELENRTyp = "POSITION")).Count

        ' Each case runs the same filter but sorts by a different number field, then by Nr. The
        ' sort order matters because group headers below are detected by a change in that field
        ' between consecutive records.
        Select Case parKostenGrpHeadNameBzwFreieKG.ToUpper
            Case "LB".ToUpper
                flexPos = C1FlexGridLB
                Me.TabControlAnsichten.SelectedTab = TabPageLB
                qSorted = From locPos As Object In _KoBKBNet.KoBKBNetDetailCol.Values
                          Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") _
                          OrElse (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") _
                          Order By locPos.LBNr, locPos.Nr

            Case "DIN18".ToUpper
                flexPos = C1FlexGridDIN18
                Me.TabControlAnsichten.SelectedTab = TabPageDIN18
                qSorted = From locPos As Object In _KoBKBNet.KoBKBNetDetailCol.Values
                          Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") _
                          OrElse (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") _
                          Order By locPos.DIN18Nr, locPos.Nr

            Case "DIN06".ToUpper
                flexPos = C1FlexGridDIN06
                Me.TabControlAnsichten.SelectedTab = TabPageDIN06
                qSorted = From locPos As Object In _KoBKBNet.KoBKBNetDetailCol.Values
                          Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") _
                          OrElse (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") _
                          Order By locPos.DIN06Nr, locPos.Nr

            Case "DIN93".ToUpper
                flexPos = C1FlexGridDIN93
                Me.TabControlAnsichten.SelectedTab = TabPageDIN93
                qSorted = From locPos As Object In _KoBKBNet.KoBKBNetDetailCol.Values
                          Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") _
                          OrElse (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") _
                          Order By locPos.DIN93Nr, locPos.Nr

            Case "DIN81".ToUpper
                flexPos = C1FlexGridDIN81
                Me.TabControlAnsichten.SelectedTab = TabPageDIN81
                qSorted = From locPos As Object In _KoBKBNet.KoBKBNetDetailCol.Values
                          Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") _
                          OrElse (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") _
                          Order By locPos.DIN81Nr, locPos.Nr

            Case "FreieKG".ToUpper
                flexPos = C1FlexGridFreieKG
                Me.TabControlAnsichten.SelectedTab = TabPageFreieKG
                qSorted = From locPos As Object In _KoBKBNet.KoBKBNetDetailCol.Values
                          Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") _
                          OrElse (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") _
                          Order By locPos.DINFreiNr, locPos.Nr

            Case "AKS".ToUpper
                flexPos = C1FlexGridAKS
                Me.TabControlAnsichten.SelectedTab = TabPageAKS
                qSorted = From locPos As Object In _KoBKBNet.KoBKBNetDetailCol.Values
                          Where (locPos.Kennung = "FRENR" AndAlso locPos.FRENRTyp = "POSITION") _
                          OrElse (locPos.Kennung = "ELENR" AndAlso locPos.ELENRTyp = "POSITION") _
                          Order By locPos.AKSNr, locPos.Nr

        End Select

        ' The bar is shown only when there is at least one position, so an empty set never raises
        ' Maximum to zero while visible.
        Me.PBFortschritt.Value = 0
        If locAnzahlkBK > 0 Then
            Me.PBFortschritt.Visible = True
            Me.PBFortschritt.Maximum = locAnzahlkBK
        End If

        ' Turning Redraw off avoids a repaint for every inserted row, and removing the handler
        ' keeps row selection changes during the fill from triggering
        ' C1FlexGrid_AfterRowColChange; both are undone after the loop.
        flexPos.Redraw = False
        SetStatusBarLabels(Trt("Daten werden aufbereitet"), "", "")
        RemoveHandler flexPos.AfterRowColChange, AddressOf C1FlexGrid_AfterRowColChange
        ' Holds the group number of the previous record, so a change in it marks the first record
        ' of a new group.
        Dim locKostenGruppeToCompare As String = Nothing

        ' wir arbeiten uns von oben nach unten durch alle _KoBKBNet.KoBKBNetDetailCol mit den Positionen  
        Dim locPreisGPFloat As Decimal = 0
        ' Rows already in the grid are not removed here. An existing header with the same UserData
        ' key is reused rather than added a second time.
        For Each cKoBKBDetail As cKoBKBNetDetail In qSorted
            Me.PBFortschritt.Value += 1

            ' Set to True for the first record of each group, so a header row is looked up or
            ' created for it.
            Dim ident As Boolean = False

            ' im ersten Durchlauf ist locKostenGruppeToCompare = Nothing, also kommt eine neue Kostengruppe / Leistungsbereich
            ' bei einem Wechsel der Kostengruppe / des Leistungsbereichs ist ident = True und es kommt der "Header"
            Select Case parKostenGrpHeadNameBzwFreieKG.ToUpper
                Case "LB".ToUpper
                    ' Example for the LB view: sorted LBNr values 012, 012, 013 set ident to True
                    ' on the first and third record only. The compare value is updated every time,
                    ' so it always holds the current record's group.
                    If locKostenGruppeToCompare Is Nothing OrElse locKostenGruppeToCompare <> FeldStr(cKoBKBDetail.LBNr) Then
                        ident = True
                    End If
                    locKostenGruppeToCompare = FeldStr(cKoBKBDetail.LBNr)
                Case "DIN18".ToUpper
                    If locKostenGruppeToCompare Is Nothing OrElse locKostenGruppeToCompare <> FeldStr(cKoBKBDetail.DIN18Nr) Then
                        ident = True
                    End If
                    locKostenGruppeToCompare = FeldStr(cKoBKBDetail.DIN18Nr)
                Case "DIN06".ToUpper
                    If locKostenGruppeToCompare Is Nothing OrElse locKostenGruppeToCompare <> FeldStr(cKoBKBDetail.DIN06Nr) Then
                        ident = True
                    End If
                    locKostenGruppeToCompare = FeldStr(cKoBKBDetail.DIN06Nr)
                Case "DIN93".ToUpper
                    If locKostenGruppeToCompare Is Nothing OrElse locKostenGruppeToCompare <> FeldStr(cKoBKBDetail.DIN93Nr) Then
                        ident = True
                    End If
                    locKostenGruppeToCompare = FeldStr(cKoBKBDetail.DIN93Nr)
                Case "DIN81".ToUpper
                    If locKostenGruppeToCompare Is Nothing OrElse locKostenGruppeToCompare <> FeldStr(cKoBKBDetail.DIN81Nr) Then
                        ident = True
                    End If
                    locKostenGruppeToCompare = FeldStr(cKoBKBDetail.DIN81Nr)
                Case "FreieKG".ToUpper
                    If locKostenGruppeToCompare Is Nothing OrElse locKostenGruppeToCompare <> FeldStr(cKoBKBDetail.DINFreiNr) Then
                        ident = True
                    End If
                    locKostenGruppeToCompare = FeldStr(cKoBKBDetail.DINFreiNr)
                Case "AKS".ToUpper
                    If locKostenGruppeToCompare Is Nothing OrElse locKostenGruppeToCompare <> FeldStr(cKoBKBDetail.AKSNr) Then
                        ident = True
                    End If
                    locKostenGruppeToCompare = FeldStr(cKoBKBDetail.AKSNr)
            End Select

            ' Stays at -1 until a row has been added; both header branches and the detail branch
            ' set it from a real row index.
            Dim locCurrentPosRow As Integer = -1 ' -1 gibt es gar nicht, die index starten bei 0

            If ident Then 'dann der "Header" = Kostengruppe / Leistungsbereich
                ' The group is looked up in the head's detail collection with the prefix "LB" in
                ' front of the number, whatever view is chosen; for example, group 300 is searched
                ' as ID "LB300".
                Dim VorkommensListeFilter = From locNode As Object In cKoGrpHead.KoKostenGrpDetailCol
                                            Where locNode.ID = "LB" & locKostenGruppeToCompare

                ' wenn es diese Kostengruppe nicht gibt, kommt die Position unter den Sammel-Header "KGLB???"
                If VorkommensListeFilter.Count = 0 Then
                    Dim locKGHeadName = "KGLB???"
                    If (From locRow As Row In flexPos.Rows
                        Where TryCast(locRow.UserData, String) = locKGHeadName).Count = 0 Then

                        ' Rows.Add appends at the bottom, so the new row's index is the last one.
                        flexPos.Rows.Add()

                        'nachdem wir die Row ins Grid eingefügt haben können wir die locCurrentPosRow bestimmen
                        locCurrentPosRow = flexPos.Rows.Count - 1
                        flexPos.Item(locCurrentPosRow, "NR") = ""
                        ' The first value is overwritten at once: the LB view gets a
                        ' "Leistungsbereiche" title and every other view gets "Kostengruppen",
                        ' both followed by the project name.
                        flexPos.Item(locCurrentPosRow, "BEZEICHNUNG") = parKostenGrpHeadNameBzwFreieKG.ToUpper
                        If parKostenGrpHeadNameBzwFreieKG.ToUpper = "LB" Then
                            flexPos.Item(locCurrentPosRow, "BEZEICHNUNG") = Trt("Leistungsbereiche") & " " & Trt("Projekt") & ": " & OhnePfad(_KoBKBNet.DBNameOfDetail, True)
                        Else
                            flexPos.Item(locCurrentPosRow, "BEZEICHNUNG") = Trt("Kostengruppen") & " " & Trt("Projekt") & ": " & OhnePfad(_KoBKBNet.DBNameOfDetail, True)
                        End If
                        flexPos.Item(locCurrentPosRow, "POSTYP") = ""
                        flexPos.Item(locCurrentPosRow, "LBNR") = ""
                        flexPos.Item(locCurrentPosRow, "DIN18NR") = ""
                        flexPos.Item(locCurrentPosRow, "DIN06NR") = ""
                        flexPos.Item(locCurrentPosRow, "DIN93NR") = ""
                        flexPos.Item(locCurrentPosRow, "DIN81NR") = ""
                        flexPos.Item(locCurrentPosRow, "FREIENR") = ""
                        flexPos.Item(locCurrentPosRow, "AKSNR") = ""
                        flexPos.Item(locCurrentPosRow, "DIMENSION") = ""
                        flexPos.Item(locCurrentPosRow, "GPSCHAETZ") = ""
                        flexPos.Item(locCurrentPosRow, "MENGE") = ""
                        flexPos.Item(locCurrentPosRow, "EP") = ""

                        ' Making the row a level-0 node turns it into a top-level outline entry
                        ' that positions can be added under. The UserData key is how the detail
                        ' step and the later clean-up find it again.
                        flexPos.Rows(locCurrentPosRow).IsNode = True
                        flexPos.Rows(locCurrentPosRow).Node.Level = 0
                        flexPos.Rows(locCurrentPosRow).UserData = locKGHeadName
                        flexPos.Rows(locCurrentPosRow).Style = flexPos.Styles.Item("KGLB")
                    End If
                Else

                    ' The header key joins "KGLB" and the group number. The row shows the
                    ' description of the first matching group detail and the number columns of the
                    ' first record of that group.
                    Dim locKGHeadName = "KGLB" & locKostenGruppeToCompare

                    If (From locRow As Row In flexPos.Rows
                        Where TryCast(locRow.UserData, String) = locKGHeadName).Count = 0 Then

                        flexPos.Rows.Add()

                        'nachdem wir die Row ins Grid eingefügt haben können wir die locCurrentPosRow bestimmen
                        locCurrentPosRow = flexPos.Rows.Count - 1
                        flexPos.Item(locCurrentPosRow, "NR") = ""
                        flexPos.Item(locCurrentPosRow, "BEZEICHNUNG") = VorkommensListeFilter(0).Bezeichnung.ToString
                        flexPos.Item(locCurrentPosRow, "POSTYP") = ""
                        flexPos.Item(locCurrentPosRow, "LBNR") = cKoBKBDetail.LBNr
                        flexPos.Item(locCurrentPosRow, "DIN18NR") = cKoBKBDetail.DIN18Nr
                        flexPos.Item(locCurrentPosRow, "DIN06NR") = cKoBKBDetail.DIN06Nr
                        flexPos.Item(locCurrentPosRow, "DIN93NR") = cKoBKBDetail.DIN93Nr
                        flexPos.Item(locCurrentPosRow, "DIN81NR") = cKoBKBDetail.DIN81Nr
                        flexPos.Item(locCurrentPosRow, "FREIENR") = cKoBKBDetail.DINFreiNr
                        flexPos.Item(locCurrentPosRow, "AKSNR") = cKoBKBDetail.AKSNr
                        flexPos.Item(locCurrentPosRow, "DIMENSION") = ""
                        flexPos.Item(locCurrentPosRow, "GPSCHAETZ") = ""
                        flexPos.Item(locCurrentPosRow, "MENGE") = ""
                        flexPos.Item(locCurrentPosRow, "EP") = ""

                        flexPos.Rows(locCurrentPosRow).IsNode = True ' in diese Node kommen dann unten die tatsächlichen Positionen
                        flexPos.Rows(locCurrentPosRow).Node.Level = 0 ' So wie "Header"
                        flexPos.Rows(locCurrentPosRow).UserData = locKGHeadName
                        flexPos.Rows(locCurrentPosRow).Style = flexPos.Styles.Item("KGLB")
                    End If
                End If
            End If

            ' Nach dem "Header" kommt hier jetzt das Detail, es wird unter dem "Header" seiner Kostengruppe eingetragen
            Dim locHeadName = "KGLB" & locKostenGruppeToCompare
            Dim query = From locRow As Row In flexPos.Rows
                        Where TryCast(locRow.UserData, String) = locHeadName
            If query.Count = 0 Then
                locHeadName = "KGLB???"
                query = From locRow As Row In flexPos.Rows
                        Where TryCast(locRow.UserData, String) = locHeadName
            End If
            If query.Count > 0 Then

                Dim locRow As Row = query(0)
                ' The header's running total is kept as formatted text in GPSCHAETZ and parsed
                ' back here. A new header holds "", so TryParse fails and the total starts at 0.
                ' Formatting and parsing both use the current culture.
                Dim locRowGP As Decimal = 0
                If locRow.Item("GPSCHAETZ") IsNot Nothing Then
                    Decimal.TryParse(locRow.Item("GPSCHAETZ").ToString, locRowGP)
                End If

                Dim locNode As Node = Nothing
                ' The first child is added with FirstChild and later ones with LastChild, so
                ' children keep the sorted loop order. The row index is read from the new node
                ' because the row is inserted inside the grid, not at its end, and rows below it
                ' shift down.
                If locRow.Node.Children = 0 Then
                    locNode = locRow.Node.AddNode(NodeTypeEnum.FirstChild, Nothing)
                Else
                    locNode = locRow.Node.AddNode(NodeTypeEnum.LastChild, Nothing)
                End If
                locCurrentPosRow = locNode.Row.Index

                flexPos.Item(locCurrentPosRow, "NR") = cKoBKBDetail.Nr
                flexPos.Item(locCurrentPosRow, "BEZEICHNUNG") = cKoBKBDetail.Bezeichnung
                Dim locPosTyp As String = cKoBKBDetail.PosTypRekursiv
                flexPos.Item(locCurrentPosRow, "POSTYP") = locPosTyp
                flexPos.Item(locCurrentPosRow, "LBNR") = cKoBKBDetail.LBNr
                flexPos.Item(locCurrentPosRow, "DIN18NR") = cKoBKBDetail.DIN18Nr
                flexPos.Item(locCurrentPosRow, "DIN06NR") = cKoBKBDetail.DIN06Nr
                flexPos.Item(locCurrentPosRow, "DIN93NR") = cKoBKBDetail.DIN93Nr
                flexPos.Item(locCurrentPosRow, "DIN81NR") = cKoBKBDetail.DIN81Nr
                flexPos.Item(locCurrentPosRow, "FREIENR") = cKoBKBDetail.DINFreiNr
                flexPos.Item(locCurrentPosRow, "AKSNR") = cKoBKBDetail.AKSNr
                flexPos.Item(locCurrentPosRow, "DIMENSION") = cKoBKBDetail.Dimension

                ' For FRENR records the raw GPSchaetz value is what goes into the totals; elements
                ' replace it below.
                Dim locPreisGP As Decimal = cKoBKBDetail.GPSchaetz

                flexPos.Item(locCurrentPosRow, "GPSCHAETZ") = cKoBKBDetail.GPSchaetz
                flexPos.Item(locCurrentPosRow, "MENGE") = cKoBKBDetail.Menge
                flexPos.Item(locCurrentPosRow, "EP") = cKoBKBDetail.EPZuschlag

                ' Elements get their price from their own quantity and unit price, scaled by the
                ' EPFaktor of the parent found by GetParentELENReingebunden, or by 1.0 when there
                ' is none. For example, ELEMenge 2.5, ELEPreis 40 and factor 1.1 give EP 44.00 and
                ' GP 110.00. These values replace the GP, quantity and EP written just above.
                If cKoBKBDetail.Kennung = "ELENR" Then

                    Dim faktorEP As Double = 1.0
                    Dim cKoBKBNetPosition As cKoBKBNetDetail = cKoBKBDetail.GetParentELENReingebunden
                    If Not cKoBKBNetPosition Is Nothing Then
                        faktorEP = cKoBKBNetPosition.EPFaktor
                    End If
                    locPreisGP = CDec(cKoBKBDetail.ELEMenge * cKoBKBDetail.ELEPreis * faktorEP)

                    ' GP and EP are shown with two decimals and the quantity with three.
                    flexPos.Item(locCurrentPosRow, "GPSCHAETZ") = locPreisGP.ToString("#,###,###,##0.00")
                    flexPos.Item(locCurrentPosRow, "MENGE") = cKoBKBDetail.ELEMenge.ToString("#,###,###,##0.000")

                    Dim locEP As Decimal = CDec(cKoBKBDetail.ELEPreis * faktorEP)
                    flexPos.Item(locCurrentPosRow, "EP") = locEP.ToString("#,###,###,##0.00")
                End If

                Dim locPosTypObj As clsPosTyp = Nothing
                ' A position type that is not in the list is styled and summed with the settings
                ' of the "NNN" entry.
                If clsKoPosTypen.Liste.ContainsKey(locPosTyp) Then
                    locPosTypObj = clsKoPosTypen.Liste.Item(locPosTyp)
                Else
                    locPosTypObj = clsKoPosTypen.Liste.Item("NNN")
                End If
                flexPos.Rows(locCurrentPosRow).Style = flexPos.Styles.Item("POS")

                ' Types marked OhneGP get a separate style and are left out of both the grand
                ' total and the header total.
                If locPosTypObj.OhneGP Then
                    flexPos.Rows(locCurrentPosRow).Style = flexPos.Styles.Item("POSOHNEGP")
                Else
                    ' Summe gesamt und Summe der Kostengruppe im "Header"
                    locPreisGPFloat = locPreisGPFloat + locPreisGP
                    locRowGP = locRowGP + locPreisGP
                    ' The header's text total is updated after every position. For example, a
                    ' header showing 1,000.00 becomes 1,250.00 after a position with GP 250.
                    locRow.Item("GPSCHAETZ") = locRowGP.ToString("#,###,###,##0.00")
                End If

                ' Position rows get the prefix "D" plus the record ID. This keeps them apart from
                ' header rows, whose keys start with "KG", in the header lookups and the clean-up
                ' below.
                Dim locKeyForUserData As String = "D" & cKoBKBDetail.ID.ToString
                flexPos.Rows(locCurrentPosRow).UserData = locKeyForUserData
            End If
        Next
        ' The handler is added back only once the fill is done, so it fires just for the user's
        ' own selection changes.
        AddHandler flexPos.AfterRowColChange, AddressOf C1FlexGrid_AfterRowColChange

        ' The bar is set to full before it is hidden, whatever value the loop reached.
        If PBFortschritt.Visible Then
            PBFortschritt.Value = PBFortschritt.Maximum
            PBFortschritt.Visible = False
        End If

        Dim locLastParentTypeForCollapseAll As String = "KGLB"
        ' Only the named group headers are picked here. The catch-all header already has empty
        ' number columns.
        Dim qLB = From locRow As Row In flexPos.Rows
                  Where locRow.UserData IsNot Nothing AndAlso CType(locRow.UserData, String).StartsWith(locLastParentTypeForCollapseAll) AndAlso Not CType(locRow.UserData, String) = "KGLB???"
        If qLB.Count > 0 Then
            For Each locLBRow As Row In qLB
                ' On a header row, a number column is cleared only when it sits to the right of
                ' the tree column. Number columns at or left of the tree column keep their values.
                If CType(flexPos.Cols("LBNR"), C1.Win.C1FlexGrid.Column).Index > flexPos.Tree.Column Then
                    flexPos.Item(locLBRow.Index, "LBNR") = ""
                End If
                If CType(flexPos.Cols("DIN18NR"), C1.Win.C1FlexGrid.Column).Index > flexPos.Tree.Column Then
                    flexPos.Item(locLBRow.Index, "DIN18NR") = ""
                End If
                If CType(flexPos.Cols("DIN06NR"), C1.Win.C1FlexGrid.Column).Index > flexPos.Tree.Column Then
                    flexPos.Item(locLBRow.Index, "DIN06NR") = ""
                End If
                If CType(flexPos.Cols("DIN93NR"), C1.Win.C1FlexGrid.Column).Index > flexPos.Tree.Column Then
                    flexPos.Item(locLBRow.Index, "DIN93NR") = ""
                End If
                If CType(flexPos.Cols("DIN81NR"), C1.Win.C1FlexGrid.Column).Index > flexPos.Tree.Column Then
                    flexPos.Item(locLBRow.Index, "DIN81NR") = ""
                End If
                If CType(flexPos.Cols("FREIENR"), C1.Win.C1FlexGrid.Column).Index > flexPos.Tree.Column Then
                    flexPos.Item(locLBRow.Index, "FREIENR") = ""
                End If
                If CType(flexPos.Cols("AKSNR"), C1.Win.C1FlexGrid.Column).Index > flexPos.Tree.Column Then
                    flexPos.Item(locLBRow.Index, "AKSNR") = ""
                End If
            Next
        End If

        ' Each optional classification column is hidden when its flag is off. This happens in
        ' every view, not only in the view for that classification.
        If Not _NachDIN93 Then
            CType(flexPos.Cols("DIN93NR"), C1.Win.C1FlexGrid.Column).Visible = False
        End If
        If Not _NachDIN81 Then
            CType(flexPos.Cols("DIN81NR"), C1.Win.C1FlexGrid.Column).Visible = False
        End If

        If Not _NachFreieKG Then
            CType(flexPos.Cols("FREIENR"), C1.Win.C1FlexGrid.Column).Visible = False
        End If

        If Not _NachAKS Then
            CType(flexPos.Cols("AKSNR"), C1.Win.C1FlexGrid.Column).Visible = False
        End If

        ' der Sammel-Header für Positionen ohne Kostengruppe kommt nach oben
        Dim locLastParentTypeForCollapse As String = "KGLB???"
        ' The catch-all header is moved to the top among its sibling nodes. It is skipped when it
        ' already sits on the first row after the fixed rows.
        Dim q = From locRow As Row In flexPos.Rows Where locRow.UserData IsNot Nothing AndAlso CType(locRow.UserData, String).StartsWith("KG") AndAlso CType(locRow.UserData, String) = locLastParentTypeForCollapse
        If q.Count > 0 Then

            Dim locParentNodeRow As Row = q(0)
            If Not locParentNodeRow.Index = flexPos.Rows.Fixed Then
                locParentNodeRow.Node.Move(NodeMoveEnum.First)
            End If
        End If
        ' The grid's Tag keeps the grand total as a Decimal. It sums every position and element
        ' whose type is not OhneGP.
        flexPos.Tag = locPreisGPFloat

        ' Columns are sized after all values, including the formatted totals, have been written.
        flexPos.AutoSizeCols()

        ' alles einklappen
        flexPos.Tree.Show(0)
        ' When there is at least one data row, the cursor goes to the first row below the fixed
        ' rows. Turning Redraw back on then repaints the grid once.
        If flexPos.Rows.Count > flexPos.Rows.Fixed Then flexPos.Row = flexPos.Rows.Fixed
        flexPos.Redraw = True

    End If
End Sub

#End Region
#End Region
#End Region

End Class
