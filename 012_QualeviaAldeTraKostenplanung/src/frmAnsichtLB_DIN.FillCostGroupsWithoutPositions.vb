' Builds, in one of seven cost-structure grids (LB, DIN18, DIN06, DIN93, DIN81, free cost groups,
' AKS), a section of cost-group header rows whose estimated totals come from details that are
' neither recursive FRENR positions nor ELENR elements. The method picks the grid and tab from its
' argument, then filters the form's detail collection and sorts it by the matching numbering
' scheme. It walks the sorted details, creating one level-0 "KGONLY" header row for each new group
' key and adding each detail's GPSchaetz into that header's GPSCHAETZ cell. Details without a
' matching header feed a shared "KGONLY???" row, which is finally hung under a separator row. The
' amount added in each call is accumulated in the grid's Tag.
Imports BP.KoStruktBase
Imports BP.SharedGlobalDefinitions
Imports C1.Framework
Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting.Services


Partial Public Class frmAnsichtLB_DIN
    Inherits Form

    ''' <summary>
    ''' The argument selects three things: the cost group head to look up, and, through the Select
    ''' Case blocks below, the grid, tab and sort key. Comparisons against the seven view names
    ''' ignore case.
    ''' </summary>
    Private Sub fillDataIntoFlexKGsOhnePosOderELE(ByVal parKostenGrpHeadNameBzwFreieKG As String)
        Const strPosKennung As String = "FRENR"
        Const strPosTypRekursiv As String = "POSITION"
        Dim strKostenGrpHeadname As String = parKostenGrpHeadNameBzwFreieKG
        Dim objKostenGrp As cKoKostenGrpHead = Nothing
        Dim objC1Flex As C1FlexGrid = Nothing

        ' FreieKG is only an alias for the lookup: the head is fetched under the project's
        ' KGFrei_Name1. The Select Case blocks below still use the original argument, so they
        ' branch to the FreieKG grid.
        If parKostenGrpHeadNameBzwFreieKG.ToUpper = "FreieKG".ToUpper Then
            strKostenGrpHeadname = _KoProjekt.KGFrei_Name1
        End If
        ' If no head of that name is found, the method does nothing at all: it adds no rows,
        ' leaves the progress bar alone and does not change the Tag.
        objKostenGrp = getKoKostenGrpHead(strKostenGrpHeadname)

        If Not objKostenGrp Is Nothing Then
            'hier nur Tabellenblätter betrachten, die Kostengruppen enthalten
            Dim objSelect As Object = Nothing
            '--------------------------------------------------------------
            'Order By fehlte vor: 6.4.2011...
            '--------------------------------------------------------------
            Static intMaxCount As Integer = _KoBKBNet.KoBKBNetDetailCol.Values.Cast(Of cKoBKBNetDetail)().
                                            Where(Function(x) Not (x.Kennung = strPosKennung AndAlso x.FRENRTyp = strPosTypRekursiv) _
                                            AndAlso Not (x.Kennung = "ELENR") _
                                            AndAlso Not (x.GPSchaetzErrechnet) _
                                            AndAlso x.GPSchaetz <> 0).Count
            ' Each branch pairs a grid with its tab, brings that tab to the front and builds the
            ' same filter, sorted first by the view's own number and then by Nr. That order makes
            ' the details of one group arrive consecutively, and the loop below relies on it to
            ' detect group changes. The lambdas work on Object, so property access is late-bound.
            Select Case parKostenGrpHeadNameBzwFreieKG.ToUpper
                Case "LB".ToUpper
                    objC1Flex = Me.C1FlexGridLB
                    TabControlAnsichten.SelectedTab = TabPageLB
                    ' The filter keeps a detail unless it is a FRENR of type POSITION or an ELENR,
                    ' and only if its GPSchaetz is entered rather than computed and is nonzero.
                    ' AndAlso binds tighter than OrElse, so the Not covers both exclusions,
                    ' matching the condition counted in intMaxCount.
                    objSelect = _KoBKBNet.KoBKBNetDetailCol.Values.Cast(Of Object)().Where(Function(locPos) Not (locPos.Kennung = strPosKennung AndAlso locPos.FRENRTyp = strPosTypRekursiv OrElse locPos.Kennung = "ELENR") AndAlso locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0).OrderBy(Function(locPos) locPos.LBNr).ThenBy(Function(locPos) locPos.Nr)
                Case "DIN18".ToUpper
                    objC1Flex = Me.C1FlexGridDIN18
                    TabControlAnsichten.SelectedTab = TabPageDIN18
                    objSelect = _KoBKBNet.KoBKBNetDetailCol.Values.Cast(Of Object)().Where(Function(locPos) Not (locPos.Kennung = strPosKennung AndAlso locPos.FRENRTyp = strPosTypRekursiv OrElse locPos.Kennung = "ELENR") AndAlso locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0).OrderBy(Function(locPos) locPos.DIN18Nr).ThenBy(Function(locPos) locPos.Nr)
                Case "DIN06".ToUpper
                    objC1Flex = Me.C1FlexGridDIN06
                    TabControlAnsichten.SelectedTab = TabPageDIN06
                    objSelect = _KoBKBNet.KoBKBNetDetailCol.Values.Cast(Of Object)().Where(Function(locPos) Not (locPos.Kennung = strPosKennung AndAlso locPos.FRENRTyp = strPosTypRekursiv OrElse locPos.Kennung = "ELENR") AndAlso locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0).OrderBy(Function(locPos) locPos.DIN06Nr).ThenBy(Function(locPos) locPos.Nr)
                Case "DIN93".ToUpper
                    objC1Flex = Me.C1FlexGridDIN93
                    TabControlAnsichten.SelectedTab = TabPageDIN93
                    objSelect = _KoBKBNet.KoBKBNetDetailCol.Values.Cast(Of Object)().Where(Function(locPos) Not (locPos.Kennung = strPosKennung AndAlso locPos.FRENRTyp = strPosTypRekursiv OrElse locPos.Kennung = "ELENR") AndAlso locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0).OrderBy(Function(locPos) locPos.DIN93Nr).ThenBy(Function(locPos) locPos.Nr)
                Case "DIN81".ToUpper
                    objC1Flex = Me.C1FlexGridDIN81
                    TabControlAnsichten.SelectedTab = TabPageDIN81
                    objSelect = _KoBKBNet.KoBKBNetDetailCol.Values.Cast(Of Object)().Where(Function(locPos) Not (locPos.Kennung = strPosKennung AndAlso locPos.FRENRTyp = strPosTypRekursiv OrElse locPos.Kennung = "ELENR") AndAlso locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0).OrderBy(Function(locPos) locPos.DIN81Nr).ThenBy(Function(locPos) locPos.Nr)
                Case "FreieKG".ToUpper
                    objC1Flex = Me.C1FlexGridFreieKG
                    TabControlAnsichten.SelectedTab = TabPageFreieKG
                    objSelect = _KoBKBNet.KoBKBNetDetailCol.Values.Cast(Of Object)().Where(Function(locPos) Not (locPos.Kennung = strPosKennung AndAlso locPos.FRENRTyp = strPosTypRekursiv OrElse locPos.Kennung = "ELENR") AndAlso locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0).OrderBy(Function(locPos) locPos.DINFreiNr).ThenBy(Function(locPos) locPos.Nr)
                Case "AKS".ToUpper
                    objC1Flex = Me.C1FlexGridAKS
                    TabControlAnsichten.SelectedTab = TabPageAKS
                    objSelect = _KoBKBNet.KoBKBNetDetailCol.Values.Cast(Of Object)().Where(Function(locPos) Not (locPos.Kennung = strPosKennung AndAlso locPos.FRENRTyp = strPosTypRekursiv OrElse locPos.Kennung = "ELENR") AndAlso locPos.GPSchaetzErrechnet = False AndAlso locPos.GPSchaetz <> 0).OrderBy(Function(locPos) locPos.AKSNr).ThenBy(Function(locPos) locPos.Nr)
            End Select
            ' Holds the separator row. It stays Nothing when intMaxCount is 0, and in that case
            ' the "KGONLY???" row is not moved at the end.
            Dim objNewRow As Row = Nothing
            ' Sum of the GPSchaetz amounts actually added to header rows in this call; it is added
            ' to the grid's Tag after the loop.
            Dim decHeadGPSchaetz As Decimal = 0
            PBFortschritt.Value = 0
            ' intMaxCount is a Static local, so it is counted on the first call on this form
            ' instance. That value is reused on later calls, whichever grid they fill, both as the
            ' progress maximum and as the test for adding the separator.
            If intMaxCount > 0 Then
                PBFortschritt.Visible = True
                PBFortschritt.Maximum = intMaxCount
                'Zunächst für alle KGs (cKoBKBNetDetail) deren Zuordnung zur cKoKostenGrpHead checken, z.B. ELE zu KG-LB etc...
                '---------------------------------------------------------------------------------------------------------------
                objNewRow = objC1Flex.Rows.Add()
                ' Rows.Add appends at the end, so the new row's index is Count - 1.
                Dim intIndex As Integer = objC1Flex.Rows.Count - 1 'new Added Row
                objC1Flex(intIndex, "NR") = "---"
                objC1Flex(intIndex, "BEZEICHNUNG") = "--- Hierarchien ohne Positionen ---"
                objC1Flex(intIndex, "POSTYP") = "---"
                objC1Flex(intIndex, "LBNR") = "---"
                objC1Flex(intIndex, "DIN18NR") = "---"
                objC1Flex(intIndex, "DIN06NR") = "---"
                objC1Flex(intIndex, "DIN93NR") = "---"
                objC1Flex(intIndex, "DIN81NR") = "---"
                objC1Flex(intIndex, "FREIENR") = "---"
                objC1Flex(intIndex, "AKSNR") = "---"
                objC1Flex(intIndex, "DIMENSION") = "---"
                ' The separator is a level-0 node tagged SEPARATOR. That tag does not contain
                ' KGONLY, so the NR-to-tree-column copy after the loop leaves its "---" in NR.
                objC1Flex.Rows(intIndex).IsNode = True
                objC1Flex.Rows(intIndex).Node.Level = 0
                objC1Flex.Rows(intIndex).UserData = "SEPARATOR"
                objC1Flex.Rows(intIndex).Style = objC1Flex.Styles!SEPARATOR
            End If

            ' Redraw stays off during the bulk row insertions and is switched back on only at the
            ' end of the method.
            objC1Flex.Redraw = False
            SetStatusBarLabels(Trt("Daten werden aufbereitet"), "", "")

            ' The handler is detached so that rows added and filled during the loop do not trigger
            ' it; it is attached again right after the loop.
            RemoveHandler objC1Flex.AfterRowColChange, AddressOf C1FlexGrid_AfterRowColChange
            ' Key of the current group: the previous detail's grouping number, or its Nr when its
            ' parent is settled directly on this view. Each new detail is compared against it to
            ' decide whether a header row may be needed.
            Dim strKostenGrpHead_Kennung_MErk As String = Nothing
            For Each objKoBKBNetDetail As cKoBKBNetDetail In objSelect
                ' True when this detail opens a new group, that is, when it is the first detail or
                ' its grouping number differs from the stored key. Example in the LB view with
                ' LBNr 01, 01, 02: the flags are True, False, True, giving header rows KGONLY01
                ' and KGONLY02.
                Dim GpSchaetzAdd As Boolean = False
                PBFortschritt.Value += 1
                Select Case parKostenGrpHeadNameBzwFreieKG.ToUpper
                    Case "LB".ToUpper
                        If strKostenGrpHead_Kennung_MErk Is Nothing OrElse strKostenGrpHead_Kennung_MErk <> FeldStr(objKoBKBNetDetail.LBNr) Then
                            GpSchaetzAdd = True
                        End If
                        strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.LBNr)
                        'Positionsnummer mit einbauen, wenn stichtagsMengen übernommen werden:
                        'Direktverrechnung auf DIN-Gruppe
                        If objKoBKBNetDetail.KoBKBNetParent.NachLBoderDIN.ToUpper = parKostenGrpHeadNameBzwFreieKG.ToUpper Then
                            ' When the parent's NachLBoderDIN names the current view, the key
                            ' becomes the detail's own Nr instead of its group number. The next
                            ' detail's flag is still computed against its group number, so a
                            ' detail after such a one is usually treated as opening a new group.
                            strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.Nr)
                        End If
                    Case "DIN18".ToUpper
                        If strKostenGrpHead_Kennung_MErk Is Nothing OrElse strKostenGrpHead_Kennung_MErk <> FeldStr(objKoBKBNetDetail.DIN18Nr) Then
                            GpSchaetzAdd = True
                        End If
                        'Direktverrechnung auf DIN-Gruppe
                        strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.DIN18Nr)
                        'Positionsnummer mit einbauen, wenn stichtagsMengen übernommen werden:
                        'Direktverrechnung auf DIN-Gruppe
                        If objKoBKBNetDetail.KoBKBNetParent.NachLBoderDIN.ToUpper = parKostenGrpHeadNameBzwFreieKG.ToUpper Then
                            strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.Nr)
                        End If
                    Case "DIN06".ToUpper
                        If strKostenGrpHead_Kennung_MErk Is Nothing OrElse strKostenGrpHead_Kennung_MErk <> FeldStr(objKoBKBNetDetail.DIN06Nr) Then
                            GpSchaetzAdd = True
                        End If
                        'Direktverrechnung auf DIN-Gruppe
                        strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.DIN06Nr)
                        'Positionsnummer mit einbauen, wenn stichtagsMengen übernommen werden:
                        'Direktverrechnung auf DIN-Gruppe
                        If objKoBKBNetDetail.KoBKBNetParent.NachLBoderDIN.ToUpper = parKostenGrpHeadNameBzwFreieKG.ToUpper Then
                            strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.Nr)
                        End If
                    Case "DIN93".ToUpper
                        If strKostenGrpHead_Kennung_MErk Is Nothing OrElse strKostenGrpHead_Kennung_MErk <> FeldStr(objKoBKBNetDetail.DIN93Nr) Then
                            GpSchaetzAdd = True
                        End If
                        'Direktverrechnung auf DIN-Gruppe
                        strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.DIN93Nr)
                        'Positionsnummer mit einbauen, wenn stichtagsMengen übernommen werden:
                        'Direktverrechnung auf DIN-Gruppe
                        If objKoBKBNetDetail.KoBKBNetParent.NachLBoderDIN.ToUpper = parKostenGrpHeadNameBzwFreieKG.ToUpper Then
                            strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.Nr)
                        End If
                    Case "DIN81".ToUpper
                        If strKostenGrpHead_Kennung_MErk Is Nothing OrElse strKostenGrpHead_Kennung_MErk <> FeldStr(objKoBKBNetDetail.DIN81Nr) Then
                            GpSchaetzAdd = True
                        End If
                        'Direktverrechnung auf DIN-Gruppe
                        strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.DIN81Nr)
                        'Positionsnummer mit einbauen, wenn stichtagsMengen übernommen werden:
                        'Direktverrechnung auf DIN-Gruppe
                        If objKoBKBNetDetail.KoBKBNetParent.NachLBoderDIN.ToUpper = parKostenGrpHeadNameBzwFreieKG.ToUpper Then
                            strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.Nr)
                        End If
                    Case "FreieKG".ToUpper
                        If strKostenGrpHead_Kennung_MErk Is Nothing OrElse strKostenGrpHead_Kennung_MErk <> FeldStr(objKoBKBNetDetail.DINFreiNr) Then
                            GpSchaetzAdd = True
                        End If
                        'Direktverrechnung auf DIN-Gruppe
                        strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.DINFreiNr)
                        'Positionsnummer mit einbauen, wenn stichtagsMengen übernommen werden:
                        'Direktverrechnung auf DIN-Gruppe
                        If objKoBKBNetDetail.KoBKBNetParent.NachLBoderDIN.ToUpper = parKostenGrpHeadNameBzwFreieKG.ToUpper Then
                            strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.Nr)
                        End If
                    Case "AKS".ToUpper
                        If strKostenGrpHead_Kennung_MErk Is Nothing OrElse strKostenGrpHead_Kennung_MErk <> FeldStr(objKoBKBNetDetail.AKSNr) Then
                            GpSchaetzAdd = True
                        End If
                        'Direktverrechnung auf DIN-Gruppe
                        strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.AKSNr)
                        'Positionsnummer mit einbauen, wenn stichtagsMengen übernommen werden:
                        'Direktverrechnung auf DIN-Gruppe
                        If objKoBKBNetDetail.KoBKBNetParent.NachLBoderDIN.ToUpper = parKostenGrpHeadNameBzwFreieKG.ToUpper Then
                            strKostenGrpHead_Kennung_MErk = FeldStr(objKoBKBNetDetail.Nr)
                        End If
                    Case Else
                        ' Reached only for arguments outside the seven view names; the key becomes
                        ' an empty string.
                        strKostenGrpHead_Kennung_MErk = ""
                End Select



                Dim intIndex As Integer = -1

                ' A header row is considered only on a group change. The UserData lookup below
                ' still prevents a duplicate header if the same key turns up again later in this
                ' call or was already added by an earlier call.
                If GpSchaetzAdd Then
                    'Nun noch Rows suchen, die kein Element sind und somit vom Typ POS oder KGTL sind, 
                    'um beim Auflisten der KGs ohne EleNr eine Verschiebugn vorzunehmen: 
                    'Aufzunehmende Kennung -->alt = Fill Return
                    'Wenn aber ElementeNr dabei sind, dann wird auch die ElementeNr aufgenommen und nicht mit "alt=FillReturn" aufgeführt werden:
                    '--> diese sollen in der Anordenung direkt unter Elemeten geführt werden:
                    '--> hier soll auf die "alte" Kennung verzichtet werden... , da dort die gemittelten Stichtagsmengen von _CPParent addiert werden...
                    '------------------------------------------------------------------------------------------------------------------------------------
                    Dim objKoKostenGrpDetails As IEnumerable(Of Object) = objKostenGrp.KoKostenGrpDetailCol.Cast(Of Object).Where(Function(locPos) (CType(locPos, Object).KoStrukt = eumStrukt.tlg OrElse CType(locPos, Object).KoStrukt = eumStrukt.KGTLs) AndAlso CType(locPos, Object).BuildinType = "")
                    ' The head gets per-key headers only if it has at least one detail of
                    ' structure tlg or KGTLs with an empty BuildinType. Otherwise every group is
                    ' collected under the single "KGONLY???" row.
                    If objKoKostenGrpDetails.Count = 0 Then
                        ' The "KGONLY???" row is created at most once per grid. It shows "???" in
                        ' every number column, and its GPSCHAETZ starts empty.
                        Dim strKGOnlyKennung As String = "KGONLY???"
                        If objC1Flex.Rows.Cast(Of Row).Where(Function(locr) CStr(locr.UserData) = strKGOnlyKennung).Count = 0 Then
                            objC1Flex.Rows.Add()
                            intIndex = objC1Flex.Rows.Count - 1 'new Added Row
                            objC1Flex(intIndex, "NR") = "???"
                            objC1Flex(intIndex, "BEZEICHNUNG") = Trt("NICHT ZUORDENBARE KGs/LBs")
                            objC1Flex(intIndex, "POSTYP") = ""
                            objC1Flex(intIndex, "LBNR") = "???"
                            objC1Flex(intIndex, "DIN18NR") = "???"
                            objC1Flex(intIndex, "DIN06NR") = "???"
                            objC1Flex(intIndex, "DIN93NR") = "???"
                            objC1Flex(intIndex, "DIN81NR") = "???"
                            objC1Flex(intIndex, "FREIENR") = "???"
                            objC1Flex(intIndex, "AKSNR") = "???"
                            objC1Flex(intIndex, "DIMENSION") = ""
                            objC1Flex(intIndex, "GPSCHAETZ") = ""
                            objC1Flex(intIndex, "MENGE") = ""
                            objC1Flex(intIndex, "EP") = ""
                            objC1Flex.Rows(intIndex).IsNode = True
                            objC1Flex.Rows(intIndex).Node.Level = 0
                            objC1Flex.Rows(intIndex).UserData = strKGOnlyKennung
                            objC1Flex.Rows(intIndex).Style = objC1Flex.Styles!KGONLY
                        End If
                    Else
                        ' The header key is "KGONLY" plus the group key, for example "KGONLY02".
                        ' The new row copies all numbering columns from the detail that opened the
                        ' group.
                        Dim strKGOnlyKennung As String = "KGONLY" & strKostenGrpHead_Kennung_MErk
                        If objC1Flex.Rows.Cast(Of Row).Where(Function(locr) CStr(locr.UserData) = strKGOnlyKennung).Count = 0 Then
                            objC1Flex.Rows.Add()
                            intIndex = objC1Flex.Rows.Count - 1 'new Added Row
                            objC1Flex(intIndex, "NR") = strKostenGrpHead_Kennung_MErk
                            ' Each header row is labelled with the Bezeichnung of the detail whose
                            ' number is its key, or stays empty when no detail has that number.
                            Dim objKGDetail As Object = objKoKostenGrpDetails.FirstOrDefault(Function(locKG) FeldStr(locKG.DINNummer) = strKostenGrpHead_Kennung_MErk)
                            objC1Flex(intIndex, "BEZEICHNUNG") = If(objKGDetail Is Nothing, "", objKGDetail.Bezeichnung.ToString)
                            objC1Flex(intIndex, "POSTYP") = ""
                            objC1Flex(intIndex, "LBNR") = objKoBKBNetDetail.LBNr
                            objC1Flex(intIndex, "DIN18NR") = objKoBKBNetDetail.DIN18Nr
                            objC1Flex(intIndex, "DIN06NR") = objKoBKBNetDetail.DIN06Nr
                            objC1Flex(intIndex, "DIN93NR") = objKoBKBNetDetail.DIN93Nr
                            objC1Flex(intIndex, "DIN81NR") = objKoBKBNetDetail.DIN81Nr
                            objC1Flex(intIndex, "FREIENR") = objKoBKBNetDetail.DINFreiNr
                            objC1Flex(intIndex, "AKSNR") = objKoBKBNetDetail.AKSNr
                            objC1Flex(intIndex, "DIMENSION") = ""
                            objC1Flex(intIndex, "GPSCHAETZ") = ""
                            objC1Flex(intIndex, "MENGE") = ""
                            objC1Flex(intIndex, "EP") = ""
                            objC1Flex.Rows(intIndex).IsNode = True
                            objC1Flex.Rows(intIndex).Node.Level = 0
                            objC1Flex.Rows(intIndex).UserData = strKGOnlyKennung
                            '------------------------ KGONLY ist jetzt blass....
                            objC1Flex.Rows(intIndex).Style = objC1Flex.Styles!KGONLY
                        End If
                    End If
                End If

                'KGONLY
                Dim strRowKennung As String = "KGONLY" & strKostenGrpHead_Kennung_MErk
                ' Every detail is summed, not only the ones that open a group. The target is the
                ' header with this key or, if none exists, the "KGONLY???" row. If neither row
                ' exists, the amount is added neither to a row nor to decHeadGPSchaetz.
                Dim objFRows As IEnumerable(Of Row) = objC1Flex.Rows.Cast(Of Row).Where(Function(locr) locr.UserData = strRowKennung)
                If objFRows.Count = 0 Then
                    'NodeText Ohne KGOnlyKopfHeader nacvollziehbaren Kennung
                    'Dum musste die Zugehörigkeit nur aus dem letzten parent gelesen werden -->deshalb nochmals Liste noir aus KGKopf mit der Vorgabe detailKennung
                    strRowKennung = "KGONLY???"
                    objFRows = objC1Flex.Rows.Cast(Of Row).Where(Function(locr) locr.UserData = strRowKennung)
                End If

                ' Only the first matching row is updated.
                If objFRows.Count > 0 Then
                    With objFRows(0)
                        Dim decTemp As Decimal = 0
                        ' The cell holds text written by the formatting below. TryParse reads it
                        ' back with the current culture and the default number style, which
                        ' accepts group separators. An empty cell fails to parse and leaves
                        ' decTemp at 0. Example: a cell reading 1,200.00 plus a GPSchaetz of 300
                        ' becomes 1,500.00 where the comma is the group separator.
                        If Not .Item("GPSCHAETZ") Is Nothing Then
                            Decimal.TryParse(.Item("GPSCHAETZ").ToString(), decTemp)
                        End If
                        'hier noch testen, daß nur dann zum HeadSummeAddieren, wenn LBs oder Dins oder DetailPositionsposTyp nicht OhneGP
                        Dim strRekPosTyp As String = objKoBKBNetDetail.PosTypRekursiv
                        Dim decGPSchaetz As Decimal = objKoBKBNetDetail.GPSchaetz
                        Dim objPosTyp As clsPosTyp = Nothing
                        ' A recursive position type that is not in the list falls back to the
                        ' entry keyed "NNN", so the list must contain that key.
                        If clsKoPosTypen.Liste.ContainsKey(strRekPosTyp) Then
                            objPosTyp = clsKoPosTypen.Liste(strRekPosTyp)
                        Else
                            objPosTyp = clsKoPosTypen.Liste("NNN")
                        End If
                        ' Types flagged OhneGP are skipped entirely: neither the header cell nor
                        ' decHeadGPSchaetz grows.
                        If objPosTyp.OhneGP = False Then
                            decHeadGPSchaetz += decGPSchaetz
                            decTemp += decGPSchaetz
                            .Item("GPSCHAETZ") = decTemp.ToString("#,###,###,##0.00")
                        End If
                    End With
                End If
            Next
            AddHandler objC1Flex.AfterRowColChange, AddressOf C1FlexGrid_AfterRowColChange


            'hier auch vorher die Anzahl nochmals feststellen und dann Maximum = diese Anzahl wählen....
            '-------------------------------------------------------------------------------------------

            If PBFortschritt.Visible Then
                ' The bar is set to its maximum before it is hidden.
                PBFortschritt.Value = PBFortschritt.Maximum
                PBFortschritt.Visible = False
            End If
            'Alle POSElemente gg. bei allen Kostengruppen unter dem Header ablegen....bei den AWs kann es erst ab jetzt gg. sein...
            Const strCheckKennung As String = "KGONLY"
            ' Matches every header row, including "KGONLY???" and any header rows left in this
            ' grid by earlier calls, but not SEPARATOR rows. UserData is checked for Nothing first
            ' because CStr(Nothing) gives Nothing, and calling Contains on it would fail.
            Dim objFRowsAllKGs As IEnumerable(Of Row) = objC1Flex.Rows.Cast(Of Row).Where(Function(locr) locr.UserData IsNot Nothing AndAlso CStr(locr.UserData).Contains(strCheckKennung))

            If objFRowsAllKGs.Count > 0 Then
                ' Each header's key moves from NR into the tree column so that it shows as node
                ' text, and NR is then cleared.
                For Each objRow In objFRowsAllKGs
                    'Kopie für Index, weil vorher die Node-Text-Zeile eingebaut wurde
                    objC1Flex(objRow.Index, objC1Flex.Tree.Column) = objC1Flex(objRow.Index, "NR")
                    objC1Flex(objRow.Index, "NR") = ""
                Next
            End If
            ' The LB, DIN18 and DIN06 columns always stay visible here; each of the other four
            ' number columns is hidden when its _Nach flag is False.
            If Not _NachDIN93 Then
                objC1Flex.Cols("DIN93NR").Visible = False
            End If
            If Not _NachDIN81 Then
                objC1Flex.Cols("DIN81NR").Visible = False
            End If

            If Not _NachFreieKG Then
                objC1Flex.Cols("FREIENR").Visible = False
            End If
            If Not _NachAKS Then
                objC1Flex.Cols("AKSNR").Visible = False
            End If

            Dim strSearchKennung As String = "KGONLY???"
            Dim objFRowsOhneZuordnung As IEnumerable(Of Row) = objC1Flex.Rows.Cast(Of Row).Where(Function(locr) locr.UserData = strSearchKennung)
            If objFRowsOhneZuordnung.Count > 0 Then
                With objFRowsOhneZuordnung(0)
                    'zum Separator-Node bewegen...
                    If Not objNewRow Is Nothing Then
                        'Copy Row to Position......
                        If Not .Index = objNewRow.Index Then
                            ' Runs only when a separator exists and this row is not the separator
                            ' itself. The row is first made a child of the separator node and then
                            ' moved once more with NodeMoveEnum.In.
                            .Node.Move(C1.Win.C1FlexGrid.NodeMoveEnum.ChildOf, objNewRow.Node)
                            .Node.Move(C1.Win.C1FlexGrid.NodeMoveEnum.[In])
                        End If
                    End If
                End With
            End If
            ' The Tag accumulates across calls on the same grid: the first call stores this call's
            ' total, and each later call adds to it. Example: totals of 1000 and then 250 leave a
            ' Tag of 1250. The Tag must hold a Decimal or Nothing for the CType to succeed.
            If objC1Flex.Tag Is Nothing Then
                objC1Flex.Tag = decHeadGPSchaetz
            Else
                Dim decOldAddGPSchaetzTotal As Decimal = CType(objC1Flex.Tag, Decimal)
                objC1Flex.Tag = decHeadGPSchaetz + decOldAddGPSchaetzTotal
            End If

            objC1Flex.AutoSizeCols()
            ' Shows the tree outline at level 0, collapsing the nodes below it, so the header rows
            ' appear without children.
            objC1Flex.Tree.Show(0)
            ' The current row is set to the first data row, but only if the grid has any non-fixed
            ' rows.
            If objC1Flex.Rows.Count > objC1Flex.Rows.Fixed Then
                objC1Flex.Row = objC1Flex.Rows.Fixed
            End If
            objC1Flex.Redraw = True

        End If
    End Sub


End Class
