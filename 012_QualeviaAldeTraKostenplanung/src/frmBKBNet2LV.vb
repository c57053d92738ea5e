' Turns the current cost estimate (a cKoBKBNet with its tree of details) into one or more bills of
' quantities (LVs) for the project. Load picks the estimate, adapts the controls to its mode and
' caches the estimate's flat detail list in lvPositionenCollection. The lot, part, LB and KG
' buttons filter that list into frmAuswahl dialogs; each leaves the chosen numbers as a comma list
' in its text box's Text and the matching IDs in its Tag. btnLVErstellen_Click loads the LB table
' list, then calls erstelleLV once, or once per LB or KG with Text and Tag narrowed to that entry,
' and finally posts a message and may start ava.exe. erstelleLV filters the positions, gets the OZ
' mask from GetOZMaske and writes header, titles, positions and, through the two takeoff writers,
' their takeoff rows; Load must run before any button.
Imports System.IO
Imports Qualevia.AldeTra.BPMassen
Imports Qualevia.AldeTra.BPMassen.clsMassen
Imports Qualevia.Allgemein.DB

Public Class frmBKBNet2LV
    ''' <summary>
    ''' Set to True at the end of btnLVErstellen_Click and to False by btnAbbruch_Click, so whoever
    ''' showed the form can read it after Close. It also becomes True when erstelleLV stopped early
    ''' because the LV number existed or no position passed the filters.
    ''' </summary>
    Public bLVErstellt As Boolean = False
    ''' <summary>
    ''' May be set before the form is shown; when it is still Nothing, Load takes
    ''' KoProjektAktuell.KoBKBNetAktuell. Every handler and erstelleLV read the estimate, its
    ''' project (KoProjektParent) and its mode (NachLBoderDIN, IsSchaetzungNachELEMENTE) from here.
    ''' </summary>
    Public clsKoBKBNet2LV As cKoBKBNet = Nothing

    ''' <summary>
    ''' Filled once at the end of Load by GetLV_As_Collection. The four selection buttons, both
    ''' automatic branches of btnLVErstellen_Click, GetOZMaske (through erstelleLV) and erstelleLV
    ''' itself all iterate this one list, so its order decides the order of titles, positions and
    ''' generated LVs.
    ''' </summary>
    Dim lvPositionenCollection As Collection = New Collection  'alle <> 0
    ''' <summary>
    ''' All cBaseLBTabelle rows of the LB content database, loaded at the start of
    ''' btnLVErstellen_Click and replaced by an empty list if the query gives Nothing.
    ''' getLBBezFromLBInhalt searches it by DBName; the list is typed SingleDBObj but that loop
    ''' casts each item to cBaseLBTabelle.
    ''' </summary>
    Private locResultColcBaseLBTabelle As List(Of SingleDBObj)

    ''' <summary>
    ''' Linear scan over the estimate's details in the order of KoBKBNetDetailCol.Values; the first
    ''' detail whose Nr equals parNr exactly gives its Bezeichnung, otherwise the result stays "".
    ''' Used to name an LB title that is cut from a longer KG number, e.g. parNr "331" returns the
    ''' text of the detail numbered "331".
    ''' </summary>
    Private Function getOrigBezByNr(ByVal parNr As String) As String
        getOrigBezByNr = ""
        For Each kobkbnetDetail As cKoBKBNetDetail In clsKoBKBNet2LV.KoBKBNetDetailCol.Values
            If kobkbnetDetail.Nr = parNr Then
                getOrigBezByNr = kobkbnetDetail.Bezeichnung
                Exit For
            End If
        Next
    End Function
    Private Sub frmBKBNet2LV_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Outside the design environment every failing statement in the rest of Load is passed
        ' over and the next one runs, so the form can open with only some controls set; in the
        ' design environment the error is raised instead.
        If IsDesignNET() = False Then On Error Resume Next
        ProgressBar1.Visible = False
        ' When TransForm fails, Load ends here and lvPositionenCollection stays empty. Every
        ' selection button iterates that collection.
        If (TransForm(Me, Nothing) = False) Then Exit Sub
        ' An estimate handed in by the caller wins; only without one does the project's current
        ' estimate serve.
        If clsKoBKBNet2LV Is Nothing Then
            If Not KoProjektAktuell Is Nothing Then
                If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    clsKoBKBNet2LV = KoProjektAktuell.KoBKBNetAktuell
                End If
            End If
        End If

        ' Setting both limits to the current size makes the dialog impossible to resize.
        MaximumSize = Size
        MinimumSize = Size
        Me.Text = Trt("Erzeuge LV aus") & " '" & clsKoBKBNet2LV.Bezeichnung & "'"

        txtProNr.Text = clsKoBKBNet2LV.KoProjektParent.ProNr
        txtProBez.Text = clsKoBKBNet2LV.KoProjektParent.ProBez

        ' The lot and part buttons only make sense when the estimate has such levels; btnBTAuswahl
        ' and btnLOSAuswahl would otherwise open no dialog at all because their candidate lists
        ' stay empty.
        If clsKoBKBNet2LV.HasLos Then
            btnLOSAuswahl.Enabled = True
        Else
            btnLOSAuswahl.Enabled = False
        End If

        If clsKoBKBNet2LV.HasBauteil Then
            btnBTAuswahl.Enabled = True
        Else
            btnBTAuswahl.Enabled = False
        End If

        chkOneLVproKG.Visible = True
        chkOneLVproKG.Enabled = True

        txtLVNr.Focus()


        ' All four filters start as Trt("ALLE") with an empty Tag. erstelleLV's auswahl treats
        ' that text as "no restriction", and an empty Tag makes btnLVErstellen_Click work out the
        ' LB or KG list itself in the one-LV-per-entry modes.
        txtLose.Text = Trt("ALLE")
        txtLose.Tag = ""

        txtBTs.Text = Trt("ALLE")
        txtBTs.Tag = ""

        txtKGs.Text = Trt("ALLE")
        txtKGs.Tag = ""

        txtLBs.Text = Trt("ALLE")
        txtLBs.Tag = ""

        ' In LB mode the estimate's groups are LBs, so the KG controls serve as the LB selector:
        ' the separate LB row is hidden and its captions are copied onto the KG label and button,
        ' while btnKGAuswahl loads the tree named by NachLBoderDIN ("LB").
        If clsKoBKBNet2LV.NachLBoderDIN = "LB" Then
            lblGewaehlteLBs.Visible = False
            btnLBAuswahl.Visible = False
            txtLBs.Visible = False

            lblGewaehlteKGs.Text = lblGewaehlteLBs.Text
            btnKGAuswahl.Text = btnLBAuswahl.Text
            chkKGZeigeAlleUngleichNull.Text = Trt("Mit LBs ohne Positionen")
            chkKGZeigeAbsolutlyAlleAuchNull.Text = Trt("Zeige alle LBs (auch Schätzwert = 0)")
        End If

        ' Default for btnKGAuswahl: list KGs with positions and KGs with their own estimate, but
        ' not those whose estimate is 0.
        chkKGZeigeAlleUngleichNull.Checked = True
        chkKGZeigeAbsolutlyAlleAuchNull.Checked = False

        ' GEWO_276 estimates get subtitles by default and never take the LB level from the
        ' positions; in every other mode that option is offered, and element estimates start with
        ' it checked (it is forced again just below).
        If clsKoBKBNet2LV.NachLBoderDIN = "GEWO_276" Then
            chkErstelleKeineDummyPos.Checked = False
            chkMitUTs.Visible = True
            chkMitUTs.Enabled = True
            chkMitUTs.Checked = True
            chkPositionsLBNrAlsHiererchie.Visible = False
            chkPositionsLBNrAlsHiererchie.Enabled = False
            chkPositionsLBNrAlsHiererchie.Checked = False
            chkOhneRaeumlicheGliederung.Checked = False
        Else
            chkErstelleKeineDummyPos.Checked = False
            chkPositionsLBNrAlsHiererchie.Visible = True
            chkPositionsLBNrAlsHiererchie.Enabled = True
            chkPositionsLBNrAlsHiererchie.Checked = False
            If clsKoBKBNet2LV.IsSchaetzungNachELEMENTE = True Then
                chkPositionsLBNrAlsHiererchie.Checked = True
            End If
        End If

        ' Wenn  die Schätzung NACH ELEMENTE geht, gibt es keine KG-Ebene.
        If clsKoBKBNet2LV.IsSchaetzungNachELEMENTE = True Then
            ' The per-KG option becomes "one LV per LB", which btnLVErstellen_Click serves in its
            ' IsSchaetzungNachELEMENTE branch. Taking the LB level from the positions is checked
            ' and locked, because element positions carry LB numbers but there is no KG title to
            ' build on.
            chkOneLVproKG.Checked = False
            chkOneLVproKG.Visible = True
            chkOneLVproKG.Text = Trt("erstelle ein LV pro LB")
            lblGewaehlteKGs.Visible = False
            btnKGAuswahl.Visible = False
            chkKGZeigeAlleUngleichNull.Visible = False
            chkKGZeigeAbsolutlyAlleAuchNull.Visible = False
            txtKGs.Visible = False
            chkErstelleKeineDummyPos.Visible = False
            chkMitUTs.Visible = False
            chkPositionsLBNrAlsHiererchie.Checked = True
            chkPositionsLBNrAlsHiererchie.Enabled = False
        End If

        ' Fetched last, after all controls are set; if any statement above fails under On Error
        ' Resume Next this line still runs, but an early Exit Sub leaves the list empty.
        lvPositionenCollection = clsKoBKBNet2LV.GetLV_As_Collection()

    End Sub

    ''' <summary>
    ''' Writes one quantity row into the takeoff of LV position parlId in the LV file parDbName,
    ''' only for positions and sub-element positions and only when parMassenansatzInfoAnlegen is
    ''' set; a quantity of 0 writes nothing. erstelleLV calls it after
    ''' writeKommentarToAufmassOfPosition, so this row is numbered after any comment rows written
    ''' just before.
    ''' </summary>
    Private Sub writePosMengeToAufmassOfPosition(ByVal parMassenansatzInfoAnlegen As Boolean, ByVal parPos As cKoBKBNetDetail, ByVal parDbName As String, ByVal parlId As Integer, ByVal parProjektId As Integer, ByVal parLV_lId As Integer)
        If parPos.DetailIsPOSITION = True Or parPos.DetailIsSUBELE_POSITION = True Then
            If parMassenansatzInfoAnlegen = True Then
                ' Plain positions keep their own quantity, the net unit price with surcharge, and
                ' the quantity alone as formula text, formatted by the current culture with three
                ' decimals, e.g. 1234.5 gives "1,234.500" under an English culture.
                Dim bpPosMenge As Double = parPos.Menge
                Dim bpPosEP As Decimal = parPos.EPZuschlagNetto
                Dim bpRechenText As String = bpPosMenge.ToString("#,###,###,##0.000")

                ' A sub-element position's quantity comes from the element chain above it, so the
                ' formula lists the factor of each element line (building, macro, coarse, fine)
                ' and the price takes the root element's EP factor.
                If parPos.DetailIsSUBELE_POSITION = True Then
                    Dim positionsFaktor As Double = parPos.ELEFaktor 'Faktor Position an sich (nicht rekursiv aufwärts)
                    Dim gebautFaktor As Double = 1.0        'Gebäudelinie
                    Dim makroFaktor As Double = 1.0         'Makrolinie
                    Dim grobFaktor As Double = 1.0          'Grobelementlinie
                    Dim feinFaktor As Double = 1.0          'Feinelementlinie
                    ' rootFaktor starts at 0 and rootEpFaktor at 1, so without a root element in
                    ' the chain the price stays EPNetto and no root quantity enters the formula.
                    Dim rootFaktor As Double = 0.0
                    Dim rootEpFaktor As Double = 1.0

                    Dim rootId As Integer = 0, gebautId As Integer = 0, makroId As Integer = 0, grobId As Integer = 0, feinId As Integer = 0
                    Dim parentPos As cKoBKBNetDetail = parPos
                    ' Each turn moves one level up and stops at the first parent that is not an
                    ' element (Kennung "ELENR") or at the top. A later, higher match overwrites an
                    ' earlier one of the same line, so the topmost element of each line supplies
                    ' factor and ID.
                    Do While parentPos Is Nothing = False
                        parentPos = parentPos.KoBKBNetParent.GetParent(parentPos)
                        If parentPos Is Nothing = True OrElse parentPos.Kennung <> "ELENR" Then
                            Exit Do
                        End If
                        If parentPos.DetailIsROOTELEMENT_GEBAEUDE = True Then
                            gebautFaktor = parentPos.ELEFaktor
                            gebautId = parentPos.ID
                        ElseIf parentPos.DetailIsROOTELEMENT_MAKRO = True OrElse parentPos.DetailIsSUBELEMENT_MAKRO = True Then
                            makroFaktor = parentPos.ELEFaktor
                            makroId = parentPos.ID
                        ElseIf parentPos.DetailIsROOTELEMENT_GROB = True OrElse parentPos.DetailIsSUBELEMENT_GROB = True Then
                            grobFaktor = parentPos.ELEFaktor
                            grobId = parentPos.ID
                        ElseIf parentPos.DetailIsROOTELEMENT_FEIN = True OrElse parentPos.DetailIsSUBELEMENT_FEIN = True Then
                            feinFaktor = parentPos.ELEFaktor
                            feinId = parentPos.ID
                        End If
                        ' A root element is checked separately from the line tests above: its
                        ' Menge, not its factor, becomes the value of its line in the formula, and
                        ' its EPFaktor scales the unit price.
                        If parentPos.DetailIsROOTELEMENT = True Then
                            rootFaktor = parentPos.Menge
                            rootEpFaktor = parentPos.EPFaktor
                            rootId = parentPos.ID
                        End If
                    Loop

                    ' From here the element quantity replaces Menge and the formula text is
                    ' rebuilt from the collected factors.
                    bpPosMenge = parPos.ELEMenge
                    bpRechenText = ""
                    ' Example: EPNetto 40 and a root EP factor of 1.5 give a unit price of 60; the
                    ' Double product is converted to Decimal.
                    bpPosEP = CDec(parPos.EPNetto * rootEpFaktor)

                    ' Lines are written from building down to fine, each only if an element of
                    ' that line was found; the line that is the root shows the root quantity
                    ' instead of its factor. Example: building root with Menge 2, coarse factor 3,
                    ' position factor 4 give "2 * 3 * 4" (Double to text by the current culture).
                    If gebautId <> 0 Then
                        If gebautId = rootId Then
                            bpRechenText &= rootFaktor & " * "
                        Else
                            bpRechenText &= gebautFaktor & " * "
                        End If
                    End If
                    If makroId <> 0 Then
                        If makroId = rootId Then
                            bpRechenText &= rootFaktor & " * "
                        Else
                            bpRechenText &= makroFaktor & " * "
                        End If
                    End If
                    If grobId <> 0 Then
                        If grobId = rootId Then
                            bpRechenText &= rootFaktor & " * "
                        Else
                            bpRechenText &= grobFaktor & " * "
                        End If
                    End If
                    If feinId <> 0 Then
                        If feinId = rootId Then
                            bpRechenText &= rootFaktor & " * "
                        Else
                            bpRechenText &= feinFaktor & " * "
                        End If
                    End If
                    ' The position's own factor is always appended, so the text always ends with "
                    ' * " here and the check cuts that last separator.
                    bpRechenText &= parPos.ELEFaktor & " * "
                    If bpRechenText.EndsWith(" * ") Then
                        bpRechenText = bpRechenText.Substring(0, bpRechenText.Length - " * ".Length)
                    End If
                End If

                ' Rows are appended to whatever takeoff the position already has: the head's sum
                ' grows by this quantity and the new row takes the next number. Example: head sum
                ' 5 with one row and quantity 3 give a head sum of 8 and row number 2.
                Dim bpZlSumMassen As Double = 0.0
                If bpPosMenge <> 0.0 Then
                    Dim bpFullDatabaseName As String = parDbName
                    Dim bpKennVon As String = "LV"
                    Dim bpIdVon As Integer = parlId
                    Dim bpIdLV As Integer = parLV_lId

                    ' The takeoff is keyed by the LV header ID, the origin "LV" and the position
                    ' ID as text; only the first result's head and rows are read.
                    Dim bpMassenansatzCol As List(Of clsMassenansatz) = clsMassen.GetMassen(bpFullDatabaseName, bpIdLV, bpKennVon, bpIdVon.ToString)
                    Dim bpMaxKeyNumber As Integer = 1
                    If bpMassenansatzCol.Count > 0 Then
                        bpZlSumMassen = bpMassenansatzCol.Item(0).BPMassenTabMasHead.MasSumme
                        bpMaxKeyNumber = bpMassenansatzCol.Item(0).CollOfBPMassenTabMassen.Count + 1
                    End If

                    ' The head is written with the same key and the summed total; rounding to 3
                    ' places and factor 1 are set on every write.
                    Dim bpMasenHead As New cBaseTabMasHead
                    bpMasenHead.FullDatabaseName = bpFullDatabaseName
                    bpMasenHead.Aktualisierung = Date.Now()
                    bpMasenHead.IdVon = bpIdVon
                    bpMasenHead.KennVon = bpKennVon

                    bpMasenHead.MasChanged = 0
                    bpMasenHead.MasSumme = bpPosMenge + bpZlSumMassen
                    bpMasenHead.Rundung = 3
                    bpMasenHead.Faktor = 1.0
                    bpMasenHead.Speichern()

                    Dim bpMassen As New cBaseTabMassen
                    bpMassen.FullDatabaseName = bpFullDatabaseName
                    bpMassen.Aktualisierung = Date.Now()
                    bpMassen.IdVon = bpIdVon
                    bpMassen.KennVon = bpKennVon

                    ' Each row gets a fresh address from GetNextAdrNr on the LV file; ZlSum and
                    ' LV_ZlSum both hold the quantity.
                    bpMassen.MasAdr = GetNextAdrNr(bpFullDatabaseName)
                    bpMassen.MasZl = bpMaxKeyNumber
                    bpMassen.ZlSum = bpPosMenge
                    bpMassen.RechenText = bpRechenText

                    bpMassen.LV_ZlSum = bpMassen.ZlSum
                    ' Row total: unit price times quantity, e.g. 60 × 3 = 180.
                    bpMassen.GP = CDec(bpPosEP * bpMassen.ZlSum)
                    bpMassen.ZlFaktor = 1.0
                    bpMassen.Speichern()
                End If


            End If ' die Detailausgabe-Abfrage
        End If
    End Sub

    ''' <summary>
    ''' Writes text-only takeoff rows (ZlSum 0) that record where a position comes from: first a row
    ''' naming its lot and part, if it has either, then for sub-element positions a row with the
    ''' element path and factors. Both texts start with a double quote. The head is rewritten with
    ''' its old sum, since these rows add nothing to it. erstelleLV calls this before
    ''' writePosMengeToAufmassOfPosition.
    ''' </summary>
    Private Sub writeKommentarToAufmassOfPosition(ByVal parMassenansatzInfoAnlegen As Boolean, ByVal parPos As cKoBKBNetDetail, ByVal parDbName As String, ByVal parlId As Integer, ByVal parProjektId As Integer, ByVal parLV_lId As Integer)
        If parPos.DetailIsPOSITION = True Or parPos.DetailIsSUBELE_POSITION = True Then
            If parMassenansatzInfoAnlegen = True Then
                Dim bpKommentar As String = ""

                Dim bpLosNr As String = ""
                Dim bpBauteilNr As String = ""
                Dim bpGebautNr As String = ""
                Dim bpMakroNr As String = ""
                Dim bpGrobNr As String = ""
                Dim bpFeinNr As String = ""
                Dim bpLosBez As String = ""
                Dim bpBauteilBez As String = ""
                Dim bpGebautBez As String = ""
                Dim bpMakroBez As String = ""
                Dim bpGrobBez As String = ""
                Dim bpFeinBez As String = ""

                Dim bpPosFaktor As Double = parPos.ELEFaktor      'Faktor Position an sich (nicht rekursiv aufwärts)
                Dim bpGebautFaktor As Double = 1.0   'Gebäudelinie
                Dim bpMakroFaktor As Double = 1.0     'Makrolinie
                Dim bpGrobFaktor As Double = 1.0         'Grobelementlinie
                Dim bpFeinFaktor As Double = 1.0         'Feinelementlinie
                Dim bpRootMenge As Double = 0.0
                Dim bpEpFaktor As Double = 1.0
                Dim bpRootId As Integer = 0, bpGebautId As Integer = 0, bpMakroId As Integer = 0, bpGrobId As Integer = 0, bpFeinId As Integer = 0
                Dim bpParentPos As cKoBKBNetDetail = parPos
                ' Unlike the quantity walk, this one passes non-element parents and only stops at
                ' the root detail, so it also meets the lot and part above the elements; the
                ' topmost match of each kind wins.
                Do While bpParentPos Is Nothing = False
                    bpParentPos = bpParentPos.KoBKBNetParent.GetParent(bpParentPos)
                    If bpParentPos Is Nothing = True OrElse bpParentPos.DetailIsROOT = True Then
                        Exit Do
                    End If
                    If bpParentPos.DetailIsLOS = True Then
                        bpLosNr = bpParentPos.Nr
                        bpLosBez = bpParentPos.Bezeichnung
                    ElseIf bpParentPos.DetailIsBAUTEIL = True Then
                        bpBauteilNr = bpParentPos.Nr
                        bpBauteilBez = bpParentPos.Bezeichnung
                    ElseIf bpParentPos.DetailIsROOTELEMENT_GEBAEUDE = True Then
                        bpGebautNr = bpParentPos.Nr
                        bpGebautBez = bpParentPos.Bezeichnung
                        bpGebautFaktor = bpParentPos.ELEFaktor
                        bpGebautId = bpParentPos.ID
                    ElseIf bpParentPos.DetailIsROOTELEMENT_MAKRO = True OrElse bpParentPos.DetailIsSUBELEMENT_MAKRO = True Then
                        bpMakroNr = bpParentPos.Nr
                        bpMakroBez = bpParentPos.Bezeichnung
                        bpMakroFaktor = bpParentPos.ELEFaktor
                        bpMakroId = bpParentPos.ID
                    ElseIf bpParentPos.DetailIsROOTELEMENT_GROB = True OrElse bpParentPos.DetailIsSUBELEMENT_GROB = True Then
                        bpGrobNr = bpParentPos.Nr
                        bpGrobBez = bpParentPos.Bezeichnung
                        bpGrobFaktor = bpParentPos.ELEFaktor
                        bpGrobId = bpParentPos.ID
                    ElseIf bpParentPos.DetailIsROOTELEMENT_FEIN = True OrElse bpParentPos.DetailIsSUBELEMENT_FEIN = True Then
                        bpFeinNr = bpParentPos.Nr
                        bpFeinBez = bpParentPos.Bezeichnung
                        bpFeinFaktor = bpParentPos.ELEFaktor
                        bpFeinId = bpParentPos.ID
                    End If
                    If bpParentPos.DetailIsROOTELEMENT = True Then
                        bpRootMenge = bpParentPos.Menge
                        bpEpFaktor = bpParentPos.EPFaktor
                        bpRootId = bpParentPos.ID
                    End If
                Loop

                ' Example: lot "1" named "Nord" and part "2" named "Haus A" give "Los: 1 Nord ->
                ' Bauteil: 2 Haus A"; with only one of them the arrow is left out.
                bpKommentar = ""
                If bpLosNr <> "" Then
                    bpKommentar = "Los: " & bpLosNr & " " & bpLosBez
                End If
                If bpBauteilNr <> "" Then
                    If bpKommentar <> "" Then
                        bpKommentar &= " -> "
                    End If
                    bpKommentar &= "Bauteil: " & bpBauteilNr & " " & bpBauteilBez
                End If

                Dim bpFullDatabaseName As String = parDbName
                Dim bpKennVon As String = "LV"
                Dim bpIdVon As Integer = parlId
                Dim bpIdLV As Integer = parLV_lId

                Dim bpMassenansatzCol As List(Of clsMassenansatz) = Nothing
                Dim bpLosBautNewCreated As Boolean = False
                If bpKommentar <> "" Then
                    ' The leading double quote is prepended to the stored text before the row is
                    ' written.
                    bpKommentar = """" & bpKommentar

                    ' This lookup happens before the lot/part row is written, so its count does
                    ' not yet include that row; the element row below relies on this when it picks
                    ' its number.
                    bpMassenansatzCol = clsMassen.GetMassen(bpFullDatabaseName, bpIdLV, bpKennVon, bpIdVon.ToString)
                    Dim bpMaxKeyNumber As Integer = 1
                    Dim bpZlsumMassenLosBaut As Double = 0.0
                    If bpMassenansatzCol.Count > 0 Then
                        bpZlsumMassenLosBaut = bpMassenansatzCol.Item(0).BPMassenTabMasHead.MasSumme
                        bpMaxKeyNumber = bpMassenansatzCol.Item(0).CollOfBPMassenTabMassen.Count + 1
                    End If

                    Dim bpMasenHead As New cBaseTabMasHead
                    bpMasenHead.FullDatabaseName = bpFullDatabaseName
                    bpMasenHead.Aktualisierung = Date.Now()
                    bpMasenHead.IdVon = bpIdVon
                    bpMasenHead.KennVon = bpKennVon

                    bpMasenHead.MasChanged = 0
                    bpMasenHead.MasSumme = bpZlsumMassenLosBaut
                    bpMasenHead.Rundung = 3
                    bpMasenHead.Faktor = 1.0
                    bpMasenHead.Speichern()

                    Dim bpMassen As New cBaseTabMassen
                    bpMassen.FullDatabaseName = bpFullDatabaseName
                    bpMassen.Aktualisierung = Date.Now()
                    bpMassen.IdVon = bpIdVon
                    bpMassen.KennVon = bpKennVon

                    bpMassen.MasAdr = GetNextAdrNr(bpFullDatabaseName)
                    bpMassen.MasZl = bpMaxKeyNumber
                    bpMassen.ZlSum = 0.0
                    bpMassen.RechenText = bpKommentar

                    bpMassen.LV_ZlSum = bpMassen.ZlSum
                    bpMassen.ZlFaktor = 1.0
                    bpMassen.Speichern()
                    ' Records that a lot/part row now exists, for the numbering of the element
                    ' row.
                    bpLosBautNewCreated = True

                End If

                bpKommentar = ""

                ' The lot/part text is cleared and the same variable now collects the element
                ' path, which only sub-element positions have.
                If parPos.DetailIsSUBELE_POSITION = True Then
                    Dim bpTrennerElemente As String = " -> "
                    ' The IDs are Integers used as conditions: any nonzero ID counts as True, so
                    ' only element lines met in the walk appear in the text.
                    If bpGebautId Then
                        bpKommentar &= bpGebautNr & " " & bpGebautBez

                        ' The line that holds the root element shows the root quantity ("Menge"),
                        ' every other line its factor, both with three decimals.
                        If bpGebautId = bpRootId Then
                            bpKommentar &= " (" & Trt("Menge") & " = " & bpRootMenge.ToString("#,###,###,##0.000") & ")"
                        Else
                            bpKommentar &= " (" & Trt("Faktor") & " = " & bpGebautFaktor.ToString("#,###,###,##0.000") & ")"
                        End If
                        bpKommentar &= bpTrennerElemente
                    End If
                    If bpMakroId Then
                        bpKommentar &= bpMakroNr & " " & bpMakroBez

                        If bpMakroId = bpRootId Then
                            bpKommentar &= " (" & Trt("Menge") & " = " & bpRootMenge.ToString("#,###,###,##0.000") & ")"
                        Else
                            bpKommentar &= " (" & Trt("Faktor") & " = " & bpMakroFaktor.ToString("#,###,###,##0.000") & ")"
                        End If
                        bpKommentar &= bpTrennerElemente
                    End If
                    If bpGrobId Then
                        bpKommentar &= bpGrobNr & " " & bpGrobBez
                        If bpGrobId = bpRootId Then
                            bpKommentar &= " (" & Trt("Menge") & " = " & bpRootMenge.ToString("#,###,###,##0.000") & ")"
                        Else
                            bpKommentar &= " (" & Trt("Faktor") & " = " & bpGrobFaktor.ToString("#,###,###,##0.000") & ")"
                        End If
                        bpKommentar &= bpTrennerElemente
                    End If
                    If bpFeinId Then
                        bpKommentar &= bpFeinNr & " " & bpFeinBez

                        If bpFeinId = bpRootId Then
                            bpKommentar &= " (" & Trt("Menge") & " = " & bpRootMenge.ToString("#,###,###,##0.000") & ")"
                        Else
                            bpKommentar &= " (" & Trt("Faktor") & " = " & bpFeinFaktor.ToString("#,###,###,##0.000") & ")"
                        End If
                        bpKommentar &= bpTrennerElemente
                    End If
                    ' The position's own factor is only shown when it differs from 1.
                    If parPos.ELEFaktor <> 1.0 Then
                        bpKommentar &= " (" & Trt("Positionsfaktor") & " = " & parPos.ELEFaktor.ToString("#,###,###,##0.000") & ")"
                        bpKommentar &= bpTrennerElemente
                    End If
                    ' Without any element line and with a position factor of 1 the text stays
                    ' empty and no element row is written.
                    If bpKommentar <> "" Then
                        If bpKommentar.EndsWith(bpTrennerElemente) Then
                            bpKommentar = bpKommentar.Substring(0, bpKommentar.Length - bpTrennerElemente.Length)
                        End If

                        Dim bpEpFaktorMsg As String = ""
                        ' The EP factor note appears only with a root element and a factor other
                        ' than 1. Example result: "ELEMENT (EP-Faktor = 1.500): G1 Haus (Menge =
                        ' 2.000) -> F3 Wand (Faktor = 4.000)".
                        If bpRootId > 0 Then
                            If bpEpFaktor <> 1.0 Then
                                bpEpFaktorMsg = " (" & Trt("EP-Faktor") & " = " & bpEpFaktor.ToString("#,###,###,##0.000") & ")"
                            End If
                        End If
                        bpKommentar = """ELEMENT" & bpEpFaktorMsg & ": " & bpKommentar

                        Dim bpMasenHead As cBaseTabMasHead
                        Dim bpMaxKeyNumber As Integer = 1
                        Dim bpZlsumMassenLosBaut As Double = 0.0
                        ' Numbering of the element row: a fresh lookup sees the lot/part row
                        ' already, so count + 1 follows it; a list from the earlier lookup
                        ' predates that row, so count + 2 skips it, and an empty earlier list with
                        ' a new lot/part row gives 2.
                        If bpMassenansatzCol Is Nothing = True Then
                            bpMassenansatzCol = clsMassen.GetMassen(bpFullDatabaseName, bpIdLV, bpKennVon, bpIdVon.ToString)
                            If bpMassenansatzCol.Count > 0 Then
                                bpZlsumMassenLosBaut = bpMassenansatzCol.Item(0).BPMassenTabMasHead.MasSumme
                                bpMaxKeyNumber = bpMassenansatzCol.Item(0).CollOfBPMassenTabMassen.Count + 1
                            End If

                        Else
                            If bpMassenansatzCol.Count > 0 Then
                                bpZlsumMassenLosBaut = bpMassenansatzCol.Item(0).BPMassenTabMasHead.MasSumme
                                bpMaxKeyNumber = bpMassenansatzCol.Item(0).CollOfBPMassenTabMassen.Count + 2
                            Else
                                If bpLosBautNewCreated = True Then
                                    bpMaxKeyNumber = 2
                                End If
                            End If

                        End If
                        bpMasenHead = New cBaseTabMasHead
                        bpMasenHead.FullDatabaseName = bpFullDatabaseName
                        bpMasenHead.Aktualisierung = Date.Now()
                        bpMasenHead.IdVon = bpIdVon
                        bpMasenHead.KennVon = bpKennVon

                        bpMasenHead.MasChanged = 0
                        bpMasenHead.MasSumme = bpZlsumMassenLosBaut
                        bpMasenHead.Rundung = 3
                        bpMasenHead.Faktor = 1.0
                        bpMasenHead.Speichern()

                        Dim bpMassen As New cBaseTabMassen
                        bpMassen.FullDatabaseName = bpFullDatabaseName
                        bpMassen.Aktualisierung = Date.Now()
                        bpMassen.IdVon = bpIdVon
                        bpMassen.KennVon = bpKennVon

                        bpMassen.MasAdr = GetNextAdrNr(bpFullDatabaseName)
                        bpMassen.MasZl = bpMaxKeyNumber
                        bpMassen.ZlSum = 0.0
                        bpMassen.RechenText = bpKommentar

                        bpMassen.LV_ZlSum = bpMassen.ZlSum
                        bpMassen.ZlFaktor = 1.0
                        bpMassen.Speichern()
                    End If
                End If
            End If ' die Detailausgabe-Abfrage
        End If
    End Sub


    ''' <summary>
    ''' Zählt die Häufigkeit eines spezifischen Substrings in einem gegebenen Text.
    ''' </summary>
    ''' <param name="parString">Der Text, in dem gezählt werden soll.</param>
    ''' <param name="parStrToCount">Der Substring, dessen Vorkommen gezählt werden sollen.</param>
    ''' <returns>Die Anzahl der Vorkommen des angegebenen Substrings im Text.</returns>
    Private Function getAnzOfString(ByVal parString As String, ByVal parStrToCount As String) As Integer
        ' Counts non-overlapping hits by cutting the text after each match, e.g. "aaaa" with "aa"
        ' gives 2 and "aaa" with "aa" gives 1; an empty search string returns 0 at once.
        getAnzOfString = 0
        Dim strRest As String = parString
        Dim strToCount As String = parStrToCount
        If strToCount.Length > 0 Then
            Do While strRest.Contains(strToCount)
                getAnzOfString += 1
                Dim startindex As Integer = strRest.IndexOf(strToCount)
                strRest = strRest.Substring(startindex + strToCount.Length)
            Loop
        End If

    End Function


    ''' <summary>
    ''' The LB number of a detail: its own LBNr when set, otherwise for positions the part of its LB
    ''' database name (from GetLBDBNameOhneExtFromTextquelle) before the first underscore. Example:
    ''' "012_Erdarbeiten" gives "012"; a name that starts with "_" or has no underscore leaves "".
    ''' </summary>
    Private Function getLBNr(parPos As cKoBKBNetDetail) As String
        getLBNr = ""
        If parPos.LBNr Is Nothing = False Then
            getLBNr = parPos.LBNr
        End If

        ' Only reached when LBNr is Nothing or empty.
        If getLBNr = "" Then
            If parPos.DetailIsPOSITION = True Or parPos.DetailIsSUBELE_POSITION = True Then
                'LBNr aus Pos DB-Name
                Dim lbDBname As String = parPos.GetLBDBNameOhneExtFromTextquelle()
                If lbDBname Is Nothing = False Then
                    If lbDBname.Contains("_") = True Then
                        Dim separatorPos As Integer = lbDBname.IndexOf("_"c)
                        Dim takeTextcquelle As String = lbDBname.Substring(0, separatorPos)
                        If takeTextcquelle <> "" Then
                            getLBNr = takeTextcquelle
                        End If
                    End If
                End If

            ElseIf parPos.DetailIsKGorLB = True Then
                getLBNr = parPos.LBNr
            End If
        End If

    End Function
    ''' <summary>
    ''' Text of an LB title. Default is Trt("Leistungsbereich"); the LB number is parPosLB when
    ''' given, else the detail's LBNr. The LB tree (parKoKostenGrpHeadLB) is searched first for a
    ''' non-blank name, then the LB table list from btnLVErstellen_Click. Example: number "012" and
    ''' a position database name "012_Erd" look up "012_Erd" exactly; any other database name looks
    ''' for the first table name starting with "012_".
    ''' </summary>
    Private Function getLBBez(parPos As cKoBKBNetDetail, parPosLB As String, parKoKostenGrpHeadLB As cKoKostenGrpHead) As String
        getLBBez = Trt("Leistungsbereich")
        Dim lbNr = ""
        If parPos Is Nothing = False Then
            If parPos.LBNr Is Nothing = False Then
                lbNr = parPos.LBNr
            End If
        End If
        If parPosLB Is Nothing = False Then
            If parPosLB <> "" Then
                lbNr = parPosLB
            End If
        End If

        ' A name from the LB tree takes precedence; the table search below runs only when the tree
        ' gave none.
        Dim bezIsGesetzt As Boolean = False
        If parKoKostenGrpHeadLB Is Nothing = False Then
            For Each kokostenGrpDetail As cKoKostenGrpDetail In parKoKostenGrpHeadLB.KoKostenGrpDetailCol
                If lbNr = kokostenGrpDetail.DINNummer Then
                    If kokostenGrpDetail.Bezeichnung.Trim <> "" Then
                        getLBBez = kokostenGrpDetail.Bezeichnung.Trim
                        bezIsGesetzt = True
                        Exit For

                    End If
                End If
            Next
        End If
        ' The table fallback applies only to positions and sub-element positions, since only they
        ' carry an LB database name.
        If parPos.DetailIsPOSITION = True Or parPos.DetailIsSUBELE_POSITION = True Then
            If bezIsGesetzt = False Then
                If lbNr <> "" Then
                    'LBNr aus Pos DB-Name
                    Dim lbDBnamePrefix As String = lbNr & "_"
                    Dim lbDBname As String = parPos.GetLBDBNameOhneExtFromTextquelle()

                    If lbDBname.StartsWith(lbDBnamePrefix) = True Then
                        Dim lbBez As String = getLBBezFromLBInhalt(lbDBname)
                        If lbBez <> "" Then
                            getLBBez = lbBez
                        End If
                    Else
                        Dim lbBez As String = getLBBezFromLBInhalt(lbDBnamePrefix)
                        If lbBez <> "" Then
                            getLBBez = lbBez
                        End If
                    End If

                End If
            End If
        End If


    End Function

    ''' <summary>
    ''' Finds the name of an LB table in locResultColcBaseLBTabelle, which must be loaded first. A
    ''' parameter ending in "_" is a prefix; any other is a whole database name; both comparisons
    ''' ignore case and the first hit in list order wins. Nothing, "" or no hit give "".
    ''' </summary>
    Private Function getLBBezFromLBInhalt(ByVal parDBName As String) As String
        getLBBezFromLBInhalt = ""
        If parDBName Is Nothing = False Then
            If parDBName <> "" Then
                If parDBName.EndsWith("_") = True Then
                    For Each baseLbTabL As cBaseLBTabelle In locResultColcBaseLBTabelle
                        If baseLbTabL.DBName.ToUpper.StartsWith(parDBName.ToUpper) Then
                            getLBBezFromLBInhalt = baseLbTabL.Bezeichnung
                            Exit For
                        End If
                    Next
                Else
                    For Each baseLbTabL As cBaseLBTabelle In locResultColcBaseLBTabelle
                        If baseLbTabL.DBName.ToUpper = parDBName.ToUpper Then
                            getLBBezFromLBInhalt = baseLbTabL.Bezeichnung
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Builds the OZ mask for an LV: each level writes its level digit once per character of its
    ''' width, in the order lot, part, LB, subtitle, then "P" for the position part. Example: lot
    ''' width 1, part width 2, LB width 3 and position width 4 give "122333PPPP". Widths and names
    ''' go into the first free Hier slot, level numbers into the nHier arguments, and the two flags
    ''' tell whether a lone lot or part can be left out.
    ''' </summary>
    Private Function GetOZMaske(ByRef parHier1Len As Integer, ByRef parHier1Bez As String,
                                ByRef parHier2Len As Integer, ByRef parHier2Bez As String,
                                ByRef parHier3Len As Integer, ByRef parHier3Bez As String,
                                ByRef parHier4Len As Integer, ByRef parHier4Bez As String,
                                ByRef parnHierLos As Integer, ByRef parnHierBT As Integer,
                                ByRef parnHierLB As Integer, ByRef parnHierUT As Integer,
                                ByVal parPositionenCollection As Collection,
                                ByVal parErstellePosFuerLeereKGs As Boolean,
                                ByVal parMitUTs As Boolean,
                                ByRef parLosNrKannEingespartWerden As Boolean,
                                ByRef parBTNrKannEingespartWerden As Boolean,
                                ByVal parBTNeverEinsparen As Boolean,
                                ByVal parSeparator As String,
                                ByVal parTakeLBFromSepBisStufe As Integer,
                                ByVal parTakeUTFromSepAnzStufen As Integer,
                                ByVal parNachLBoderDIN As String) As String
        If IsDesignNET() = False Then On Error Resume Next
        'Schreibt die Struktur auf - bei SEPARATOR max. Length von LB 4 Stellen!

        Dim retMaske As String = ""
        ' A Nothing separator is treated as "", which selects the number-length rules below.
        If parSeparator Is Nothing Then parSeparator = ""

        Dim locPositionenCollection As Collection = parPositionenCollection
        Dim locAnzLose As Integer = 0
        Dim locAnzBT As Integer = 0
        ' Collection items cannot be changed in place, so each running maximum below is updated by
        ' Remove followed by Add under the same key.
        Dim locAnzBTProLos As New Collection        'Key: BT-Nr - value - Anz Bauteile
        Dim locStellenAnz As New Collection 'Key: "LOS","BT","LB","POS" Value - Anzahl der Stellen
        locStellenAnz.Add(Item:=0, Key:="LOS")
        locStellenAnz.Add(Item:=0, Key:="BT")
        locStellenAnz.Add(Item:=0, Key:="LB")
        locStellenAnz.Add(Item:=0, Key:="POS")

        ' Widths are the longest Nr of each kind among the passed details; only positions and
        ' sub-element positions set the position and LB widths.
        For Each kobkbnetDetail As cKoBKBNetDetail In locPositionenCollection
            Dim bpStellen As Integer = kobkbnetDetail.Nr.Length
            Dim bpLBStellen As Integer
            If kobkbnetDetail.LBNr Is Nothing = True Then
                bpLBStellen = 0
            Else
                bpLBStellen = kobkbnetDetail.LBNr.Length
            End If
            ' Reads the form's checkbox directly: with LB numbers taken from positions, a
            ' non-empty getLBNr result replaces the LBNr length.
            If chkPositionsLBNrAlsHiererchie.Checked = True Then
                Dim bpLBNr As String = getLBNr(kobkbnetDetail)
                Dim bpLBStellenPos As Integer
                If bpLBNr Is Nothing = True Then
                    bpLBStellenPos = 0
                Else
                    bpLBStellenPos = bpLBNr.Length
                End If
                If bpLBStellenPos > 0 Then
                    bpLBStellen = bpLBStellenPos
                End If
            End If

            If kobkbnetDetail.Kennung = "LOSNR" Then
                locAnzLose += 1
                If bpStellen > CInt(locStellenAnz.Item("LOS")) Then
                    locStellenAnz.Remove("LOS")
                    locStellenAnz.Add(Item:=bpStellen, Key:="LOS")
                End If
            End If
            If kobkbnetDetail.Kennung = "BAUNR" Then
                ' Parts are counted per upper-case part number over all lots, so part "02" in two
                ' lots gives a count of 2 for key "02"; the lot flag below reads these counts.
                If locAnzBTProLos.Contains(Key:=kobkbnetDetail.Nr.ToUpper) Then
                    Dim value As Integer = locAnzBTProLos.Item(Key:=kobkbnetDetail.Nr.ToUpper)
                    value += 1
                    locAnzBTProLos.Remove(Key:=kobkbnetDetail.Nr.ToUpper)
                    locAnzBTProLos.Add(Item:=value, Key:=kobkbnetDetail.Nr.ToUpper)
                Else
                    Dim firstValue As Integer = 1
                    locAnzBTProLos.Add(Item:=firstValue, Key:=kobkbnetDetail.Nr.ToUpper)
                End If
                locAnzBT += 1
                If bpStellen > CInt(locStellenAnz.Item("BT")) Then
                    locStellenAnz.Remove("BT")
                    locStellenAnz.Add(Item:=bpStellen, Key:="BT")
                End If
            End If

            If kobkbnetDetail.DetailIsPOSITION = True Or
               kobkbnetDetail.DetailIsSUBELE_POSITION = True Then
                If bpStellen > CInt(locStellenAnz.Item("POS")) Then
                    locStellenAnz.Remove("POS")
                    locStellenAnz.Add(Item:=bpStellen, Key:="POS")
                End If
                If bpLBStellen > CInt(locStellenAnz.Item("LB")) Then
                    locStellenAnz.Remove("LB")
                    locStellenAnz.Add(Item:=bpLBStellen, Key:="LB")
                End If
            End If
        Next

        ' Levels are numbered in the order they are added, starting at 1, and the slots are filled
        ' in the same order, so slot n always describes level n.
        Dim bpLevel As Byte = 1
        If CInt(locStellenAnz.Item("LOS")) > 0 Then
            parHier1Len = locStellenAnz.Item("LOS")
            parHier1Bez = "LOS"
            retMaske &= DuplicateString(bpLevel.ToString, locStellenAnz.Item("LOS"))
            parnHierLos = bpLevel
            bpLevel += 1
        End If
        ' The part level takes slot 1 when there is no lot level, otherwise slot 2.
        If CInt(locStellenAnz.Item("BT")) > 0 Then
            If parHier1Len = 0 Then
                parHier1Len = locStellenAnz.Item("BT")
                parHier1Bez = "BT"
            Else
                parHier2Len = locStellenAnz.Item("BT")
                parHier2Bez = "BT"
            End If
            retMaske &= DuplicateString(bpLevel.ToString, locStellenAnz.Item("BT"))
            parnHierBT = bpLevel
            bpLevel += 1
        End If
        ' This branch builds the LB level from the KG rows: it runs when erstelleLV asks for it
        ' (it passes Not bLBAusPosition) or when no position has an LB number. The width is at
        ' least 3.
        If parErstellePosFuerLeereKGs = True Or CInt(locStellenAnz.Item("LB")) = 0 Then
            'die DIN-NR bestimmen
            Dim bpAnlStLbStellen As Integer = locStellenAnz.Item("LB")
            If bpAnlStLbStellen = 0 Then
                bpAnlStLbStellen = 3
            End If
            ' Without a separator, the KG numbers widen the LB level only when subtitles are off
            ' and the mode is neither "$_ELEMENTE_$" nor "LB". Example: KG "3311" without
            ' subtitles gives width 4; with subtitles the width stays 3 and "1" becomes the
            ' subtitle.
            If (parMitUTs = False Or parSeparator <> "") And parNachLBoderDIN <> "$_ELEMENTE_$" And parNachLBoderDIN <> "LB" Then
                For Each kobkbnetDetail As cKoBKBNetDetail In locPositionenCollection
                    If kobkbnetDetail.Kennung = "DINNR" Then
                        If parSeparator <> "" Then
                            Dim bpDinBereich As String = FunktionenNET.GetSeparatorTeil(kobkbnetDetail.Nr, parSeparator, parTakeLBFromSepBisStufe, 1, False)
                            If bpDinBereich.Length > bpAnlStLbStellen Then
                                bpAnlStLbStellen = bpDinBereich.Length
                            End If
                        Else
                            If kobkbnetDetail.Nr.Length > bpAnlStLbStellen Then
                                bpAnlStLbStellen = kobkbnetDetail.Nr.Length
                            End If
                        End If
                    End If
                Next
            Else
                bpAnlStLbStellen = 3
            End If
            If parHier1Len = 0 Then
                parHier1Len = bpAnlStLbStellen
                parHier1Bez = "LB"
            ElseIf parHier2Len = 0 Then
                parHier2Len = bpAnlStLbStellen
                parHier2Bez = "LB"
            Else
                parHier3Len = bpAnlStLbStellen
                parHier3Bez = "LB"
            End If
            retMaske &= DuplicateString(bpLevel.ToString, bpAnlStLbStellen)
            parnHierLB = bpLevel
            bpLevel += 1

            ' The subtitle level takes what follows the LB part of each KG number; its width is
            ' the longest such part.
            If parMitUTs = True Then
                Dim maxANzStellenUntertitel As Integer = 0
                For Each kobkbnetDetail As cKoBKBNetDetail In locPositionenCollection
                    If kobkbnetDetail.Kennung = "DINNR" Then
                        Dim bpAnzStellen As Integer = 0
                        Dim bpNrToCount As String = kobkbnetDetail.Nr
                        ' With a separator the stages after parTakeLBFromSepBisStufe are taken;
                        ' without one, the letters and digits after the third character. Example:
                        ' "330.10" without separator leaves ".10", counted as "10", width 2.
                        If FunktionenNET.GetSeparatorStufe(kobkbnetDetail.Nr, parSeparator) > parTakeLBFromSepBisStufe And parSeparator <> "" Then
                            bpNrToCount = FunktionenNET.GetSeparatorTeil(kobkbnetDetail.Nr, parSeparator, parTakeUTFromSepAnzStufen, parTakeLBFromSepBisStufe + 1, False)
                            bpAnzStellen = bpNrToCount.Length
                        ElseIf kobkbnetDetail.Nr.Length > 3 And parSeparator = "" Then
                            bpNrToCount = bpNrToCount.Substring(3)
                            Dim bpMyNumber As String = ""
                            For Each c As Char In bpNrToCount
                                If Char.IsLetterOrDigit(c) = True Then
                                    bpMyNumber &= c
                                End If
                            Next
                            bpAnzStellen = bpMyNumber.Length
                        End If

                        If bpAnzStellen > maxANzStellenUntertitel Then
                            maxANzStellenUntertitel = bpAnzStellen
                        End If
                    End If
                Next

                If maxANzStellenUntertitel > 0 Then
                    ' Subtitle widths are capped at 2 without a separator, and at 5 with one when
                    ' more than one stage is taken.
                    If maxANzStellenUntertitel > 2 And parSeparator = "" Then
                        maxANzStellenUntertitel = 2
                    ElseIf maxANzStellenUntertitel > 5 And parSeparator <> "" Then
                        If parTakeUTFromSepAnzStufen > 1 Then
                            maxANzStellenUntertitel = 5
                        End If
                    End If

                    If parHier1Len = 0 Then
                        parHier1Len = maxANzStellenUntertitel
                        parHier1Bez = "UT"
                    ElseIf parHier2Len = 0 Then
                        parHier2Len = maxANzStellenUntertitel
                        parHier2Bez = "UT"
                    ElseIf parHier3Len = 0 Then
                        parHier3Len = maxANzStellenUntertitel
                        parHier3Bez = "UT"
                    Else
                        parHier4Len = maxANzStellenUntertitel
                        parHier4Bez = "UT"
                    End If

                    retMaske &= DuplicateString(bpLevel.ToString, maxANzStellenUntertitel)
                    parnHierUT = bpLevel
                    bpLevel += 1
                End If
            End If
        ElseIf CInt(locStellenAnz.Item("LB")) > 0 Then
            ' Otherwise the LB level uses the widest LB number among the positions.
            If parHier1Len = 0 Then
                parHier1Len = locStellenAnz.Item("LB")
                parHier1Bez = "LB"
            ElseIf parHier2Len = 0 Then
                parHier2Len = locStellenAnz.Item("LB")
                parHier2Bez = "LB"
            Else
                parHier3Len = locStellenAnz.Item("LB")
                parHier3Bez = "LB"
            End If
            retMaske &= DuplicateString(bpLevel.ToString, locStellenAnz.Item("LB"))
            parnHierLB = bpLevel
            bpLevel += 1
        End If
        ' The position part is the widest position number, but 4 when there are no positions or
        ' any is longer than 4. Example: longest number "12" gives "PP".
        If CInt(locStellenAnz.Item("POS")) > 4 Or CInt(locStellenAnz.Item("POS")) = 0 Then
            retMaske &= DuplicateString("P", 4)
        Else
            retMaske &= DuplicateString("P", locStellenAnz.Item("POS"))
        End If
        ' The mask never exceeds 15 characters; longer ones lose characters from the end.
        If retMaske.Length > 15 Then
            retMaske = retMaske.Substring(0, 15)
        End If

        parLosNrKannEingespartWerden = False
        parBTNrKannEingespartWerden = False

        ' One lot needs no number of its own. With several lots the lot number can still go when
        ' there are parts and every part number occurs only once, because the part number alone
        ' then identifies the place; lots without parts keep it.
        If locAnzLose = 1 Then
            parLosNrKannEingespartWerden = True
        ElseIf locAnzLose > 1 Then
            parLosNrKannEingespartWerden = False
            If locAnzBT > 0 Then
                parLosNrKannEingespartWerden = True
                For Each anz As Integer In locAnzBTProLos
                    If anz > 1 Then
                        parLosNrKannEingespartWerden = False
                        Exit For
                    End If
                Next
            End If
        End If
        ' A part number can go only when there is exactly one part and the caller allows it.
        If locAnzBT = 1 And parBTNeverEinsparen = False Then
            parBTNrKannEingespartWerden = True
        Else
            parBTNrKannEingespartWerden = False
        End If

        Return retMaske
    End Function

    ''' <summary>
    ''' Concatenates the text parHowManyTimes times, e.g. ("2", 3) gives "222"; 0 or less gives "".
    ''' </summary>
    Private Function DuplicateString(ByVal parStrToDuplicate As String, ByVal parHowManyTimes As Integer) As String
        DuplicateString = ""
        For i As Integer = 1 To parHowManyTimes
            DuplicateString &= parStrToDuplicate
        Next
    End Function

    ''' <summary>
    ''' Writes the bytes to parFileName, replacing an existing file. A Nothing array writes nothing
    ''' and still returns True; any exception shows a message and returns False.
    ''' </summary>
    Private Function byteArrayToFile(ByVal parByteArray() As Byte, ByVal parFileName As String) As Boolean
        Try
            If Not parByteArray Is Nothing Then
                Dim ms As New MemoryStream(parByteArray)
                Dim fs As New FileStream(parFileName, FileMode.Create, FileAccess.Write)
                ms.WriteTo(fs)
                fs.Close()
                ms.Close()
            End If
        Catch

            MsgBox("Fehler aufgetreten beim Erzeugen der Datei: '" & parFileName & "' aus einem ByteArray.", MsgBoxStyle.Information, "Function: byteArrayToFile")
            Return False
        End Try

        Return True
    End Function

    Private Sub btnLVErstellen_Click(sender As System.Object, e As System.EventArgs) Handles btnLVErstellen.Click
        ' The error handler is armed only outside the design and development environments; there,
        ' errors are raised where they occur.
        If IsDesignNET() = True OrElse bIstEntwicklungNET() Then
        Else
            On Error GoTo err_LVErstellen
        End If
        Dim fehlermeldung As String = ""
        Dim counterFuerFehlerAnz As Integer = 0
        Dim sAktion As String = "LbInhalt.bp3db"
        Dim baseLBTabelle As New cBaseLBTabelle
        Dim lErrNr As Integer
        Dim sErr As String
        Dim sZusatz As String

        ' The LB content database is created from its structure file if absent, then all its rows
        ' are read into locResultColcBaseLBTabelle, which getLBBez and getLBBezFromLBInhalt need
        ' later in erstelleLV.
        If UexistNet(baseLBTabelle.FullDatabaseName, False, False) = False Then
            DateiVorhandenOrStruktur(baseLBTabelle.FullDatabaseName, "LbInhaltStruk.BP3LB")
        End If
        sAktion = "Open: " & baseLBTabelle.FullDatabaseName
        ' sAktion names the current step so the handler at err_LVErstellen can report where an
        ' error happened.
        locResultColcBaseLBTabelle = BPDBEngine.GetObjectResultList(baseLBTabelle.FullDatabaseName,
                                                                       GetType(cBaseLBTabelle),
                                                                       "",
                                                                       "",
                                                                       Nothing,
                                                                       Nothing)
        If locResultColcBaseLBTabelle Is Nothing Then
            locResultColcBaseLBTabelle = New List(Of SingleDBObj)
        End If


        sAktion = ""

        ' Unless "one LV per KG/LB" is visible and checked, a single LV is made from the typed
        ' number and name, with every filter as shown in the dialog. Only this path passes
        ' chbAvaStarten to erstelleLV.
        If Not (chkOneLVproKG.Visible = True And chkOneLVproKG.Checked = True) Then
            If txtLVNr.Text.Trim = "" Then
                MsgBox(Trt("Sie müssen eine LV-Nr eingeben!"), MsgBoxStyle.Information, Trt("LV-Nr fehlt"))
                txtLVNr.Focus()
                Exit Sub
            End If
            If txtLVBez.Text.Trim = "" Then
                MsgBox(Trt("Sie müssen eine LV-Bezeichnung eingeben!"), MsgBoxStyle.Information, Trt("LV-Nr fehlt"))
                txtLVBez.Focus()
                Exit Sub
            End If
            sAktion = "ErstelleLV"
            erstelleLV(clsKoBKBNet2LV, txtLVNr.Text, txtLVBez.Text, txtLose.Text, txtBTs.Text,
                txtLBs.Text, chbAvaStarten.Checked, False)
        ElseIf clsKoBKBNet2LV.IsSchaetzungNachELEMENTE Then
            'für jeden LB ein LV erstellen
            sAktion = "Zl.100"
            ' Element estimates get one LV per LB; the LB tree supplies the names and IDs.
            Dim nachLBoderDIN As String = "LB"
            Dim lBDINBtItems = New cKoKostenGrpHead
            lBDINBtItems.Name = nachLBoderDIN
            '...vorhandenen Tree KGs oder LBs
            lBDINBtItems.Laden()
            sAktion = "Zl.200"

            ' With no LB chosen, the list is derived from the positions: each position adds its
            ' LBNr if the LB tree knows it (Tag gets the tree ID) and the part of its LB database
            ' name before the first "_" (Tag gets -1, -2 and so on). Entries are wrapped as ",nr,"
            ' so Contains matches whole numbers only.
            If txtLBs.Tag.ToString = "" Then        'die ID der gewählten Objekte
                txtLBs.Text = ""
                Dim bauteilNrZaehler As Integer = -1
                For Each kokombnetDetail As cKoBKBNetDetail In lvPositionenCollection
                    If kokombnetDetail.DetailIsPOSITION = True OrElse kokombnetDetail.DetailIsSUBELE_POSITION = True Then
                        Dim bpPosLB As String = ""
                        Dim bpPosDBName As String = ""
                        Dim lbDBname As String = kokombnetDetail.GetLBDBNameOhneExtFromTextquelle()
                        If Not IsDBNull(kokombnetDetail.LBNr) OrElse kokombnetDetail.LBNr Is Nothing = False Then
                            bpPosLB = kokombnetDetail.LBNr
                        End If
                        If lbDBname Is Nothing = False Then
                            If lbDBname.Contains("_") = True Then
                                Dim separatorPos As Integer = lbDBname.IndexOf("_"c)
                                bpPosDBName = lbDBname
                            End If
                        End If
                        Dim lbFound As Boolean = False
                        Dim lbToAdd As String = ""
                        Dim lbToAddRef As Integer = 0
                        For Each lBDINBtItem As cKoKostenGrpDetail In lBDINBtItems.KoKostenGrpDetailCol
                            If lBDINBtItem.DINNummer = bpPosLB Then
                                lbFound = True
                                lbToAdd = lBDINBtItem.DINNummer
                                lbToAddRef = lBDINBtItem.ID
                                Exit For
                            End If
                        Next
                        If lbFound = True Then
                            If txtLBs.Text.Contains("," & lbToAdd & ",") = False Then
                                txtLBs.Text &= "," & lbToAdd & ","
                                txtLBs.Tag = txtLBs.Tag.ToString & "," & lbToAddRef.ToString & ","
                            End If
                        End If
                        lbFound = False
                        ' The database-name part only counts when the underscore is neither the
                        ' first nor the last character, so "_x" and "012_" add nothing.
                        If bpPosDBName <> "" Then
                            Dim sepPosTakeLB As Integer = bpPosDBName.IndexOf("_"c)
                            If sepPosTakeLB > 0 AndAlso sepPosTakeLB < bpPosDBName.Length - 1 Then
                                lbFound = True
                                lbToAdd = bpPosDBName.Substring(0, sepPosTakeLB)
                                lbToAddRef = bauteilNrZaehler
                                bauteilNrZaehler -= 1
                            End If
                        End If
                        ' Text and Tag are appended together and only for a new number, so the
                        ' n-th number and the n-th ID always belong together.
                        If lbFound = True And txtLBs.Text.Contains("," & lbToAdd & ",") = False Then
                            txtLBs.Text &= "," & lbToAdd & ","
                            txtLBs.Tag = txtLBs.Tag.ToString & "," & lbToAddRef.ToString & ","
                        End If

                    End If
                Next
                sAktion = "Zl.300"
                ' Clean-up of the wrapped lists, e.g. ",010,,020," becomes ",010,020," and then
                ' "010,020"; the same is done to the Tag.
                txtLBs.Text = txtLBs.Text.Replace(",,", ",")
                If txtLBs.Text.StartsWith(",") Then
                    txtLBs.Text = txtLBs.Text.Substring(1)
                End If
                If txtLBs.Text.EndsWith(",") Then
                    txtLBs.Text = txtLBs.Text.Substring(0, txtLBs.Text.Length - 1)
                End If

                txtLBs.Tag = txtLBs.Tag.ToString.Replace(",,", ",")
                If txtLBs.Tag.ToString.StartsWith(",") Then
                    txtLBs.Tag = txtLBs.Tag.ToString.Substring(1)
                End If
                If txtLBs.Tag.ToString.EndsWith(",") Then
                    txtLBs.Tag = txtLBs.Tag.ToString.Substring(0, txtLBs.Tag.ToString.Length - 1)
                End If
            End If
            sAktion = "Zl.400"
            ' Numbers and IDs are split in parallel; the numbers are sorted, and each sorted
            ' number finds its position in the unsorted list to fetch its ID. Example: Text
            ' "020,010" and Tag "-1,7": "010" comes first, stands at index 1 and gets ID "7".
            If txtLBs.Tag.ToString <> "" Then 'Die LB-Ids alle gewählten LBs
                Dim s_sBTIDs As String = Replace(txtLBs.Tag.ToString, " ", "")
                Dim sBTIDs() As String = s_sBTIDs.Split(New Char() {CChar(",")})

                Dim s_sBTs As String = Replace(txtLBs.Text.ToString, " ", "")
                Dim sBTs() As String = s_sBTs.Split(New Char() {CChar(",")})

                Dim sBTsSorted() As String = s_sBTs.Split(New Char() {CChar(",")})
                Array.Sort(sBTsSorted)
                sAktion = "Zl.500"
                For Each sBT As String In sBTsSorted    'Die LBNrn in alphabetischer Reihenfolge

                    Dim sZwi As String = ""
                    Dim sBTID As Integer = 0
                    Dim iZwi As Integer = -1
                    For Each s In sBTs      'alle gewählten Lbs nach LBNr durchgehen
                        iZwi += 1
                        If sBT.Trim = s.Trim Then
                            sZwi = sBTIDs(iZwi)
                            If Integer.TryParse(sZwi, sBTID) = False Then
                                sBTID = 0
                            End If
                            Exit For
                        End If
                    Next
                    Dim locAnlageLv As Boolean = False
                    ' Each LB becomes an LV with the LB number as LV number. The name comes from
                    ' the LB tree, else from the LB table list by prefix "nr_", which can also
                    ' give "".
                    txtLVNr.Text = sBT
                    txtLVBez.Text = Trt("LB-Bezeichnung")
                    Dim lbInhaltStrukNamenGefunden As Boolean = False
                    For Each lBDINBtItem As cKoKostenGrpDetail In lBDINBtItems.KoKostenGrpDetailCol  'Den Text zu jeder LB-Nr aus Tree holen, wenn Text vorhanden
                        If lBDINBtItem.DINNummer.Trim = sBT.Trim Then
                            txtLVBez.Text = lBDINBtItem.Bezeichnung.Trim
                            lbInhaltStrukNamenGefunden = True
                            Exit For
                        End If
                    Next
                    If lbInhaltStrukNamenGefunden = False Then
                        Dim lbDBnameOhneExt As String = sBT.Trim & "_"
                        txtLVBez.Text = getLBBezFromLBInhalt(lbDBnameOhneExt)
                    End If

                    ' Text and Tag are narrowed to this one LB, so erstelleLV's LB filter takes
                    ' only its positions; after the loop they hold the last LB. AVA is not started
                    ' per LV.
                    txtLBs.Tag = sZwi
                    txtLBs.Text = sBT

                    sAktion = "Zl.600"
                    erstelleLV(clsKoBKBNet2LV, txtLVNr.Text, txtLVBez.Text, txtLose.Text, txtBTs.Text,
                        txtLBs.Text, locAnlageLv, True)
                Next
            End If
        Else
            ' KG mode: one LV per chosen KG, with the tree named by the estimate's NachLBoderDIN.
            sAktion = "Zl.700"

            Dim nachLBoderDIN As String = clsKoBKBNet2LV.NachLBoderDIN
            Dim dINBtItems = New cKoKostenGrpHead
            dINBtItems.Name = nachLBoderDIN
            dINBtItems.Laden()
            ' With no KG chosen the list is derived from the estimate.
            If txtKGs.Tag.ToString = "" Then        'die ID der gewählten Objekte
                txtKGs.Text = ""
                For Each kobkbnetDetail As cKoBKBNetDetail In lvPositionenCollection
                    ' AndAlso binds tighter than OrElse: a KG row qualifies by its own estimate
                    ' (not computed, not 0); a free or sub-element position qualifies by itself
                    ' and stands for the nearest KG above it.
                    If kobkbnetDetail.Kennung = "DINNR" AndAlso kobkbnetDetail.GPSchaetzErrechnet = False AndAlso kobkbnetDetail.GPSchaetz <> 0 OrElse
                        (kobkbnetDetail.Kennung = "FRENR" OrElse kobkbnetDetail.DetailIsSUBELE_POSITION = True) Then
                        Dim sNr As String = kobkbnetDetail.Nr
                        ' Walks up to the nearest KG row; a position with no KG above is skipped.
                        If kobkbnetDetail.Kennung = "FRENR" OrElse kobkbnetDetail.DetailIsSUBELE_POSITION = True Then
                            Dim locPos As cKoBKBNetDetail
                            Dim koBKBNet As cKoBKBNet = kobkbnetDetail.KoBKBNetParent
                            locPos = koBKBNet.GetParent(kobkbnetDetail)
                            Do While locPos Is Nothing = False
                                If locPos.Kennung = "DINNR" Then
                                    Exit Do
                                End If
                                locPos = koBKBNet.GetParent(locPos)
                            Loop
                            If locPos Is Nothing = True Then
                                Continue For
                            End If
                            sNr = locPos.Nr
                        End If
                        Dim kgFound As Boolean = False
                        Dim kgToAdd As String = ""
                        Dim kgToAddRef As Integer = 0
                        For Each kGItem As cKoKostenGrpDetail In dINBtItems.KoKostenGrpDetailCol
                            If kGItem.DINNummer = sNr Then
                                kgFound = True
                                kgToAdd = kGItem.DINNummer
                                kgToAddRef = kGItem.ID
                                Exit For
                            End If
                        Next
                        ' As with the LBs, a number is added to Text and its ID to Tag only
                        ' together and only once.
                        If kgFound = True And txtKGs.Text.Contains("," & kgToAdd & ",") = False Then
                            txtKGs.Text &= "," & kgToAdd & ","
                            txtKGs.Tag = txtKGs.Tag.ToString & "," & kgToAddRef.ToString & ","
                        End If
                    End If
                Next
                sAktion = "Zl.800"

                txtKGs.Text = txtKGs.Text.Replace(",,", ",")
                If txtKGs.Text.StartsWith(",") Then
                    txtKGs.Text = txtKGs.Text.Substring(1)
                End If
                If txtKGs.Text.EndsWith(",") Then
                    txtKGs.Text = txtKGs.Text.Substring(0, txtKGs.Text.Length - 1)
                End If

                txtKGs.Tag = txtKGs.Tag.ToString.Replace(",,", ",")
                If txtKGs.Tag.ToString.StartsWith(",") Then
                    txtKGs.Tag = txtKGs.Tag.ToString.Substring(1)
                End If
                If txtKGs.Tag.ToString.EndsWith(",") Then
                    txtKGs.Tag = txtKGs.Tag.ToString.Substring(0, txtKGs.Tag.ToString.Length - 1)
                End If
            End If
            ' Chosen KGs that lie below another chosen KG are dropped, so each LV is made for the
            ' top KG only; erstelleLV's imKG still takes the positions of its sub-KGs.
            If txtKGs.Tag.ToString <> "" Then 'Die KG-Ids
                sAktion = "Zl.900"
                Dim s_sBTs As String = txtKGs.Text.ToString
                s_sBTs = s_sBTs.Replace(" ", "")
                Dim s_sBTIds As String = txtKGs.Tag.ToString
                s_sBTIds = s_sBTIds.Replace(" ", "")
                Dim sBTIDs() As String = s_sBTIds.ToString.Split(New Char() {CChar(",")})
                Dim sBTs() As String = s_sBTs.ToString.Split(New Char() {CChar(",")})

                ' Wrapping in commas lets Replace remove whole entries: ",300,330," minus ",330,"
                ' becomes ",300,", and ",33," cannot match inside ",330,".
                s_sBTs = "," & s_sBTs & "," 'Hilfsstring machen, um Trefferposition zu finden.
                s_sBTIds = "," & s_sBTIds & "," 'Hilfsstring machen, um Trefferposition zu finden.
                For Each sBT As String In sBTs
                    ' For each chosen KG, everything getAllChildsKostenGrpDetailRekursiv collects
                    ' for its tree node (key "D" & ID) is cut from both the number list and the ID
                    ' list.
                    Dim zuEntfernenderBtItem As cKoKostenGrpDetail = dINBtItems.GetDetailByNumber(sBT)
                    Dim rettbcBtItemColl As New Collection
                    Dim rettbcToRemove As TreeNode = dINBtItems.TvDetailTree.Nodes.Find(key:="D" & zuEntfernenderBtItem.ID, searchAllChildren:=True)(0)
                    dINBtItems.getAllChildsKostenGrpDetailRekursiv(rettbcToRemove, rettbcBtItemColl)
                    For Each iRem As cKoKostenGrpDetail In rettbcBtItemColl
                        Dim iRemAusStr As String = "," & iRem.DINNummer & ","
                        Dim iRemAusID As String = "," & iRem.ID.ToString & ","

                        s_sBTs = s_sBTs.Replace(iRemAusStr, ",")
                        s_sBTIds = s_sBTIds.Replace(iRemAusID, ",")
                    Next
                Next
                If s_sBTs.StartsWith(",") Then
                    s_sBTs = s_sBTs.Substring(1)
                End If
                If s_sBTs.EndsWith(",") Then
                    s_sBTs = s_sBTs.Substring(0, s_sBTs.Length - 1)
                End If
                If s_sBTIds.StartsWith(",") Then
                    s_sBTIds = s_sBTIds.Substring(1)
                End If
                If s_sBTIds.EndsWith(",") Then
                    s_sBTIds = s_sBTIds.Substring(0, s_sBTIds.Length - 1)
                End If
                txtKGs.Text = s_sBTs
                txtKGs.Tag = s_sBTIds
            End If
            sAktion = "Zl.1000"
            ' Walks the estimate's details in their own order, so LVs are made in tree order, not
            ' in the order of the list.
            If txtKGs.Tag.ToString <> "" Then 'Die KG-Ids
                Dim s_sBTIDs As String = Replace(txtKGs.Tag.ToString, " ", "")
                Dim sBTIDs() As String = s_sBTIDs.Split(New Char() {CChar(",")})

                Dim s_sBTs As String = Replace(txtKGs.Text.ToString, " ", "")
                Dim sBTs() As String = s_sBTs.Split(New Char() {CChar(",")})

                Dim alleLvHierachyKGsOhneAnlage As Boolean = False
                Dim alleLvHierachyKGsOhneAnlageText As String = ""
                For Each kobkbnetDetail As cKoBKBNetDetail In lvPositionenCollection
                    sAktion = "Zl.1100"
                    Dim retnKGText As String = ""
                    Dim nrToFindInSBTs As String = "," & kobkbnetDetail.Nr & ","

                    ' alleLvHierachyKGsOhneAnlageText remembers the numbers already handled, so a
                    ' KG number that occurs in several places of the estimate gives only one LV; k
                    ' is the index into the parallel ID list.
                    If kobkbnetDetail.Kennung = "DINNR" And alleLvHierachyKGsOhneAnlageText.Contains(nrToFindInSBTs) = False Then

                        Dim anzuBt As Boolean = False
                        kobkbnetDetail.Pfad.Trim()
                        Dim k As Integer = 0
                        For Each s In sBTs      'alle gewählten KGs nach DINNR durchgehen
                            If kobkbnetDetail.Nr = s.Trim Then
                                retnKGText = sBTIDs(k)
                                alleLvHierachyKGsOhneAnlageText &= nrToFindInSBTs
                                anzuBt = True
                                Exit For
                            End If
                            k += 1
                        Next
                        alleLvHierachyKGsOhneAnlage = anzuBt
                    Else
                        alleLvHierachyKGsOhneAnlage = False
                    End If
                    ' LV number and name come from the KG row; txtKGs is narrowed to this KG
                    ' because erstelleLV reads its KG filter from txtKGs.Text.
                    If alleLvHierachyKGsOhneAnlage = True Then
                        Dim bpLvAnlage As Boolean = False
                        txtLVNr.Text = kobkbnetDetail.Nr
                        txtLVBez.Text = kobkbnetDetail.Bezeichnung

                        txtKGs.Tag = retnKGText
                        txtKGs.Text = kobkbnetDetail.Nr
                        sAktion = "Zl.1200"
                        erstelleLV(clsKoBKBNet2LV, txtLVNr.Text, txtLVBez.Text, txtLose.Text, txtBTs.Text,
                            txtLBs.Text, bpLvAnlage, True)
                    End If
                Next
            End If
        End If

        sAktion = "Zl.1300"
        ' After all LVs a message is posted for the project: "KPL2LVSTART" and a start of ava.exe
        ' only in the one-per-entry modes with chbAvaStarten checked, "KPL2LV" otherwise. The
        ' single-LV path already started AVA inside erstelleLV.
        If chbAvaStarten.Checked = True And (chkOneLVproKG.Visible = True And chkOneLVproKG.Checked = True) Then
            sAktion = "Zl.1400"

            Dim c1bp_Post As bp_Runtime.bp_Post
            c1bp_Post = New bp_Runtime.bp_Post
            c1bp_Post.PostSend(bp_Runtime.enumPOST_SenderType.bp_Post_SenderType_nicht_MODUL,
                         "KOSNET",
                         0,
                         bp_Runtime.enumPOST_ReceiverType.bp_Post_ReceiverType_PROJEKT_LvInDB,
                         "LV",
                         0,
                         bp_Runtime.enumPOST_MessageType.bp_Message_PRG_START_But_Already_Running_Stop_Do_Nothing,
                         0,
                         False,
                         clsKoBKBNet2LV.KoProjektParent.ProNr,
                         "",
                         "KPL2LVSTART",
                         bp_Runtime.enumCLIP_StorageArea.bp_StorageAreaClipboard,
                         False,
                         False)
            ' The post object is released explicitly when it is a COM object.
            If Not c1bp_Post Is Nothing Then
                If Runtime.InteropServices.Marshal.IsComObject(c1bp_Post) Then Runtime.InteropServices.Marshal.ReleaseComObject(c1bp_Post)
                c1bp_Post = Nothing
            End If
            Dim sAvaExeName As String = WinPfad("PROGRAMM", False) & "ava.exe"
            Dim sCommandLine As String = "1" & " " & clsKoBKBNet2LV.KoProjektParent.ProNr
            Dim processStartInfo As New ProcessStartInfo(sAvaExeName, sCommandLine)
            processStartInfo.UseShellExecute = True
            Process.Start(processStartInfo)
        Else
            sAktion = "Zl.1500"
            Dim c1bp_Post As bp_Runtime.bp_Post = New bp_Runtime.bp_Post
            c1bp_Post.PostSend(bp_Runtime.enumPOST_SenderType.bp_Post_SenderType_nicht_MODUL,
                                     "KOSNET",
                                     0,
                                     bp_Runtime.enumPOST_ReceiverType.bp_Post_ReceiverType_PROJEKT_LvInDB,
                                     "LV",
                                     0,
                                     bp_Runtime.enumPOST_MessageType.bp_Message_PRG_START_But_Already_Running_Stop_Do_Nothing,
                                     0,
                                     False,
                                     clsKoBKBNet2LV.KoProjektParent.ProNr,
                                     "",
                                     "KPL2LV",
                                     bp_Runtime.enumCLIP_StorageArea.bp_StorageAreaClipboard,
                                     False,
                                     False)
            If Not c1bp_Post Is Nothing Then
                If Runtime.InteropServices.Marshal.IsComObject(c1bp_Post) Then Runtime.InteropServices.Marshal.ReleaseComObject(c1bp_Post)
                c1bp_Post = Nothing
            End If
        End If
        ' Reached only when no step was cancelled in the error dialog; the flag is read after the
        ' form closes.
        bLVErstellt = True

        Me.Close()
        Exit Sub
err_LVErstellen:
        lErrNr = Err().Number
        sErr = Err().Description

        ' An error with the same message as the last one shown raises the counter. While the
        ' counter stays below 200, that failing statement is skipped with no message. Any other
        ' error, and such repeats from the 200th on, show the dialog below.
        If fehlermeldung = Trt("Fehler") & ": " & lErrNr & "   " & sErr & vbLf & Trt("LV erstellen") Then
            counterFuerFehlerAnz += 1
            If counterFuerFehlerAnz < 200 Then
                Resume Next
            End If
        End If
        ' The message text is kept so that the next error can be compared with it by the check
        ' above.
        fehlermeldung = lErrNr & "   " & sErr
        fehlermeldung = Trt("Fehler") & ": " & fehlermeldung & vbLf & Trt("LV erstellen")
        counterFuerFehlerAnz += 1
        sZusatz = fehlermeldung
        ' The step marker (e.g. "Zl.600") is added to the shown message.
        If sAktion <> "" Then
            sZusatz = sZusatz & (vbLf & "in " & sAktion)
        End If
        ' Retry re-runs the failing statement only for the first error shown; later Retry answers
        ' continue with the next statement. Cancel leaves the handler at End Sub, so the form
        ' stays open and bLVErstellt keeps its value.
        If MsgBox(sZusatz, vbExclamation + vbRetryCancel + vbSystemModal + vbApplicationModal, Title:=Nothing) = vbRetry Then
            If counterFuerFehlerAnz = 1 Then Resume

            Resume Next
        End If
    End Sub

    Private Sub btnAbbruch_Click(sender As System.Object, e As System.EventArgs) Handles btnAbbruch.Click
        ' Closing by Cancel reports that no LV was made.
        bLVErstellt = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Offers the project's existing LV headers, sorted by LVNr and keyed "I" &amp; ID, and copies
    ''' number and name of the chosen one into the dialog.
    ''' </summary>
    Private Sub btnLVAuswahl_Click(sender As System.Object, e As System.EventArgs) Handles btnLVAuswahl.Click
        If IsDesignNET() = False Then On Error Resume Next
        Dim destColl As New Collection
        Dim sWhere As String = "ProjektID = " & clsKoBKBNet2LV.KoProjektParent.ID
        Dim sOrder As String = "LVNr"
        Dim locBaseLVHeader As New cBaseLVHeader

        Dim locResultKpl As Collection = BPDBEngine.GetObjectResultColl(locBaseLVHeader.FullDatabaseName,
                                                               GetType(cBaseLVHeader),
                                                               sWhere,
                                                               sOrder,
                                                               Nothing,
                                                               Nothing)
        destColl.Clear()
        ' Headers with an ID of 0 or less are left out, so every key is a real header.
        For Each clsBaseLVHeader As cBaseLVHeader In locResultKpl
            If clsBaseLVHeader.ID > 0 Then
                destColl.Add(Item:=clsBaseLVHeader, Key:="I" & clsBaseLVHeader.ID)
            End If
        Next
        If destColl.Count = 0 Then
            MsgBox(Trt("Keine Daten gefunden") & "!", vbInformation Or vbSystemModal Or vbApplicationModal, Title:=Nothing)
            Exit Sub
        End If
        Dim frmAu As New frmAuswahl
        frmAu.typeOfObjects = GetType(cBaseLVHeader)
        frmAu.CollOfSingleDBObjects = destColl
        frmAu.ShowDialog()
        txtLVNr.Tag = frmAu.RetID

        ' Number and name change only when a header was chosen; txtLVNr.Tag always takes the
        ' returned ID.
        If frmAu.RetID > 0 Then
            txtLVNr.Text = CType(destColl.Item("I" & frmAu.RetID), cBaseLVHeader).LVNr
            txtLVBez.Text = CType(destColl.Item("I" & frmAu.RetID), cBaseLVHeader).LVBezeichnung
        End If
        frmAu.Dispose()

    End Sub

    ''' <summary>
    ''' Multi-select of lots among the estimate's LOSNR rows. The returned IDs go into txtLose.Tag;
    ''' the text lists their numbers, or Trt("ALLE") when nothing was chosen.
    ''' </summary>
    Private Sub btnLOSAuswahl_Click(sender As System.Object, e As System.EventArgs) Handles btnLOSAuswahl.Click
        Dim destColl As New Collection
        destColl.Clear()
        For Each kokombnetDetail As cKoBKBNetDetail In lvPositionenCollection
            If kokombnetDetail.ID > 0 AndAlso kokombnetDetail.Kennung = "LOSNR" Then
                destColl.Add(Item:=kokombnetDetail, Key:="I" & kokombnetDetail.ID)
            End If
        Next
        If destColl.Count <= 0 Then
            Exit Sub
        End If
        Dim frmAu As New frmAuswahl
        frmAu.typeOfObjects = GetType(cKoBKBNetDetail)
        frmAu.CollOfSingleDBObjects = destColl
        frmAu.bWithMultilineSelect = True
        frmAu.Text = Trt("Lose auswählen")
        frmAu.ShowDialog()
        txtLose.Tag = frmAu.RetIDs
        If frmAu.RetID > 0 Then
            txtLose.Text = ""

            Dim loseCollVal() As String = txtLose.Tag.ToString.Split(","c)
            For Each lose As String In loseCollVal
                ' Each returned ID is looked up with the same "I" & ID key used to fill the
                ' dialog. Example: "1, 2, " is trimmed to "1, 2," and the last comma is cut below,
                ' giving "1, 2".
                txtLose.Text &= CType(destColl.Item("I" & lose), cKoBKBNetDetail).Nr & ", "
            Next
        Else
            txtLose.Text = Trt("ALLE")
        End If
        frmAu.Dispose()
        txtLose.Text = txtLose.Text.Trim
        If txtLose.Text.EndsWith(",") Then
            txtLose.Text = txtLose.Text.Substring(0, txtLose.Text.Length - 1)
        End If

        ' The part choice is reset because it depends on the lots.
        txtBTs.Text = Trt("ALLE")
        txtBTs.Tag = ""
    End Sub

    ''' <summary>
    ''' Multi-select of parts, limited to the chosen lots. The dialog shows clones whose number is
    ''' "lot.part" (e.g. "1.02", or "02" when the lot number is blank), while destColl keeps the
    ''' originals for the lookups after the dialog.
    ''' </summary>
    Private Sub btnBTAuswahl_Click(sender As System.Object, e As System.EventArgs) Handles btnBTAuswahl.Click
        Dim destColl As New Collection
        Dim destCollOrJustWithKoDetail As New Collection
        destColl.Clear()
        For Each kokombnetDetail As cKoBKBNetDetail In lvPositionenCollection
            If kokombnetDetail.ID > 0 Then
                ' The ";" appended to the path lets the last path entry match "LOSNR__" & number &
                ' ";" like every other.
                Dim pfad As String = kokombnetDetail.Pfad & ";"
                If kokombnetDetail.Kennung = "BAUNR" Then
                    Dim linkBaut As Boolean = False
                    If txtLose.Text = Trt("ALLE") Then
                        linkBaut = True
                    Else
                        Dim bpLosSel As String() = txtLose.Text.Split(","c)
                        For Each losSel As String In bpLosSel
                            If pfad.Contains("LOSNR__" & losSel.Trim & ";") Then
                                linkBaut = True
                                Exit For
                            End If
                        Next
                    End If
                    If linkBaut = True Then
                        ' Only the clone gets the combined number, so the estimate's own part
                        ' keeps its Nr.
                        Dim copyDetail As cKoBKBNetDetail = DirectCast(kokombnetDetail.Clone, cKoBKBNetDetail)
                        If pfad.Contains("LOSNR__") Then
                            Dim trennerZwischenLosUndBt As String = "."
                            If clsKoBKBNet2LV.GetParent(kokombnetDetail).Nr.Trim = "" Then
                                trennerZwischenLosUndBt = ""
                            End If
                            copyDetail.Nr = clsKoBKBNet2LV.GetParent(kokombnetDetail).Nr & trennerZwischenLosUndBt & kokombnetDetail.Nr
                        End If
                        destColl.Add(Item:=kokombnetDetail, Key:="I" & kokombnetDetail.ID)
                        destCollOrJustWithKoDetail.Add(Item:=copyDetail, Key:="I" & copyDetail.ID)
                    End If
                End If
            End If
        Next
        If destColl.Count <= 0 Then
            Exit Sub
        End If
        Dim frmAu As New frmAuswahl
        frmAu.typeOfObjects = GetType(cKoBKBNetDetail)
        frmAu.CollOfSingleDBObjects = destCollOrJustWithKoDetail
        frmAu.bWithMultilineSelect = True
        frmAu.Text = Trt("Bauteile auswählen")
        frmAu.ShowDialog()
        txtBTs.Tag = frmAu.RetIDs
        If frmAu.RetID > 0 Then
            txtBTs.Text = ""

            Dim bauteileCollVal() As String = txtBTs.Tag.ToString.Split(","c)
            Dim locLoseAnzeigenColl As New Collection
            For Each locBauteil As String In bauteileCollVal
                Dim bauItem As cKoBKBNetDetail = CType(destColl.Item("I" & locBauteil), cKoBKBNetDetail)
                ' When lots were "ALLE", the lots of the chosen parts become the lot choice, with
                ' their numbers in Text and IDs in Tag.
                If txtLose.Text = Trt("ALLE") Then
                    Dim loItem As cKoBKBNetDetail = bauItem.KoBKBNetParent.GetParent(bauItem)
                    If loItem.Kennung = "LOSNR" Then
                        If locLoseAnzeigenColl.Contains("I" & loItem.ID) = False Then
                            locLoseAnzeigenColl.Add(Item:=loItem, Key:="I" & loItem.ID)
                        End If
                    End If
                End If
                Dim pfad As String = ""
                pfad = bauItem.Pfad & ";"
                ' The lot number is read from the path: the text after "LOSNR__" (7 characters) up
                ' to the next ";". Example: "...;LOSNR__1;..." gives "1", and the entry in txtBTs
                ' becomes "1.02".
                If pfad.Contains("LOSNR__") Then
                    Dim charIndex As Integer = pfad.IndexOf("LOSNR__")
                    pfad = pfad.Substring(charIndex + 7)
                    charIndex = pfad.IndexOf(";"c)
                    pfad = pfad.Substring(0, charIndex)
                Else
                    pfad = ""
                End If
                Dim sPunkt As String = "."
                If pfad.Trim = "" Then
                    sPunkt = ""
                End If
                txtBTs.Text &= pfad & sPunkt & CType(destColl.Item("I" & locBauteil), cKoBKBNetDetail).Nr & ", "

            Next

            If locLoseAnzeigenColl.Count > 0 Then
                txtLose.Text = ""
                txtLose.Tag = ""
                For Each lose As cKoBKBNetDetail In locLoseAnzeigenColl
                    txtLose.Text &= lose.Nr & ", "
                    txtLose.Tag = txtLose.Tag.ToString & lose.ID.ToString & ","
                Next
                txtLose.Text = txtLose.Text.Trim
                If txtLose.Text.EndsWith(",") Then
                    txtLose.Text = txtLose.Text.Substring(0, txtLose.Text.Length - 1)
                End If
                If txtLose.Tag.ToString.EndsWith(",") Then
                    txtLose.Tag = txtLose.Tag.ToString.Substring(0, txtLose.Tag.ToString.Length - 1)
                End If
            End If

        Else
            txtBTs.Text = Trt("ALLE")
        End If
        frmAu.Dispose()
        txtBTs.Text = txtBTs.Text.Trim
        If txtBTs.Text.EndsWith(",") Then
            txtBTs.Text = txtBTs.Text.Substring(0, txtBTs.Text.Length - 1)
        End If
    End Sub

    ''' <summary>
    ''' Offers the LBs that positions use: LB tree entries whose DINNummer equals the LBNr of a free
    ''' position (FRENR typed "POSITION") or an element position (ELENR typed "POSITION"), each LB
    ''' once.
    ''' </summary>
    Private Sub btnLBAuswahl_Click(sender As System.Object, e As System.EventArgs) Handles btnLBAuswahl.Click
        Dim lBDINBtItems = New cKoKostenGrpHead
        lBDINBtItems.Name = "LB"
        lBDINBtItems.Laden()
        Dim destColl As New Collection
        destColl.Clear()
        For Each kokombnetDetail As cKoBKBNetDetail In lvPositionenCollection
            If kokombnetDetail.ID > 0 Then
                If kokombnetDetail.Kennung = "FRENR" Then
                    If kokombnetDetail.FRENRTyp Is Nothing = False Then
                        If kokombnetDetail.FRENRTyp = "POSITION" Then
                            For Each lBDINBtItem As cKoKostenGrpDetail In lBDINBtItems.KoKostenGrpDetailCol
                                If lBDINBtItem.DINNummer = kokombnetDetail.LBNr Then
                                    If destColl.Contains("I" & lBDINBtItem.ID) = False Then
                                        destColl.Add(Item:=lBDINBtItem, Key:="I" & lBDINBtItem.ID)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                If kokombnetDetail.Kennung = "ELENR" Then
                    If kokombnetDetail.ELENRTyp Is Nothing = False Then
                        If kokombnetDetail.ELENRTyp = "POSITION" Then
                            For Each lBDINBtItem As cKoKostenGrpDetail In lBDINBtItems.KoKostenGrpDetailCol
                                If lBDINBtItem.DINNummer = kokombnetDetail.LBNr Then
                                    If destColl.Contains("I" & lBDINBtItem.ID) = False Then
                                        destColl.Add(Item:=lBDINBtItem, Key:="I" & lBDINBtItem.ID)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next
        If destColl.Count <= 0 Then
            Exit Sub
        End If
        Dim frmAu As New frmAuswahl
        frmAu.typeOfObjects = GetType(cKoKostenGrpDetail)
        frmAu.CollOfSingleDBObjects = destColl
        frmAu.bWithMultilineSelect = True
        frmAu.Text = Trt("LBs auswählen")
        frmAu.ShowDialog()
        txtLBs.Tag = frmAu.RetIDs
        ' Same handling as the lot choice: Tag holds the IDs, Text the DIN numbers or Trt("ALLE").
        If frmAu.RetID > 0 Then
            txtLBs.Text = ""

            Dim lbsCollVal() As String = txtLBs.Tag.ToString.Split(","c)
            For Each lb As String In lbsCollVal
                txtLBs.Text &= CType(destColl.Item("I" & lb), cKoKostenGrpDetail).DINNummer & ", "
            Next
        Else
            txtLBs.Text = Trt("ALLE")
        End If
        frmAu.Dispose()
        txtLBs.Text = txtLBs.Text.Trim
        If txtLBs.Text.EndsWith(",") Then
            txtLBs.Text = txtLBs.Text.Substring(0, txtLBs.Text.Length - 1)
        End If

    End Sub

    ''' <summary>
    ''' Offers KGs in three modes: with neither checkbox, only KGs above positions or root elements;
    ''' with "not equal to zero", also KG rows with their own estimate or budget; with "all", every
    ''' KG row. Each candidate must pass the part and lot filters, and nothing happens unless the
    ''' tree loads (ID &gt; 0).
    ''' </summary>
    Private Sub btnKGAuswahl_Click(sender As System.Object, e As System.EventArgs) Handles btnKGAuswahl.Click
        Dim dINBtItems = New cKoKostenGrpHead
        dINBtItems.Name = clsKoBKBNet2LV.NachLBoderDIN
        dINBtItems.Laden()
        If dINBtItems.ID > 0 Then
            Dim destColl As New Collection
            destColl.Clear()
            If chkKGZeigeAbsolutlyAlleAuchNull.Checked = False Then
                If chkKGZeigeAlleUngleichNull.Checked = False Then
                    For Each kokombnetDetail As cKoBKBNetDetail In lvPositionenCollection
                        If kokombnetDetail.ID > 0 Then
                            If kokombnetDetail.DetailIsPOSITION = True OrElse kokombnetDetail.DetailIsROOTELEMENT = True Then
                                Dim bauteil As cKoBKBNetDetail = kokombnetDetail.KoBKBNetParent.GetParent(kokombnetDetail)
                                If Not bauteil Is Nothing Then
                                    ' Walks up to the nearest KG row above the position; when none
                                    ' exists the position adds nothing.
                                    Do While bauteil.Kennung <> "DINNR"
                                        bauteil = bauteil.KoBKBNetParent.GetParent(bauteil)
                                        If bauteil Is Nothing Then
                                            Exit Do
                                        End If
                                    Loop
                                    If Not bauteil Is Nothing Then
                                        Dim bauteilInBedigung As Boolean = True
                                        Dim txtBTsText As String = txtBTs.Text
                                        ' Part filter: the text without spaces is wrapped in
                                        ' commas and the KG's "lot.part" (or just the part number
                                        ' without a lot) must be a whole entry. Example: "1.02,
                                        ' 1.03" becomes ",1.02,1.03,", which contains ",1.03," but
                                        ' not ",1.0,".
                                        If txtBTsText.ToUpper <> Trt("ALLE") And txtBTsText <> "" Then
                                            txtBTsText = txtBTsText.Replace(" ", "")
                                            txtBTsText = "," & txtBTsText & ","
                                            Dim bauteilLosnr As String = ""
                                            Dim bauteilNr As String = ""
                                            bauteil.GetLosNr_BTNr(bauteilLosnr, bauteilNr)
                                            Dim bauteilIDs As String = bauteilLosnr & IIf(bauteilLosnr = "", "", ".").ToString & bauteilNr
                                            bauteilIDs = "," & bauteilIDs & ","
                                            If bauteilIDs <> "" Then
                                                If txtBTsText.Contains(bauteilIDs) = False Then
                                                    bauteilInBedigung = False
                                                End If
                                            End If
                                        End If
                                        If bauteilInBedigung = True Then
                                            Dim txtLosText As String = txtLose.Text
                                            ' Lot filter: the KG's lot number must be a whole
                                            ' entry of the lot text.
                                            If txtLosText.ToUpper <> Trt("ALLE") And txtLosText <> "" Then
                                                txtLosText = txtLosText.Replace(" ", "")
                                                txtLosText = "," & txtLosText & ","
                                                Dim bauteilLosnr As String = ""
                                                Dim bauteilNr As String = ""
                                                bauteil.GetLosNr_BTNr(bauteilLosnr, bauteilNr)
                                                Dim bauteilID As String = bauteilLosnr
                                                bauteilID = "," & bauteilID & ","
                                                If bauteilID <> "" Then
                                                    If txtLosText.Contains(bauteilID) = False Then
                                                        bauteilInBedigung = False
                                                    End If
                                                End If
                                            End If
                                        End If

                                        If bauteilInBedigung = True Then
                                            Dim bauteilnummer As String = bauteil.Nr
                                            For Each dINBtItem As cKoKostenGrpDetail In dINBtItems.KoKostenGrpDetailCol
                                                If bauteilnummer = dINBtItem.DINNummer Then
                                                    If destColl.Contains("I" & dINBtItem.ID) = False Then
                                                        destColl.Add(dINBtItem, "I" & dINBtItem.ID)
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Each KG row is checked for its own estimate or budget, and each position or
                    ' root element also adds its KG, as in the first mode.
                    For Each kokombnetDetail As cKoBKBNetDetail In lvPositionenCollection
                        If kokombnetDetail.ID > 0 Then
                            If kokombnetDetail.Kennung = "DINNR" Then
                                Dim bauteilInBedigung As Boolean = True
                                Dim txtBTsText As String = txtBTs.Text
                                If txtBTsText.ToUpper <> Trt("ALLE") And txtBTsText <> "" Then
                                    txtBTsText = txtBTsText.Replace(" ", "")
                                    txtBTsText = "," & txtBTsText & ","
                                    Dim bauteilLosnr As String = ""
                                    Dim bauteilNr As String = ""
                                    kokombnetDetail.GetLosNr_BTNr(bauteilLosnr, bauteilNr)
                                    Dim bauteilIDs As String = bauteilLosnr & IIf(bauteilLosnr = "", "", ".").ToString & bauteilNr
                                    bauteilIDs = "," & bauteilIDs & ","
                                    If bauteilIDs <> "" Then
                                        If txtBTsText.Contains(bauteilIDs) = False Then
                                            bauteilInBedigung = False
                                        End If
                                    End If
                                End If
                                If bauteilInBedigung = True Then
                                    Dim txtLosText As String = txtLose.Text
                                    If txtLosText.ToUpper <> Trt("ALLE") And txtLosText <> "" Then
                                        txtLosText = txtLosText.Replace(" ", "")
                                        txtLosText = "," & txtLosText & ","
                                        Dim bauteilLosnr As String = ""
                                        Dim bauteilNr As String = ""
                                        kokombnetDetail.GetLosNr_BTNr(bauteilLosnr, bauteilNr)
                                        Dim bauteilID As String = bauteilLosnr
                                        bauteilID = "," & bauteilID & ","
                                        If bauteilID <> "" Then
                                            If txtLosText.Contains(bauteilID) = False Then
                                                bauteilInBedigung = False
                                            End If
                                        End If
                                    End If
                                End If
                                If bauteilInBedigung = True Then
                                    ' A KG with its own, not computed estimate is offered
                                    ' directly.
                                    If kokombnetDetail.GPSchaetz <> 0 And kokombnetDetail.GPSchaetzErrechnet = False Then
                                        Dim nummer As String = kokombnetDetail.Nr
                                        For Each dINBtItem As cKoKostenGrpDetail In dINBtItems.KoKostenGrpDetailCol
                                            If nummer = dINBtItem.DINNummer Then
                                                If destColl.Contains("I" & dINBtItem.ID) = False Then
                                                    destColl.Add(dINBtItem, "I" & dINBtItem.ID)
                                                    Exit For
                                                Else
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    ElseIf kokombnetDetail.GPBudget <> 0 And kokombnetDetail.GPBudgetErrechnet = False Then
                                        ' A KG with only its own budget is offered when neither it
                                        ' nor any KG above it has an estimate and none of its
                                        ' direct children has a budget.
                                        Dim retColChildDetails As Collection = clsKoBKBNet2LV.getAllDirectChildsBKBNetDetail(kokombnetDetail)
                                        Dim childsFuerNochVorhandeneNullen As Boolean = True
                                        Dim child As cKoBKBNetDetail = kokombnetDetail
                                        ' Starts at the KG itself and climbs as long as the rows
                                        ' are KGs.
                                        Do While child.Kennung = "DINNR"
                                            If child.GPSchaetz <> 0 Then
                                                childsFuerNochVorhandeneNullen = False
                                                Exit Do
                                            End If
                                            child = clsKoBKBNet2LV.GetParent(child)
                                        Loop

                                        If childsFuerNochVorhandeneNullen = True Then
                                            child = Nothing
                                            For Each child In retColChildDetails
                                                If child.GPBudget <> 0 Then
                                                    childsFuerNochVorhandeneNullen = False
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        If childsFuerNochVorhandeneNullen = True Then
                                            Dim nummer As String = kokombnetDetail.Nr
                                            For Each dINBtItem As cKoKostenGrpDetail In dINBtItems.KoKostenGrpDetailCol
                                                If nummer = dINBtItem.DINNummer Then
                                                    If destColl.Contains("I" & dINBtItem.ID) = False Then
                                                        destColl.Add(dINBtItem, "I" & dINBtItem.ID)
                                                        Exit For
                                                    Else
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                End If

                            End If
                            ' Positions and root elements add their nearest KG, as in the first
                            ' mode.
                            If kokombnetDetail.DetailIsPOSITION = True OrElse kokombnetDetail.DetailIsROOTELEMENT = True Then
                                Dim bauteil As cKoBKBNetDetail = kokombnetDetail.KoBKBNetParent.GetParent(kokombnetDetail)
                                If Not bauteil Is Nothing Then
                                    Do While bauteil.Kennung <> "DINNR"
                                        bauteil = bauteil.KoBKBNetParent.GetParent(bauteil)
                                        If bauteil Is Nothing Then
                                            Exit Do
                                        End If
                                    Loop
                                    If Not bauteil Is Nothing Then
                                        Dim bauteilnummer As String = bauteil.Nr
                                        Dim bauteilInBedigung As Boolean = True
                                        Dim txtBTsText As String = txtBTs.Text
                                        If txtBTsText.ToUpper <> Trt("ALLE") And txtBTsText <> "" Then
                                            txtBTsText = txtBTsText.Replace(" ", "")
                                            txtBTsText = "," & txtBTsText & ","
                                            Dim bauteilLosnr As String = ""
                                            Dim bauteilNr As String = ""
                                            bauteil.GetLosNr_BTNr(bauteilLosnr, bauteilNr)
                                            Dim bauteilIDs As String = bauteilLosnr & IIf(bauteilLosnr = "", "", ".").ToString & bauteilNr
                                            bauteilIDs = "," & bauteilIDs & ","
                                            If bauteilIDs <> "" Then
                                                If txtBTsText.Contains(bauteilIDs) = False Then
                                                    bauteilInBedigung = False
                                                End If
                                            End If
                                        End If
                                        If bauteilInBedigung = True Then
                                            Dim txtLosText As String = txtLose.Text
                                            If txtLosText.ToUpper <> Trt("ALLE") And txtLosText <> "" Then
                                                txtLosText = txtLosText.Replace(" ", "")
                                                txtLosText = "," & txtLosText & ","
                                                Dim bauteilLosnr As String = ""
                                                Dim bauteilNr As String = ""
                                                bauteil.GetLosNr_BTNr(bauteilLosnr, bauteilNr)
                                                Dim bauteilID As String = bauteilLosnr
                                                bauteilID = "," & bauteilID & ","
                                                If bauteilID <> "" Then
                                                    If txtLosText.Contains(bauteilID) = False Then
                                                        bauteilInBedigung = False
                                                    End If
                                                End If
                                            End If
                                        End If

                                        If bauteilInBedigung = True Then
                                            For Each dINBtItem As cKoKostenGrpDetail In dINBtItems.KoKostenGrpDetailCol
                                                If bauteilnummer = dINBtItem.DINNummer Then
                                                    If destColl.Contains("I" & dINBtItem.ID) = False Then
                                                        destColl.Add(dINBtItem, "I" & dINBtItem.ID)
                                                        Exit For
                                                    Else
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Else
                ' Every KG row that passes the filters is offered, whatever its values.
                For Each kokombnetDetail As cKoBKBNetDetail In lvPositionenCollection
                    If kokombnetDetail.Kennung = "DINNR" Then
                        Dim bauteilInBedigung As Boolean = True
                        Dim txtBTsText As String = txtBTs.Text
                        If txtBTsText.ToUpper <> Trt("ALLE") And txtBTsText <> "" Then
                            txtBTsText = txtBTsText.Replace(" ", "")
                            txtBTsText = "," & txtBTsText & ","
                            Dim bauteilLosnr As String = ""
                            Dim bauteilNr As String = ""
                            kokombnetDetail.GetLosNr_BTNr(bauteilLosnr, bauteilNr)
                            Dim bauteilIDs As String = bauteilLosnr & IIf(bauteilLosnr = "", "", ".").ToString & bauteilNr
                            bauteilIDs = "," & bauteilIDs & ","
                            If bauteilIDs <> "" Then
                                If txtBTsText.Contains(bauteilIDs) = False Then
                                    bauteilInBedigung = False
                                End If
                            End If
                        End If
                        If bauteilInBedigung = True Then
                            Dim txtLosText As String = txtLose.Text
                            If txtLosText.ToUpper <> Trt("ALLE") And txtLosText <> "" Then
                                txtLosText = txtLosText.Replace(" ", "")
                                txtLosText = "," & txtLosText & ","
                                Dim bauteilLosnr As String = ""
                                Dim bauteilNr As String = ""
                                kokombnetDetail.GetLosNr_BTNr(bauteilLosnr, bauteilNr)
                                Dim bauteilID As String = bauteilLosnr
                                bauteilID = "," & bauteilID & ","
                                If bauteilID <> "" Then
                                    If txtLosText.Contains(bauteilID) = False Then
                                        bauteilInBedigung = False
                                    End If
                                End If
                            End If
                        End If
                        If bauteilInBedigung = True Then
                            ' GetDetailByNumber finds the tree entry directly; KG numbers the tree
                            ' does not know are skipped.
                            Dim dINBtItem As cKoKostenGrpDetail = dINBtItems.GetDetailByNumber(kokombnetDetail.Nr)
                            If Not dINBtItem Is Nothing Then
                                If destColl.Contains("I" & dINBtItem.ID) = False Then
                                    destColl.Add(dINBtItem, "I" & dINBtItem.ID)
                                End If
                            End If
                        End If
                    End If
                Next

            End If
            If destColl.Count <= 0 Then
                Exit Sub
            End If
            Dim frmAu As New frmAuswahl
            frmAu.typeOfObjects = GetType(cKoKostenGrpDetail)
            frmAu.CollOfSingleDBObjects = destColl
            frmAu.bWithMultilineSelect = True
            frmAu.Text = Trt("KGs/LBs auswählen")
            frmAu.ShowDialog()
            txtKGs.Tag = frmAu.RetIDs
            If frmAu.RetID > 0 Then
                txtKGs.Text = ""

                Dim kgsCollVal() As String = txtKGs.Tag.ToString.Split(","c)
                For Each kg As String In kgsCollVal
                    txtKGs.Text &= CType(destColl.Item("I" & kg), cKoKostenGrpDetail).DINNummer & ", "
                Next
            Else
                txtKGs.Text = Trt("ALLE")
            End If
            frmAu.Dispose()
            txtKGs.Text = txtKGs.Text.Trim
            If txtKGs.Text.EndsWith(",") Then
                txtKGs.Text = txtKGs.Text.Substring(0, txtKGs.Text.Length - 1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Splits a separated KG number into an LB number of up to parMaxStufe2Take stages and a
    ''' subtitle from the following stages, with their names, and returns the LB number with
    ''' separators replaced by "-". The last LB and subtitle are kept in Static variables between
    ''' calls, so a run of numbers under the same LB reuses them instead of scanning with
    ''' getOrigBezByNr.
    ''' </summary>
    Private Function GetLBFromDinWithSep(ByVal parSep As String, ByVal parDinNr As String, ByVal parDinBez As String,
                                         ByVal parMaxStufe2Take As Integer, ByRef parRetLBBez As String,
                                         Optional ByRef parRetUtNr As String = "", Optional ByRef parRetUtBez As String = "",
                                         Optional ByVal parTakeUTFromSepAnzStufen As Integer = 99) As String
        Static sLastLBNr As String
        Static sLastLBBez As String
        Static sLastUTNr As String
        Static sLastUTBez As String

        parRetLBBez = ""
        parRetUtNr = ""
        parRetUtBez = ""
        Dim stufe As Integer = FunktionenNET.GetSeparatorStufe(parDinNr, parSep)
        Dim lbNr As String = ""
        ' Deeper numbers are split; a number of stage 1 up to the limit is itself the LB.
        If stufe > parMaxStufe2Take Then
            ' The cached LB is reused whenever the number contains it followed by the separator,
            ' e.g. last LB "330" and number "330.10.5".
            If sLastLBNr <> "" AndAlso parDinNr.Contains(sLastLBNr & parSep) Then
                lbNr = sLastLBNr
                parRetLBBez = sLastLBBez
            End If
            If lbNr = "" Then
                lbNr = FunktionenNET.GetSeparatorTeil(parDinNr, parSep, parMaxStufe2Take, 1, False)
                parRetLBBez = getOrigBezByNr(lbNr)
                sLastLBNr = lbNr
                sLastLBBez = parRetLBBez
                sLastUTNr = String.Empty
                sLastUTBez = String.Empty
            End If
            ' Exactly one stage below the LB: this number is the subtitle itself and its own name
            ' is used; deeper numbers reuse a cached subtitle they contain followed by the
            ' separator.
            If stufe = parMaxStufe2Take + 1 Then
                parRetUtNr = FunktionenNET.GetSeparatorTeil(parDinNr, parSep, parTakeUTFromSepAnzStufen, parMaxStufe2Take + 1, False)
                parRetUtBez = parDinBez
                sLastUTNr = parRetUtNr
                sLastUTBez = parRetUtBez
            ElseIf sLastUTNr <> "" AndAlso parDinNr.Contains(sLastUTNr & parSep) Then
                parRetUtNr = sLastUTNr
                parRetUtBez = sLastUTBez
            End If
            ' Otherwise the subtitle number is cut from the number and named by looking up "LB" &
            ' separator & "subtitle" among the estimate's details.
            If parRetUtNr = "" Then
                parRetUtNr = FunktionenNET.GetSeparatorTeil(parDinNr, parSep, parTakeUTFromSepAnzStufen, parMaxStufe2Take + 1, False)
                parRetUtBez = getOrigBezByNr(lbNr & parSep & parRetUtNr)
                sLastUTNr = parRetUtNr
                sLastUTBez = parRetUtBez
            End If
        ElseIf stufe >= 1 Then
            If parDinBez.Trim <> "" Then
                parRetLBBez = parDinBez.Trim
            End If
            lbNr = parDinNr
            sLastLBNr = lbNr
            sLastLBBez = parRetLBBez
            sLastUTNr = ""
            sLastUTBez = ""
        End If
        FunktionenNET.Ersetz(lbNr, parSep, "-", CompareMethod.Text)
        FunktionenNET.Ersetz(parRetUtNr, parSep, "-", CompareMethod.Text)
        Return lbNr
    End Function

    ''' <summary>
    ''' Keeps the subtitle option consistent with the mode: never in LB mode, always offered for
    ''' GEWO_276, and otherwise only while lump-sum positions are allowed; in that last case every
    ''' change unchecks it.
    ''' </summary>
    Private Sub chkErstelleKeineDummyPos_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkErstelleKeineDummyPos.CheckedChanged
        If Not clsKoBKBNet2LV Is Nothing Then
            If clsKoBKBNet2LV.NachLBoderDIN = "LB" Then
                chkMitUTs.Visible = False
                chkMitUTs.Enabled = False
                chkMitUTs.Checked = False
            ElseIf clsKoBKBNet2LV.NachLBoderDIN = "GEWO_276" Then
                chkMitUTs.Visible = True
                chkMitUTs.Enabled = True
            Else
                chkMitUTs.Visible = True
                If chkErstelleKeineDummyPos.Checked = True Then
                    chkMitUTs.Enabled = False
                    chkMitUTs.Checked = False
                Else
                    chkMitUTs.Enabled = True
                    chkMitUTs.Checked = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The LV number becomes part of the LV file name (ProNr__LVNr.BP3LV in erstelleLV), so keys
    ''' are checked by PruefDateinamenNet and a returned code of 0 swallows the key.
    ''' </summary>
    Private Sub txtLVNr_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtLVNr.KeyPress
        Try
            Dim iergeb As Integer = Asc(e.KeyChar)
            PruefDateinamenNet(txtLVNr, iergeb, False, False)
            If iergeb = 0 Then
                e.KeyChar = ChrW(0)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Both states clear number and name; when checked, btnLVErstellen_Click fills them itself for
    ''' each LV, so typing and choosing an LV are locked.
    ''' </summary>
    Private Sub chkOneLVproKG_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOneLVproKG.CheckedChanged
        If chkOneLVproKG.Checked = True Then
            txtLVNr.Text = ""
            txtLVNr.Enabled = False

            txtLVBez.Text = ""
            txtLVBez.Enabled = False

            btnLVAuswahl.Enabled = False
        Else
            txtLVNr.Text = ""
            txtLVNr.Enabled = True

            txtLVBez.Text = ""
            txtLVBez.Enabled = True

            btnLVAuswahl.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Writes what the chosen lots, parts, KGs and LBs leave of the estimate as the bill of
    ''' quantities parLVNr of the project for AVA: its head (LVHeader of the project file, with
    ''' the OZ mask of GetOZMaske) and its rows in the LV file &lt;LV&gt;&lt;ProNr&gt;__&lt;LVNr&gt;.BP3LV,
    ''' which starts as a copy of STRUKTUREN\LVSTRUK.BP3LV. Each position goes under its titles:
    ''' lot and part (only with the spatial structure, and only where the estimate has more than
    ''' one), its KG or (from the positions) LB, and with subtitles the digits of the KG number
    ''' after the third. Positions count from 1 in steps of 1 within their title; equal positions
    ''' of one title are joined when asked. A KG with its own estimated value but no position gets
    ''' one lump-sum position unless only positions are wanted. With chkMassenAnlegen the quantity
    ''' and the origin of each position go into its takeoff. An LV number the project already has
    ''' is left alone. With parAvaStarten the AVA program is started on the project; parMehrereLVs
    ''' keeps the progress bar for the next LV of the run.
    ''' </summary>
    Private Sub erstelleLV(ByVal parKoBKBNet As cKoBKBNet, ByVal parLVNr As String, ByVal parLVBez As String, ByVal parLose As String, ByVal parBTs As String,
                           ByVal parLBs As String, ByVal parAvaStarten As Boolean, ByVal parMehrereLVs As Boolean)
        ' The LV number is trimmed before the existence check and used trimmed for the header and
        ' the file name.
        Dim oProjekt As cKoProjekt = parKoBKBNet.KoProjektParent
        Dim sLVNr As String = parLVNr.Trim

        Dim oLVHeader As New cBaseLVHeader
        oLVHeader.ProjektID = oProjekt.ID
        oLVHeader.LVNr = sLVNr
        ' Nothing is written for an LV number the project already has.
        If oLVHeader.Exist() > 0 Then
            MsgBox(Trt("Das LV ist bereits vorhanden und wird nicht überschrieben") & ": " & sLVNr, MsgBoxStyle.Information, Trt("LV erstellen"))
            Exit Sub
        End If

        ' The choices of the dialog: "ALLE" (or nothing) means every one.
        Dim auswahl = Function(parText As String) As List(Of String)
                          Dim liste As New List(Of String)
                          ' Nothing means "no filter"; a text of only commas gives an empty list
                          ' instead, which no position can pass.
                          If parText Is Nothing OrElse parText.Trim = "" OrElse parText.Trim = Trt("ALLE") Then Return Nothing
                          For Each sNr As String In parText.Split(","c)
                              If sNr.Trim <> "" Then liste.Add(sNr.Trim)
                          Next
                          Return liste
                      End Function
        ' Lots, parts and LBs come from the parameters, the KGs straight from txtKGs.Text, which
        ' btnLVErstellen_Click narrows before each call.
        Dim listLose As List(Of String) = auswahl(parLose)
        Dim listBTs As List(Of String) = auswahl(parBTs)
        Dim listKGs As List(Of String) = auswahl(txtKGs.Text)
        Dim listLBs As List(Of String) = auswahl(parLBs)

        Dim bMitRaum As Boolean = Not chkOhneRaeumlicheGliederung.Checked
        ' Element estimates always take the LB level from the positions. Lump-sum positions are
        ' only made when they are not switched off and the titles come from KGs.
        Dim bLBAusPosition As Boolean = chkPositionsLBNrAlsHiererchie.Checked OrElse parKoBKBNet.IsSchaetzungNachELEMENTE
        Dim bDummyPos As Boolean = Not chkErstelleKeineDummyPos.Checked AndAlso Not bLBAusPosition

        ' The KG row (DINNR) that a detail belongs to: the detail itself or its nearest KG above.
        Dim kgVon = Function(parDetail As cKoBKBNetDetail) As cKoBKBNetDetail
                        Dim kg As cKoBKBNetDetail = parDetail
                        Do While kg IsNot Nothing AndAlso kg.Kennung <> "DINNR"
                            kg = parKoBKBNet.GetParent(kg)
                        Loop
                        Return kg
                    End Function
        Dim imKG = Function(parDetail As cKoBKBNetDetail) As Boolean
                       ' With a KG filter a detail belongs when its nearest KG or any KG above it
                       ' is chosen, so choosing "300" also takes positions under a sub-KG "330".
                       If listKGs Is Nothing Then Return True
                       Dim kg As cKoBKBNetDetail = kgVon(parDetail)
                       Do While kg IsNot Nothing
                           If kg.Kennung = "DINNR" AndAlso listKGs.Contains(kg.Nr) Then Return True
                           kg = parKoBKBNet.GetParent(kg)
                       Loop
                       Return False
                   End Function

        ' 1. The positions of the choice, and the KGs that get a lump-sum position.
        Dim listDetails As New List(Of cKoBKBNetDetail)
        ' IDs of the KGs that receive at least one chosen position; only the nearest KG of each
        ' position is recorded.
        Dim kgMitPositionen As New List(Of Integer)
        For Each kobkbnetDetail As cKoBKBNetDetail In lvPositionenCollection
            Dim bIstPosition As Boolean = kobkbnetDetail.DetailIsPOSITION OrElse kobkbnetDetail.DetailIsSUBELE_POSITION
            ' A KG row is a lump-sum candidate when it has its own, not computed, nonzero
            ' estimate.
            Dim bIstDummy As Boolean = bDummyPos AndAlso kobkbnetDetail.Kennung = "DINNR" AndAlso Not kobkbnetDetail.GPSchaetzErrechnet AndAlso kobkbnetDetail.GPSchaetz <> 0
            If Not (bIstPosition OrElse bIstDummy) Then Continue For
            Dim sLosNr As String = ""
            Dim sBTNr As String = ""
            kobkbnetDetail.GetLosNr_BTNr(sLosNr, sBTNr)
            If listLose IsNot Nothing AndAlso Not listLose.Contains(sLosNr) Then Continue For
            If listBTs IsNot Nothing AndAlso Not listBTs.Contains(sBTNr) Then Continue For
            If Not imKG(kobkbnetDetail) Then Continue For
            If listLBs IsNot Nothing AndAlso Not listLBs.Contains(getLBNr(kobkbnetDetail)) Then Continue For
            listDetails.Add(kobkbnetDetail)
            If bIstPosition AndAlso kgVon(kobkbnetDetail) IsNot Nothing Then kgMitPositionen.Add(kgVon(kobkbnetDetail).ID)
        Next
        ' A KG's lump sum is dropped once any of its positions passed the filters, so it only
        ' stands in for KGs whose positions all fell out or that have none.
        listDetails.RemoveAll(Function(d) d.Kennung = "DINNR" AndAlso kgMitPositionen.Contains(d.ID))
        If listDetails.Count = 0 Then
            MsgBox(Trt("Keine Positionen für das LV gefunden") & ": " & sLVNr, MsgBoxStyle.Information, Trt("LV erstellen"))
            Exit Sub
        End If

        ' 2. The hierarchy: lots and parts of the positions (when kept), their KGs or positions.
        Dim collMaske As New Collection
        Dim addMaske = Sub(parDetail As cKoBKBNetDetail)
                           If parDetail IsNot Nothing AndAlso Not collMaske.Contains("D" & parDetail.ID) Then collMaske.Add(parDetail, "D" & parDetail.ID)
                       End Sub
        ' Without the spatial structure the lot and part levels are left out from the start.
        Dim bLosWeg As Boolean = Not bMitRaum
        Dim bBTWeg As Boolean = Not bMitRaum
        Dim iHier1Len, iHier2Len, iHier3Len, iHier4Len As Integer
        Dim sHier1Bez, sHier2Bez, sHier3Bez, sHier4Bez As String
        Dim nHierLos, nHierBT, nHierLB, nHierUT As Integer
        Dim sMaske As String = ""
        ' At most two passes: the first keeps lots and parts; when GetOZMaske reports that a lone
        ' lot or part can go, the second builds the mask without it. Example: one lot with three
        ' parts loses the lot level, and the mask starts with the parts.
        For iDurchlauf As Integer = 1 To 2
            collMaske.Clear()
            For Each oDetail As cKoBKBNetDetail In listDetails
                Dim oParent As cKoBKBNetDetail = parKoBKBNet.GetParent(oDetail)
                Do While oParent IsNot Nothing
                    If (oParent.DetailIsLOS AndAlso Not bLosWeg) OrElse (oParent.DetailIsBAUTEIL AndAlso Not bBTWeg) Then addMaske(oParent)
                    oParent = parKoBKBNet.GetParent(oParent)
                Loop
                ' The KG titles take their width from the KGs, the LB titles from the positions'
                ' LB numbers (and the positions' numbers then give the width of the position part).
                If bLBAusPosition Then addMaske(oDetail) Else addMaske(kgVon(oDetail))
            Next
            ' Reset before each pass, because GetOZMaske fills only slots that are still 0.
            iHier1Len = 0 : iHier2Len = 0 : iHier3Len = 0 : iHier4Len = 0
            sHier1Bez = "" : sHier2Bez = "" : sHier3Bez = "" : sHier4Bez = ""
            nHierLos = 0 : nHierBT = 0 : nHierLB = 0 : nHierUT = 0
            Dim bLosEinsparen As Boolean = False
            Dim bBTEinsparen As Boolean = False
            ' No separator and stages 1 and 1 are passed, and a lone part may always be dropped;
            ' in KG mode the LB level is built from the KG rows.
            sMaske = GetOZMaske(iHier1Len, sHier1Bez, iHier2Len, sHier2Bez, iHier3Len, sHier3Bez, iHier4Len, sHier4Bez,
                                nHierLos, nHierBT, nHierLB, nHierUT, collMaske, Not bLBAusPosition, chkMitUTs.Checked,
                                bLosEinsparen, bBTEinsparen, False, "", 1, 1, parKoBKBNet.NachLBoderDIN)
            ' A single lot or part needs no title of its own; then the mask is made again without it.
            If (bLosEinsparen AndAlso Not bLosWeg) OrElse (bBTEinsparen AndAlso Not bBTWeg) Then
                ' Both flags stay set once found, so the second pass drops everything the first
                ' one allowed.
                bLosWeg = bLosWeg OrElse bLosEinsparen
                bBTWeg = bBTWeg OrElse bBTEinsparen
            Else
                Exit For
            End If
        Next
        ' The position width is the number of trailing "P"s, e.g. "122333PPPP" gives 4.
        Dim iPosLen As Integer = sMaske.Length - sMaske.TrimEnd("P"c).Length
        ' Widths indexed by level; index 0 is unused.
        Dim levelLen As Integer() = {0, iHier1Len, iHier2Len, iHier3Len, iHier4Len}

        ' 3. The head of the LV.
        oLVHeader.LVBezeichnung = FunktionenNET.String_Left(parLVBez.Trim, 60)
        ' Number of levels = the distinct digits in front of the "P"s, e.g. "122333" gives 3.
        oLVHeader.HierKz = CShort(sMaske.TrimEnd("P"c).Distinct().Count())
        oLVHeader.Hier1Len = CShort(iHier1Len) : oLVHeader.Hier1Bez = sHier1Bez
        oLVHeader.Hier2Len = CShort(iHier2Len) : oLVHeader.Hier2Bez = sHier2Bez
        oLVHeader.Hier3Len = CShort(iHier3Len) : oLVHeader.Hier3Bez = sHier3Bez
        oLVHeader.Hier4Len = CShort(iHier4Len) : oLVHeader.Hier4Bez = sHier4Bez
        oLVHeader.OZMaske = sMaske
        oLVHeader.nHierLos = CShort(nHierLos) : oLVHeader.nHierBt = CShort(nHierBT)
        oLVHeader.nHierLb = CShort(nHierLB) : oLVHeader.nHierUt = CShort(nHierUT)
        oLVHeader.PFillLen = CShort(iPosLen)
        oLVHeader.Startwert = 1
        oLVHeader.Schrittweite = 1
        ' The VAT rate comes from the estimate; a rate of 0 is replaced by the project's rate from
        ' GetMWSTSatz.
        oLVHeader.Mwst = parKoBKBNet.MWStLosBauFre
        If oLVHeader.Mwst = 0 Then oLVHeader.Mwst = GetMWSTSatz(oProjekt.ProNr)
        oLVHeader.Waehrung = parKoBKBNet.Waehrung
        oLVHeader.Initialisierung = Date.Now
        oLVHeader.Aktualisierung = Date.Now
        oLVHeader.Speichern()

        ' The LV rows go into their own file per project and LV number; it is created from its
        ' structure file when absent.
        Dim sLVDB As String = WinPfad("LV", False) & oProjekt.ProNr & "__" & sLVNr & ".BP3LV"
        DateiVorhandenOrStruktur(sLVDB, "LVSTRUK.BP3LV")

        ' 4. The rows: the titles as the positions need them, then the positions.
        Dim lbHead As New cKoKostenGrpHead With {.Name = "LB"}
        ' The LB tree is loaded once for all positions and used by getLBBez to name LB titles.
        lbHead.Laden()
        ' titel holds each title written so far, keyed by its OZ prefix; zaehler the last position
        ' number under each parent ID; gleiche the position for each merge key. lfdNr numbers
        ' titles and positions alike in the order written.
        Dim titel As New Dictionary(Of String, cBaseLV)
        Dim zaehler As New Dictionary(Of Integer, Integer)
        Dim gleiche As New Dictionary(Of String, cBaseLV)
        Dim lfdNr As Integer = 0
        ' Pads with zeros on the left without cutting: ("7", 3) gives "007", ("12345", 3) stays
        ' "12345", Nothing gives "000".
        Dim fmt = Function(parNr As String, parLen As Integer) As String
                      Return If(parNr, "").Trim.PadLeft(parLen, "0"c)
                  End Function

        ' One step per chosen detail; the bar stays visible between LVs of one run.
        ProgressBar1.Maximum = listDetails.Count
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        For Each oDetail As cKoBKBNetDetail In listDetails
            ProgressBar1.Value += 1

            ' The numbers and texts of the titles of this position, level by level.
            Dim stufenNr(4) As String
            ' Arrays indexed by level 1 to 4, as set by GetOZMaske; index 0 is unused.
            Dim stufenBez(4) As String
            Dim sLosNr As String = "", sBTNr As String = ""
            oDetail.GetLosNr_BTNr(sLosNr, sBTNr)
            ' Lot and part numbers come from GetLosNr_BTNr; their names are filled while walking
            ' up.
            If nHierLos > 0 Then stufenNr(nHierLos) = sLosNr : stufenBez(nHierLos) = ""
            If nHierBT > 0 Then stufenNr(nHierBT) = sBTNr : stufenBez(nHierBT) = ""
            Dim oParent As cKoBKBNetDetail = parKoBKBNet.GetParent(oDetail)
            Do While oParent IsNot Nothing
                ' The "" check keeps the first name found, which is that of the nearest lot or
                ' part above.
                If nHierLos > 0 AndAlso oParent.DetailIsLOS AndAlso stufenBez(nHierLos) = "" Then stufenBez(nHierLos) = oParent.Bezeichnung
                If nHierBT > 0 AndAlso oParent.DetailIsBAUTEIL AndAlso stufenBez(nHierBT) = "" Then stufenBez(nHierBT) = oParent.Bezeichnung
                oParent = parKoBKBNet.GetParent(oParent)
            Loop
            Dim oKG As cKoBKBNetDetail = kgVon(oDetail)
            If nHierLB > 0 Then
                ' The LB level is either the position's own LB number and name or the nearest KG's
                ' number and name.
                If bLBAusPosition Then
                    stufenNr(nHierLB) = getLBNr(oDetail)
                    stufenBez(nHierLB) = getLBBez(oDetail, stufenNr(nHierLB), lbHead)
                ElseIf oKG IsNot Nothing Then
                    stufenNr(nHierLB) = oKG.Nr
                    stufenBez(nHierLB) = oKG.Bezeichnung
                    ' With subtitles, the digits after the third are the subtitle of the LB title.
                    If nHierUT > 0 AndAlso oKG.Nr.Length > 3 Then
                        ' Example with subtitles: KG "3311" gives LB title "331", named by the
                        ' estimate's detail "331", and subtitle "1" with the KG's name; KG
                        ' "330.10" gives "330" and "10".
                        stufenNr(nHierLB) = oKG.Nr.Substring(0, 3)
                        stufenBez(nHierLB) = getOrigBezByNr(stufenNr(nHierLB))
                        stufenNr(nHierUT) = New String(oKG.Nr.Substring(3).Where(Function(c) Char.IsLetterOrDigit(c)).ToArray())
                        stufenBez(nHierUT) = oKG.Bezeichnung
                    End If
                End If
            End If

            ' Titles are written top down on first use, each pointing to the title above through
            ' ParentId.
            Dim oParentLV As cBaseLV = Nothing
            Dim sOZ As String = ""
            Dim sOZForm As String = ""
            Dim hierIDs(5) As Integer
            Dim hierNr(5) As String
            For iStufe As Integer = 1 To 4
                ' Levels without a width or a number are skipped, so a position can hang directly
                ' under a higher title.
                If levelLen(iStufe) = 0 OrElse stufenNr(iStufe) Is Nothing OrElse stufenNr(iStufe) = "" Then Continue For
                Dim sStufe As String = fmt(stufenNr(iStufe), levelLen(iStufe))
                sOZ &= sStufe
                sOZForm &= sStufe & "."
                Dim oTitel As cBaseLV = Nothing
                ' Example: lot "1" at width 1 and LB "12" at width 3 give OZ "1" and then "1012",
                ' with printed forms "1" and "1.012".
                If Not titel.TryGetValue(sOZ, oTitel) Then
                    lfdNr += 1
                    oTitel = New cBaseLV With {.FullDatabaseName = sLVDB, .PosNr = sOZ, .PosNrForm = sOZForm.TrimEnd("."c), .LfdNr = lfdNr,
                                               .sHierStufe = iStufe.ToString, .Kurztext = FunktionenNET.String_Left(If(stufenBez(iStufe), ""), 255),
                                               .ParentId = If(oParentLV Is Nothing, 0, oParentLV.ID), .Aktualisierung = Date.Now}
                    oTitel.Speichern()
                    titel.Add(sOZ, oTitel)
                End If
                hierIDs(iStufe) = oTitel.ID
                hierNr(iStufe) = sStufe
                oParentLV = oTitel
            Next

            ' The position: quantity and price as the estimate reckons them.
            Dim dMenge As Double
            Dim decEP As Decimal
            Dim sKurztext As String = oDetail.Bezeichnung
            Dim sDimension As String = oDetail.Dimension
            ' A KG lump sum becomes one position of quantity 1 at the KG's net estimate, with unit
            ' "psch".
            If oDetail.Kennung = "DINNR" Then
                dMenge = 1
                decEP = oDetail.GPSchaetzNetto
                sDimension = "psch"
            ElseIf oDetail.DetailIsSUBELE_POSITION Then
                Dim rootEpFaktor As Double = 1.0
                Dim oAbove As cKoBKBNetDetail = parKoBKBNet.GetParent(oDetail)
                Do While oAbove IsNot Nothing AndAlso oAbove.Kennung = "ELENR"
                    If oAbove.DetailIsROOTELEMENT Then rootEpFaktor = oAbove.EPFaktor
                    oAbove = parKoBKBNet.GetParent(oAbove)
                Loop
                dMenge = oDetail.ELEMenge
                decEP = CDec(oDetail.EPNetto * rootEpFaktor)
            Else
                dMenge = oDetail.Menge
                decEP = oDetail.EPZuschlagNetto
            End If

            ' Positions hang under the last title written for them, or under 0 when there is none.
            Dim iParentID As Integer = If(oParentLV Is Nothing, 0, oParentLV.ID)
            ' Positions with the same title, short text, unit, price and text source are the same
            ' for merging.
            Dim sGleich As String = iParentID & "|" & sKurztext & "|" & sDimension & "|" & decEP.ToString & "|" & oDetail.TextQuelle
            Dim oPos As cBaseLV = Nothing
            ' Merging only adds the quantity; number, texts and price of the first position stay.
            ' Example: 3 m³ and 2 m³ of the same concrete at 100 give one position of 5 m³.
            If chkGleichePositionenZusammenfassen.Checked AndAlso gleiche.TryGetValue(sGleich, oPos) Then
                oPos.LVMenge += dMenge
            Else
                Dim iPosNr As Integer = 0
                zaehler.TryGetValue(iParentID, iPosNr)
                ' Numbering restarts under each title: 1, then +1 per position, padded to the
                ' position width, e.g. 2 with width 4 gives "0002".
                iPosNr = If(iPosNr = 0, CInt(oLVHeader.Startwert), iPosNr + oLVHeader.Schrittweite)
                zaehler(iParentID) = iPosNr
                Dim sPosNr As String = fmt(iPosNr.ToString, iPosLen)
                lfdNr += 1
                oPos = New cBaseLV With {.FullDatabaseName = sLVDB, .PosNr = sOZ & sPosNr, .PosNrForm = sOZForm & sPosNr, .LfdNr = lfdNr,
                                         .sHierStufe = "P", .PosKZ = "", .ParentId = iParentID,
                                         .Kurztext = FunktionenNET.String_Left(If(sKurztext, ""), 255), .Langtext = oDetail.Langtext,
                                         .Dimension = sDimension, .LVMenge = dMenge, .Preis = decEP,
                                         .Din = If(oKG Is Nothing, "", oKG.Nr), .QuellLB = getLBNr(oDetail), .TextQuelle = oDetail.TextQuelle,
                                         .SchaetzGP = CDbl(oDetail.GPSchaetzNetto), .Aktualisierung = Date.Now}
                ' Each position also records the IDs and formatted numbers of the titles above it,
                ' level by level.
                oPos.Hier1ID = hierIDs(1) : oPos.Hier2ID = hierIDs(2) : oPos.Hier3ID = hierIDs(3) : oPos.Hier4ID = hierIDs(4)
                oPos.HierNr1 = hierNr(1) : oPos.HierNr2 = hierNr(2) : oPos.HierNr3 = hierNr(3) : oPos.HierNr4 = hierNr(4)
                gleiche(sGleich) = oPos
            End If
            ' The total is recomputed from the summed quantity after every merge and rounded to 2
            ' places, e.g. 5 × 100 = 500.00; the position is saved again each time.
            oPos.GP = CDec(Math.Round(oPos.LVMenge * oPos.Preis, 2))
            oPos.Speichern()

            ' The takeoff: where the quantity comes from, then the quantity itself.
            writeKommentarToAufmassOfPosition(chkMassenAnlegen.Checked, oDetail, sLVDB, oPos.ID, oProjekt.ID, oLVHeader.ID)
            ' Merged positions keep the same ID, so each source detail appends its own origin and
            ' quantity rows to the one takeoff; the origin rows come first so the quantity row is
            ' numbered after them.
            writePosMengeToAufmassOfPosition(chkMassenAnlegen.Checked, oDetail, sLVDB, oPos.ID, oProjekt.ID, oLVHeader.ID)
        Next
        ' After the last position the bar is hidden, unless more LVs of the same run follow.
        ProgressBar1.Visible = parMehrereLVs

        If parAvaStarten Then
            ' AVA is an outside program; it opens the project with its new LV.
            Dim sAvaExeName As String = WinPfad("PROGRAMM", False) & "ava.exe"
            Dim sCommandLine As String = "1" & " " & oProjekt.ProNr
            ' ava.exe is started with the project number only if it exists in the program folder;
            ' otherwise the path and arguments are shown.
            If IO.File.Exists(sAvaExeName) Then
                Process.Start(New ProcessStartInfo(sAvaExeName, sCommandLine) With {.UseShellExecute = True})
            Else
                MsgBox(Trt("Programm nicht verfügbar!") & vbLf & sAvaExeName & " " & sCommandLine, MsgBoxStyle.Information, Trt("LV erstellen"))
            End If
        End If
    End Sub
End Class
