' Handles the context menus and drag-and-drop of the element detail grid. Most pop-up items
' forward to the main menu handlers. The selection items open a dialog and write the chosen value
' into every visible, unlocked row of the selected range, calling flexDetailAfterEdit for each
' changed cell. A drop is accepted when the module tag in clipboard slot 2 is ELEMENTENET or LBS,
' or when the dragged string contains "#BEGIN". The drop first moves the current row to the row
' under the pointer and then sends the data to an external post, an event or the Sirados import.
' The replace-mode flags _POSITIONErsetzenMode and _ELEMENTErsetzenMode are shared with the rest
' of the form: replacing sets the position flag, and the add paths clear it.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports System.Linq
Imports System.Threading
Imports System.Runtime.InteropServices

Imports Qualevia.AldeTra.Kostenplanung.modGlobalTypesNet
Imports Qualevia.AldeTra.Kostenplanung.cKostenBase
Imports Qualevia.AldeTra.Kostenplanung.modBaseKostenGrpNet
Imports Qualevia.AldeTra.Kostenplanung.cKarteIiBase
Imports Qualevia.AldeTra.Kostenplanung.cKarteIiDetailBase

Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the position in the current row. A DBD element first needs confirmation; answering
    ''' Yes clears IsReadOnlyDBD, so later edits on this form are not asked again. A position whose
    ''' text-source history mentions SIRADOS is replaced through Sirados Baudaten, and any other row
    ''' through the master text window.
    ''' </summary>
    Private Sub mnuPositionErsetzenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPositionErsetzenToolStripMenuItem.Click
        Dim nr As String
        If IsReadOnlyDBD = True Then
            Dim answer As Boolean = False
            If (MsgBox(Trt(MsgIsDBDELEMENT) & Chr(13) & Chr(10) & Trt(MsgDelDBDELEMENT), vbQuestion + vbYesNo + vbSystemModal, Trt("Element direkt ändern"))) = vbYes Then
                answer = True
            End If
            If answer = False Then
                Exit Sub
            Else
                IsReadOnlyDBD = False
            End If
        End If
        ' The flag is set before any source is opened and stays True until another path, such as
        ' the drop handlers below, sets it back to False.
        _POSITIONErsetzenMode = True
        ' The row data of the current grid row is the key of the element detail in
        ' KoBKBNetDetailCol.
        nr = C1FlexRootElementDetail.RowData(C1FlexRootElementDetail.Row).ToString()
        ' zunächst eine Stammposition suchen

        Dim objKarteIi As cKoBKBNetDetail
        If schaetzungAktuell.KoBKBNetDetailCol.Contains(nr) Then
            objKarteIi = schaetzungAktuell.KoBKBNetDetailCol.Item(nr)
            ' ToUpper makes the SIRADOS check case-insensitive. Only sub-element positions are
            ' sent to Sirados; other rows fall through to the master texts.
            If (objKarteIi.DetailIsSUBELE_POSITION AndAlso objKarteIi.TextQuelleHistory.ToUpper().Contains("SIRADOS")) Then
                StartSiradosBaudaten()
                Exit Sub
            End If
        End If

        ' Master texts are the fallback when the key is unknown or the row is not a Sirados
        ' position.
        StammtexteCreate()
        clsStammtexte.bShowLb(False)
    End Sub

    Private Sub mnuLoeschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoeschenToolStripMenuItem.Click
        TSBDelete_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Switches the grid's selection mode before the grid handles a left click. A click left of the
    ''' right edge of cell (0,0) selects whole rows; a click further right selects freely. For
    ''' example, if cell (0,0) spans X=0 with width 20, a click at X=15 gives list-box selection and
    ''' a click at X=25 gives free selection.
    ''' </summary>
    Private Sub C1FlexRootElementDetail_BeforeMouseDown(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles C1FlexRootElementDetail.BeforeMouseDown
        With C1FlexRootElementDetail
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Clicks on the outer zero edge are ignored, so the mode from the previous click
                ' stays.
                If e.X > 0 And e.Y > 0 Then

                    'Eigener Aufruf, um Klick im Detailbereich abzufangen
                    Dim r As Rectangle = .GetCellRect(0, 0)
                    If e.X < r.X + r.Width Then
                        .SelectionMode = SelModeSettings.flexSelectionListBox
                    Else

                        .SelectionMode = SelModeSettings.flexSelectionFree
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Clicking the text tabs while they are collapsed below 30 pixels expands them through the
    ''' show/hide button handler; clicking them while open does nothing.
    ''' </summary>
    Private Sub TabControlTexte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControlTexte.Click
        If Me.TabControlTexte.Height < 30 Then
            btnpicTexteEinAusBlenden_Click(Nothing, Nothing)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sets the copy effect only for the three accepted sources: the ELEMENTENET or LBS module tag
    ''' in clipboard slot 2, or a string containing "#BEGIN". For anything else Effect is left
    ''' untouched.
    ''' </summary>
    Private Sub C1FlexRootElementDetail_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles C1FlexRootElementDetail.DragOver
        If Not IsDesignNET() Then
            ' At runtime, errors while reading the clipboard or the drag data are skipped instead
            ' of raised; in design mode they surface.
            On Error Resume Next
        End If
        Dim sModul As String
        sModul = clsClip.GetData(2)
        ' Enable Drop?
        If sModul = "ELEMENTENET" Then
            e.Effect = DragDropEffects.Copy
        ElseIf sModul = "LBS" Then
            e.Effect = DragDropEffects.Copy
        Else
            Dim sSir As String = Nothing
            If e.Data.GetDataPresent(DataFormats.StringFormat) Then
                sSir = TryCast(e.Data.GetData(DataFormats.StringFormat), String)
                If Len(sSir) > 0 Then
                    If sSir.Contains("#BEGIN") Then
                        e.Effect = DragDropEffects.Copy
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes the row under the drop point the current row, then takes the action for the drag
    ''' source. The source-specific work is expected to act on that current row.
    ''' </summary>
    Private Sub C1FlexRootElementDetail_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles C1FlexRootElementDetail.DragDrop

        Dim sModul As String
        sModul = clsClip.GetData(2)

        If Not C1FlexRootElementDetail Is Nothing Then
            With C1FlexRootElementDetail

                If Not e Is Nothing Then
                    ' aktuelle Zeile unter dem Mauszeiger ermitteln
                    ' Normalfall (markierte) Zeile nur aktivieren, wenn im Grid drangedroppt wird, sonst passt die
                    ' Zeile nicht, wenn aus dem Textfenster gedroppt wird
                    Dim p As Point = .PointToClient(New Point(e.X, e.Y))
                    Dim h As HitTestInfo = .HitTest(p.X, p.Y)
                    Dim lZeile As Integer = h.Row
                    ' Only data rows from 1 up to the last row become current. A hit on header row
                    ' 0 leaves the current row unchanged.
                    If lZeile >= 1 And lZeile <= .Rows - 1 Then
                        .Row = lZeile
                    End If
                    ' Element wird in die letzte Zeile geworfen, damit die erste Stammposition in der
                    ' Stammberechnung berechnet wird
                    If lZeile = -1 Then
                        Dim lLastZeile As Integer = .Rows - 1
                        Flex_MakeRowVisible(C1FlexRootElementDetail, lLastZeile)
                        .Row = lLastZeile
                    End If
                End If
                ' Element drops are not inserted here. The tag is posted as "getelements=<tag>" to
                ' BPELESTARTER through the bp_Post COM object, and the receiver supplies the
                ' elements.
                If clsClip.sModul = "ELEMENTENET" Then
                    Dim oPost As bp_Runtime.bp_Post = New bp_Runtime.bp_Post
                    '' Qualevia Flag, das daraufhinweist, daß ein Stamm ersetzt werden soll
                    _ELEMENTErsetzenMode = False
                    '' alle Stammpositionen werden aus der Datenbank geladen, für alle Elements Positionen korrigieren
                    With oPost
                        .PostSend(0, "kostenplanung", 0, 0, _
                              "BPELESTARTER", 0, 0, 0, False, Nothing, Nothing, _
                              "getelements=" & clsClip.sTag, 0, False, False)
                        ' The COM object is released explicitly right after the post so it is not
                        ' held until garbage collection.
                        If oPost IsNot Nothing Then
                            If Marshal.IsComObject(oPost) Then Marshal.ReleaseComObject(oPost)
                            oPost = Nothing
                        End If
                    End With
                    ' Clearing slot 2 removes the module tag, so later DragOver calls no longer
                    ' accept a drop because of this drag.
                    clsClip.Clear(2)


                ElseIf clsClip.sModul = "LBS" Then
                    '' Qualevia Flag, das daraufhinweist, daß ein Stamm ersetzt werden soll
                    _POSITIONErsetzenMode = False
                    ' Listeners of StammtextPositionenAdded add the dropped master-text positions.
                    ' The replace flag was cleared just before, so they are added rather than
                    ' replacing a position.
                    RaiseEvent StammtextPositionenAdded()
                    clsClip.Clear(2)
                Else
                    Dim sSir As String = Nothing
                    If e.Data.GetDataPresent(DataFormats.StringFormat) Then
                        sSir = TryCast(e.Data.GetData(DataFormats.StringFormat), String)
                        If Len(sSir) > 0 Then
                            ' Only strings that carry the "#BEGIN" marker are handed to the
                            ' Sirados import, as a whole.
                            If sSir.Contains("#BEGIN") Then

                                _POSITIONErsetzenMode = False

                                AddSiradosbaudatenPositionen(sSir)
                                e.Data.GetData("RenPrivateMessages")
                            End If
                        End If
                    End If
                End If
            End With
        End If


    End Sub

    ''' <summary>
    ''' Shows the BIM-element variant of the DBD dialog. It acts only when the root element's text
    ''' source is DBD-BIMELE, case-insensitive. The form hides itself and hands the root element to
    ''' EventDoDBDKostenelemente.
    ''' </summary>
    Private Sub btnDBDBIMElements_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBDBIMElements.Click
        If mvarElementRoot.TextQuelle IsNot Nothing AndAlso mvarElementRoot.TextQuelle.ToUpper = "DBD-BIMELE" Then
            Dim objelementDetailRoot As cKoBKBNetDetail = mvarElementRoot
            Me.Hide()
            RaiseEvent EventDoDBDKostenelemente(sender, objelementDetailRoot)
        End If
    End Sub


    Private Sub btnDBDKostenelemente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBDKostenelemente.Click

        ' Same as the BIM button, but only for root elements whose text source is DBD-KOSELE. Both
        ' buttons raise the same event with the root element.
        If mvarElementRoot.TextQuelle IsNot Nothing AndAlso mvarElementRoot.TextQuelle.ToUpper = "DBD-KOSELE" Then
            Dim objelementDetailRoot As cKoBKBNetDetail = mvarElementRoot
            Me.Hide()
            RaiseEvent EventDoDBDKostenelemente(sender, objelementDetailRoot)
        End If

    End Sub

    ''' <summary>
    ''' These pop-up items only forward to the matching main-menu handlers, so both menus share one
    ''' behavior and one read-only check.
    ''' </summary>
    Private Sub popmnuLoeschenELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuLoeschenELEToolStripMenuItem.Click
        mnuLoeschenToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub popmnuPositionErsetzenELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuPositionErsetzenELEToolStripMenuItem.Click
        mnuPositionErsetzenToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub popmnuElementErsetzenELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuElementErsetzenELEToolStripMenuItem.Click
        mnuElementErsetzenToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub popmnuUeberschriftEinfuegenELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuUeberschriftEinfuegenELEToolStripMenuItem.Click
        mnuUeberschriftHinzufuegenToolStripMenuItem_Click(sender, e)
    End Sub


    Private Sub popmnuPositionEinfuegenELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuPositionEinfuegenELEToolStripMenuItem.Click
        mnuPositionHinzufuegenToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub popmnuElementEinfuegenELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuElementEinfuegenELEToolStripMenuItem.Click
        mnuElementHinzufuegenToolStripMenuItem_Click(sender, e)
    End Sub


    ''' <summary>
    ''' Assigns a cost group number to the selected rows. This works only when the current column is
    ''' one of the three DIN number columns. The column picks the catalog: DIN06 by default, DIN18
    ''' for DIN18NR, or the project's free cost group name for DINFREINR.
    ''' </summary>
    Private Sub popmnuDINAuswahlELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuDINAuswahlELEToolStripMenuItem.Click
        With C1FlexRootElementDetail
            Dim iCol As Integer = .Col
            Dim sKey As String = .ColKey(iCol).ToUpper
            If sKey = "DIN18NR" _
                Or sKey = "DIN06NR" _
                Or sKey = "DINFREINR" Then

                Dim sDINStandard As String = "DIN06"
                Dim sCaption As String = Trt("DIN 276:2008 Auswahl")
                If sKey = "DIN18NR" Then sDINStandard = "DIN18" : sCaption = Trt("DIN 276:2018 Auswahl")
                If sKey = "DINFREINR" Then
                    sDINStandard = KoProjektAktuell.KGFrei_Name1
                    sCaption = Trt("Kostengruppen Auswahl (" & sDINStandard & ")")
                    ' Without a free cost group name there is no catalog to load, so the user is
                    ' told and nothing changes.
                    If sDINStandard.Trim = "" Then
                        MsgBox(Trt("Wählen Sie erst eine freie Kostengruppe für das Projekt"), vbInformation + vbSystemModal, Trt("Freie Kostengruppe"))
                        Exit Sub
                    End If
                End If


                Dim sDinNummer As String = .TextMatrix(.Row, .Col).ToString.Trim
                Dim iOldDinId As Integer = 0
                ' If the cell already has a number, its catalog entry ID is looked up so the
                ' dialog can preselect it. The head is loaded by name and the detail by head ID
                ' plus number; when either is not found, the ID stays 0 and nothing is
                ' preselected.
                If sDinNummer <> "" Then ' aktuelle DIN-Nummer suchen
                    Dim objKostenGrpHead As New cBaseKostenGrpHead()
                    objKostenGrpHead.Name = sDINStandard.Trim()
                    objKostenGrpHead.Laden()
                    If objKostenGrpHead.ID > 0 Then
                        Dim objKostenGrpDetailLike As New cBaseKostenGrpDetail()
                        objKostenGrpDetailLike.HeadID = objKostenGrpHead.ID
                        objKostenGrpDetailLike.DINNummer = sDinNummer
                        objKostenGrpDetailLike.Laden()
                        If objKostenGrpDetailLike.ID > 0 Then
                            iOldDinId = objKostenGrpDetailLike.ID
                        End If
                    End If
                End If

                ' The dialog result is applied only when an entry is returned; otherwise the grid
                ' stays unchanged.
                Dim objKostenGrpDetail = kostengruppenAuswahlWahl(sDINStandard.Trim(), sCaption, iOldDinId)

                If Not objKostenGrpDetail Is Nothing Then

                    ' Zeile und Spalte, die angeklickt wurden ermitteln
                    Dim iRowStart As Integer = .Row
                    Dim iRowEnd As Integer = .Row

                    ' r1 and r2 follow the drag direction, so they are ordered first. A selection
                    ' dragged up from row 7 to row 3 is processed as rows 3 to 7.
                    If .Selection.IsValid Then
                        iRowStart = Math.Min(.Selection.r1, .Selection.r2)
                        iRowEnd = Math.Max(.Selection.r1, .Selection.r2)
                    End If

                    ' Alle Zeilen markiert ?
                    Dim bIsFullRows As Boolean = .Selection.IsSingleCell

                    ' Alle markierten Zeilen durchlaufen
                    For i As Integer = iRowStart To iRowEnd

                        ' Hidden rows are skipped, so collapsed rows inside the range keep their
                        ' value.
                        If Not .RowHidden(i) Then

                            ' Cells painted with the lock color sperrFarbeFlex are read-only and
                            ' are not overwritten.
                            If Not .Cell(CellPropertySettings.flexcpBackColor, i, iCol).Equals(sperrFarbeFlex) Then
                                .TextMatrix(i, iCol) = objKostenGrpDetail.DINNummer
                                ' Each changed cell goes through the normal after-edit path, so
                                ' the value reaches the underlying element just as a typed edit
                                ' would.
                                flexDetailAfterEdit(i, iCol, False, False)
                            End If



                        End If

                    Next i
                End If
            End If

        End With
    End Sub
    ''' <summary>
    ''' Same flow as the DIN choice, but only on the LBNR column and with the fixed catalog "LB".
    ''' The target column is looked up by the key LBNR, which equals the current column here.
    ''' </summary>
    Private Sub popmnuLBAuswahlELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuLBAuswahlELEToolStripMenuItem.Click
        With C1FlexRootElementDetail
            Dim iCol As Integer = .Col
            Dim sKey As String = .ColKey(iCol).ToUpper
            If sKey = "LBNR" Then

                Dim sLBNummer As String = .TextMatrix(.Row, .Col).ToString.Trim
                Dim iOldkLID As Integer = 0
                If sLBNummer <> "" Then ' aktuelle DIN-Nummer suchen
                    Dim objKostenGrpHead As New cBaseKostenGrpHead()
                    objKostenGrpHead.Name = "LB"
                    objKostenGrpHead.Laden()
                    If objKostenGrpHead.ID > 0 Then
                        Dim objKostenGrpDetailLike As New cBaseKostenGrpDetail()
                        objKostenGrpDetailLike.HeadID = objKostenGrpHead.ID
                        objKostenGrpDetailLike.DINNummer = sLBNummer
                        objKostenGrpDetailLike.Laden()
                        If objKostenGrpDetailLike.ID > 0 Then
                            iOldkLID = objKostenGrpDetailLike.ID
                        End If
                    End If
                End If

                ' iOldkLID stays 0 when the cell is empty or its number is not in the LB catalog,
                ' so the dialog then opens without preselection.
                Dim objKostenGrpDetail = kostengruppenAuswahlWahl("LB", Trt("Leistungsbereich Auswahl"), iOldkLID)

                If Not objKostenGrpDetail Is Nothing Then

                    ' Zeile und Spalte, die angeklickt wurden ermitteln
                    Dim iRowStart As Integer = .Row
                    Dim iRowEnd As Integer = .Row

                    If .Selection.IsValid Then
                        iRowStart = Math.Min(.Selection.r1, .Selection.r2)
                        iRowEnd = Math.Max(.Selection.r1, .Selection.r2)
                    End If

                    ' Alle Zeilen markiert ?
                    Dim bIsFullRows As Boolean = .Selection.IsSingleCell

                    ' Alle markierten Zeilen durchlaufen
                    For i As Integer = iRowStart To iRowEnd

                        If Not .RowHidden(i) Then

                            If Not .Cell(CellPropertySettings.flexcpBackColor, i, .ColIndex("LBNR")).Equals(sperrFarbeFlex) Then
                                .TextMatrix(i, .ColIndex("LBNR")) = objKostenGrpDetail.DINNummer
                                flexDetailAfterEdit(i, .ColIndex("LBNR"), False, False)
                            End If


                        End If

                    Next i
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Writes the chosen dimension into the DIMENSION column of each visible, unlocked selected
    ''' row. There is no preselection, unlike the cost group items.
    ''' </summary>
    Private Sub popmnuDimensionWaehlenELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuDimensionWaehlenELEToolStripMenuItem.Click
        With C1FlexRootElementDetail
            Dim iCol As Integer = .Col
            Dim sKey As String = .ColKey(iCol).ToUpper
            If sKey = "DIMENSION" Then
                Dim objDimension = dimensionAuswahlLocal(Trt("Dimension Auswahl"))
                If Not objDimension Is Nothing Then
                    ' Zeile und Spalte, die angeklickt wurden ermitteln
                    Dim iRowStart As Integer = .Row
                    Dim iRowEnd As Integer = .Row

                    If .Selection.IsValid Then
                        iRowStart = Math.Min(.Selection.r1, .Selection.r2)
                        iRowEnd = Math.Max(.Selection.r1, .Selection.r2)
                    End If

                    ' Alle markierten Zeilen durchlaufen
                    For i As Integer = iRowStart To iRowEnd

                        If Not .RowHidden(i) Then

                            If Not .Cell(CellPropertySettings.flexcpBackColor, i, .ColIndex("DIMENSION")).Equals(sperrFarbeFlex) Then
                                .TextMatrix(i, .ColIndex("DIMENSION")) = objDimension.Dimension
                                flexDetailAfterEdit(i, .ColIndex("DIMENSION"), False, False)
                            End If


                        End If

                    Next i
                End If
            End If

        End With
    End Sub
    ''' <summary>
    ''' Picks a price for the current cell from its element's LB text source. This runs only with a
    ''' current project and estimate, a non-fixed cell inside the grid, and the ELEPREIS column. An
    ''' element without an LB name or text ID returns early, leaving the price unchanged.
    ''' </summary>
    Private Sub popmnuPreisWahlELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuPreisWahlELEToolStripMenuItem.Click
        With C1FlexRootElementDetail
            If Not KoProjektAktuell Is Nothing Then
                If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    Dim schaetzung As cKoBKBNet = schaetzungAktuell
                    Dim iRow As Integer = .Row
                    Dim iCol As Integer = .Col
                    If (iRow >= .FixedRows And iRow <= .Rows - 1) AndAlso (iCol >= .FixedCols And iCol <= .Cols - 1) Then
                        Dim sKey As String = .ColKey(iCol)
                        If sKey = "ELEPREIS" Then
                            Dim sMengenSch = .RowData(iRow).ToString()
                            Dim objElement As cKoBKBNetDetail = schaetzung.KoBKBNetDetailCol(sMengenSch)

                            Dim ElementObjectCollection As Collection = objElement.GetCollectionOfTextQuellen()
                            Dim qLB As cTextQuelleLB = Nothing
                            ' Only the first source whose exact type is cTextQuelleLB is used;
                            ' subclasses do not match the GetType comparison.
                            For Each oItem As Object In ElementObjectCollection
                                If oItem.GetType().Equals(GetType(cTextQuelleLB)) Then
                                    qLB = CType(oItem, cTextQuelleLB)
                                    Exit For
                                End If
                            Next

                            Dim bIsUebernommen As Boolean = False
                            ' Price column 1 is the default when the element has no LB source.
                            Dim iPreisSpalte As Int16 = 1
                            Dim sLBNAme As String = ""
                            Dim iLBTexteID As Integer = 0
                            If Not qLB Is Nothing Then
                                sLBNAme = qLB.LBDBNameOhneExt
                                iLBTexteID = qLB.TexteID
                                iPreisSpalte = qLB.PreisSpalte
                            End If

                            If sLBNAme = "" Or iLBTexteID = 0 Then Exit Sub

                            Dim dMWSt As Double = 0
                            ' VAT is passed only for gross estimates; for net estimates 0 is
                            ' passed.
                            If schaetzung.BruttoFlag Then dMWSt = objElement.MWSt
                            Dim dPReisbasisDatum As Date
                            Dim bPreisindexSpalte1 As Boolean
                            ' Without a TakeIndexPreis entry the default -1 gives CBool True, so
                            ' bPreisindexSpalte1 is False and the index-price reference date below
                            ' is read.
                            bPreisindexSpalte1 = Not CBool(ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "TakeIndexPreis", -1))
                            If Not bPreisindexSpalte1 Then
                                Dim sIndexPreisDate As String = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "IndexPreisBezugsdatum", "")
                                ' Only dates written with "/" are converted with QuarterToDate.
                                ' The result is cut by fixed positions as two-digit day, two-digit
                                ' month and four-digit year; for "15.03.2020" that gives 15, 3 and
                                ' 2020.
                                If sIndexPreisDate.Contains("/") Then ' DD/MM/YYYY
                                    sIndexPreisDate = QuarterToDate(sIndexPreisDate, "")
                                    Dim sDay As String = sIndexPreisDate.Substring(0, 2)
                                    Dim sMonth As String = sIndexPreisDate.Substring(3, 2)
                                    Dim sYear As String = sIndexPreisDate.Substring(6, 4)
                                    Dim iDay As Integer = 0
                                    Dim iMonth As Integer = 0
                                    Dim iYear As Integer = 0
                                    Dim bIsNumber As Boolean = True
                                    If Not Integer.TryParse(sYear, iYear) Then bIsNumber = False
                                    If Not Integer.TryParse(sMonth, iMonth) Then bIsNumber = False
                                    If Not Integer.TryParse(sDay, iDay) Then bIsNumber = False

                                    ' If any part is not a number, dPReisbasisDatum keeps the
                                    ' default Date value.
                                    If bIsNumber Then dPReisbasisDatum = New Date(iYear, iMonth, iDay)
                                End If
                            End If
                            ' After the call, bIsUebernommen decides whether the price is applied,
                            ' and iPreisSpalte gives the price column to store.
                            Dim dPreis As Decimal = PreisWahl(False, sLBNAme, iLBTexteID, dMWSt, dPReisbasisDatum, bPreisindexSpalte1, True, iPreisSpalte, bIsUebernommen)
                            If bIsUebernommen Then
                                If Not qLB Is Nothing Then
                                    ' The chosen price column is stored back in the LB source. The
                                    ' whole source collection is then turned into XML again and
                                    ' saved as the element's text-source history.
                                    qLB.PreisSpalte = iPreisSpalte
                                    objElement.TextQuelleHistory = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(ElementObjectCollection)
                                End If

                                ' The price is written with group separators and two decimals, so
                                ' 1234.5 becomes 1,234.50 with culture-dependent separators. It
                                ' then goes through the normal after-edit path.
                                .TextMatrix(iRow, iCol) = dPreis.ToString("#,###,###,##0.00")
                                flexDetailAfterEdit(iRow, iCol, False, False)
                            End If
                        End If
                    End If
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' The enabled state of the menu items is refreshed each time the menu opens, so it matches the
    ''' current cell.
    ''' </summary>
    Private Sub ContextMenuStripFlex_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripFlex.Opening
        enableDisableContextMenuFlex()
    End Sub
    ''' <summary>
    ''' Loads all dimensions, passing "[Dimension]", and lets the user pick one. Returns Nothing
    ''' when no dimension with an ID above 0 exists, in which case no dialog is shown, or when the
    ''' dialog returns no positive ID.
    ''' </summary>
    Private Function dimensionAuswahlLocal(ByVal parFormText As String) As cKoDimensionen
        dimensionAuswahlLocal = Nothing

        Dim objDimensionen As New cKoDimensionen()
        Dim colDimension = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(objDimensionen.FullDatabaseName, objDimensionen.GetType(),
                                                                          "", "[Dimension]", Nothing, Nothing)

        Dim coll As New Collection
        coll.Clear()
        For Each obj As cKoDimensionen In colDimension
            If obj.ID > 0 Then
                ' Collection keys must be strings. The "I" prefix keeps a key from being mistaken
                ' for a numeric index, so ID 12 is stored under "I12".
                coll.Add(obj, "I" & obj.ID)
            End If
        Next

        If coll.Count > 0 Then
            Dim frmA As New frmAuswahl
            frmA.Icon = My.Resources.Resources.frm_AuswahlDimWahl
            frmA.Text = parFormText
            ' The dialog may edit, delete and create entries, but the return value is taken from
            ' the collection built before the dialog opened.
            frmA.bWithEdit = True
            frmA.bWithDelete = True
            frmA.bWithNeu = True
            frmA.typeOfObjects = GetType(cKoDimensionen)
            frmA.CollOfSingleDBObjects = coll
            frmA.ShowDialog(Me)
            If frmA.RetID > 0 Then
                dimensionAuswahlLocal = DirectCast(coll.Item("I" & frmA.RetID), cKoDimensionen)
            End If
        End If

    End Function
    ''' <summary>
    ''' Opens Sirados Baudaten to add positions. It uses the same DBD read-only confirmation as
    ''' replacing, but clears the replace flag, so the result is added rather than replacing a
    ''' position.
    ''' </summary>
    Private Sub popmnuSirAdosBaudatenELEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuSirAdosBaudatenELEToolStripMenuItem.Click
        If IsReadOnlyDBD = True Then
            Dim answer As Boolean = False
            If (MsgBox(Trt(MsgIsDBDELEMENT) & Chr(13) & Chr(10) & Trt(MsgDelDBDELEMENT), vbQuestion + vbYesNo + vbSystemModal, Trt("Element direkt ändern"))) = vbYes Then
                answer = True
            End If
            If answer = False Then
                Exit Sub
            Else
                IsReadOnlyDBD = False
            End If
        End If
        _POSITIONErsetzenMode = False
        StartSiradosBaudaten()
    End Sub


    ''' <summary>
    ''' Starts Sirados Baudaten through the bp_GetBaudaten COM class with the start ID "FIND
    ''' LASTVERSION" and releases the object at once. Any exception shows a message and returns
    ''' False instead of propagating.
    ''' </summary>
    Private Function StartSiradosBaudaten() As Boolean
        Try
            Const sStartID As String = "FIND LASTVERSION"
            Dim clsGetBaudaten As New bp_GetBaudaten.clsGetBaudatenClass
            clsGetBaudaten.StartSiradosBaudaten(sStartID)
            If Marshal.IsComObject(clsGetBaudaten) Then Marshal.ReleaseComObject(clsGetBaudaten)
            Return True
        Catch
            MsgBox("Sirados Baudaten / LIVE " & Trt("konnte nicht gestartet werden"), vbCritical, "bp_GetBaudaten.exe")
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Runs MassenChangePos on a new thread so this handler returns immediately. The ByRef
    ''' arguments are packed into a Collection in a fixed order. Changes the worker makes to them
    ''' are not passed back to the caller.
    ''' </summary>
    Private Sub clsMassen_MassenChangePos(ByRef lId As Integer, ByRef sPosNr As String, ByRef bVorwaerts As Boolean, ByRef bRueckwaerts As Boolean)
        Dim thread As Thread = New Thread(AddressOf MassenChangePos2)
        Dim collParameters As New Collection
        collParameters.Add(lId)
        collParameters.Add(sPosNr)
        collParameters.Add(bVorwaerts)
        collParameters.Add(bRueckwaerts)
        thread.Start(collParameters)
    End Sub
    ''' <summary>
    ''' Unpacks the values by the 1-based Collection positions used when packing: ID, position
    ''' number, forward flag, backward flag.
    ''' </summary>
    Private Sub MassenChangePos2(ByVal obj As Object)
        Dim collParameters As Collection = DirectCast(obj, Collection)
        Dim lId As Integer = CInt(collParameters(1))
        Dim sPosNr As String = CStr(collParameters(2))
        Dim bVorwaerts As Boolean = CBool(collParameters(3))
        Dim bRueckwaerts As Boolean = CBool(collParameters(4))
        MassenChangePos(lId, sPosNr, bVorwaerts, bRueckwaerts)

    End Sub

End Class
