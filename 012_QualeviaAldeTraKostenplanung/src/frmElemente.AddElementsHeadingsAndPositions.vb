' Adds content to the detail grid of a cost element: new elements through the element catalog
' starter, headings through a placement dialog, and positions taken either from a master-text
' catalog (handed over through a clip table) or from a sirAdos Baudaten string. Every menu entry
' first checks IsReadOnlyDBD and asks whether the DBD link may be dropped. Each insertion takes
' the selected grid row's RowData key and looks up the node in schaetzungAktuell. From that node
' it works out a parent ID, a predecessor ID and a successor ID, then calls insELEUeberschrift or
' insELEPosition. Afterwards the element is recalculated, the parent's children are flagged
' WertChanged, the grid is refilled and refreshed, and the selection and the root EP text are
' restored. Master texts arrive asynchronously: the menu opens the catalog, TakeData raises
' StammtextPositionenAdded, and its handler runs AddStammtextPositionen, where
' _POSITIONErsetzenMode turns the insert into a replacement of the selected position.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Math
Imports BPTextLib
Imports BPCoreLib
Imports BPMassenFuncs4NET
Imports BPStrukturIdReturnModulNET
Imports Qualevia.Allgemein.BPNET_MDIEinlesen
Imports BPGPArray
Imports BPKoGrpCrea.modVonAtlantis
Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL

Imports BPAVA_GAEBTools
Imports Qualevia.AldeTra.BPSAPImport

Imports vbAccelerator.Components.DataGrid
Imports BPDBD_Elemente
Imports BPExportElkat

''' <summary>
''' Frm Element mit Detail
''' </summary>
''' <remarks></remarks>
Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form


#Region "Declarations"


#End Region


#Region "Form Handling"


#Region "Kostenelementedatenbank einbinden"

    ''' <summary>
    ''' Message pair shown, after translation by Trt, before editing an element linked to DBD cost
    ''' elements; all three menu handlers in this file build the same Yes/No prompt from it.
    ''' </summary>
    Private Const MsgIsDBDELEMENT As String = "Dies ist eine mit DBD-Kostenelementen bzw. DBD-BIM Elements erstelltes Element."
    Private Const MsgDelDBDELEMENT As String = "Verbindung zu DBD-Kostenelementen bzw. DBD-BIM Elements löschen?"


    ''' <summary>
    ''' Answering No leaves the element untouched; answering Yes sets IsReadOnlyDBD to False, so the
    ''' other handlers in this form skip the prompt while the flag stays False.
    ''' </summary>
    Private Sub mnuElementHinzufuegenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles mnuElementHinzufuegenToolStripMenuItem.Click
        If IsReadOnlyDBD Then
            Dim doIt As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) + vbNewLine + Trt(MsgDelDBDELEMENT), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("Element direkt ändern")) = MsgBoxResult.Yes Then
                doIt = True
            End If
            If doIt = False Then
                Exit Sub
            Else
                IsReadOnlyDBD = False
            End If
        End If

        ' Reset before the catalog opens, so that a replace state left by an earlier action does
        ' not apply to this add.
        Me._ELEMENTErsetzenMode = False

        Dim jIch As cKoBKBNetDetail = mvarElementRoot
        ' The root element of the form, not the selected grid row, is handed to the catalog
        ' starter as the target.
        modKoFunc.Start_BPEleKatStarter(True, False, False, "", jIch)
    End Sub

#End Region

#Region "Überschrift, Position und Stammtext einfügen"


#Region "Überschriften und Positionen in Flex einfügen"
    ''' <summary>
    ''' Behandelt das Click-Event des Menüpunkts 'Überschrift in Leistungsverz. einfügen' im Kontextmenü des FlexGrids.
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuUeberschriftHinzufuegenToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles mnuUeberschriftHinzufuegenToolStripMenuItem.Click

        If Me.IsReadOnlyDBD Then
            Dim doIt As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) + vbNewLine + Trt(MsgDelDBDELEMENT), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("Element direkt ändern")) = MsgBoxResult.Yes Then
                doIt = True
            End If
            If doIt = False Then
                Exit Sub
            Else
                Me.IsReadOnlyDBD = False
            End If
        End If


        With Me.C1FlexRootElementDetail
            Dim aktRow As Integer = .Row
            ' Only data rows below the fixed header rows are handled; with no selection (Row = -1)
            ' or a header row, the click does nothing.
            If aktRow >= .FixedRows And aktRow <= .Rows - 1 Then

                Dim rowData As String = CStr(.RowData(aktRow))
                Dim lvl As Integer = .RowOutlineLevel(aktRow)

                ' RowData holds the key into KoBKBNetDetailCol; a row whose key is not in the
                ' collection is ignored.
                If Me.schaetzungAktuell.KoBKBNetDetailCol.Contains(rowData) Then
                    Dim kobkbdetail As cKoBKBNetDetail = Me.schaetzungAktuell.KoBKBNetDetailCol(rowData)
                    ' The insertion case depends on the parent. If the parent is not an "ELENR"
                    ' node, FALL1 applies and the heading becomes the first child of the selected
                    ' node. Under an ELENR parent, a selected heading or position gives FALL2, a
                    ' sibling insert. Any other node type gives FALL3, where the dialog can also
                    ' choose CHILD. Example: selecting a position inside an element yields FALL2.
                    Dim einebene As cKoBKBNetDetail = Me.schaetzungAktuell.GetParent(kobkbdetail)
                    Dim fallX As String = ""
                    If einebene.Kennung <> "ELENR" Then
                        fallX = "FALL1"  'ein Stufe an Element angehängt
                    Else
                        If kobkbdetail.ELENRTyp = "UEBERSCHRIFT" Or kobkbdetail.ELENRTyp = "POSITION" Then
                            fallX = "FALL2" 'an obere und untere Überschrift
                        Else
                            fallX = "FALL3" 'ein Stufe an Element angehängt bei position
                        End If
                    End If
                    ' The dialog label shows the Bezeichnung for headings and the Nr for all other
                    ' nodes; IIf returns Object, hence the ToString.
                    Dim sBez As String = Trt("AKTUELLE Position: ") + Trt(kobkbdetail.BezeichnungKennung) + " -> " + IIf(kobkbdetail.ELENRTyp = "UEBERSCHRIFT", kobkbdetail.Bezeichnung, kobkbdetail.Nr).ToString()

                    '2014-05-19
                    '                        vb:Anf
                    '__________________________________________
                    Dim frmUeber As New frmELEUeberschrift
                    frmUeber.FallX = fallX
                    frmUeber.AktuellePositionLabel = sBez

                    ' Screen coordinates of column 3 of the current row, so the dialog can open
                    ' beside the row. They are used only if the whole dialog fits on the primary
                    ' screen. Example: x = 1700 with a dialog 400 wide on a 1920-wide screen gives
                    ' 2100 > 1920, so the dialog keeps its own default position.
                    Dim zellenRect As Rectangle = Me.C1FlexRootElementDetail.GetCellRect(Me.C1FlexRootElementDetail.Row, 3)
                    Dim xPos As Integer = zellenRect.X
                    Dim yPos As Integer = zellenRect.Y

                    Dim fenstHoch As System.Drawing.Point = Me.C1FlexRootElementDetail.PointToScreen(New System.Drawing.Point(xPos, yPos))
                    xPos = fenstHoch.X
                    yPos = fenstHoch.Y
                    If xPos > 0 And xPos + frmUeber.Width <= Screen.PrimaryScreen.Bounds.Right Then
                        If yPos > 0 And yPos + frmUeber.Height <= Screen.PrimaryScreen.Bounds.Bottom Then
                            frmUeber.FormPositionOnScreen = fenstHoch
                        End If
                    End If


                    frmUeber.ShowDialog()
                    ' Cancel leaves the tree unchanged and jumps past all updates to Aends.
                    If frmUeber.OKPressed = False Then
                        frmUeber = Nothing
                        GoTo Aends
                    End If
                    ' The code compares Position only with "NEXT" and "CHILD"; any other value
                    ' means insert before the selected node.
                    Dim wohin As String = frmUeber.Position
                    Dim wasRein As String = frmUeber.Bezeichnung
                    frmUeber = Nothing
                    '_________________________________________________________________
                    Dim eleparent As cKoBKBNetDetail = Nothing
                    Dim nachbarOben As cKoBKBNetDetail = Nothing
                    Dim nachbarUnten As cKoBKBNetDetail = Nothing
                    Select Case fallX
                        Case "FALL1"
                            eleparent = kobkbdetail
                            ' Insert as first child: there is no predecessor, and the current
                            ' first child, if any, becomes the successor. With no children, both
                            ' IDs stay 0.
                            nachbarOben = Me.schaetzungAktuell.GetFirstChild(eleparent)
                        Case "FALL2"
                            eleparent = einebene
                            Dim nachbarOben1 As cKoBKBNetDetail = Nothing
                            Dim nachbarUnten1 As cKoBKBNetDetail = Nothing
                            ' "NEXT" places the heading between the selected node and its next
                            ' sibling; otherwise it goes between the previous sibling and the
                            ' selected node. At either end of the sibling list the missing
                            ' neighbour is Nothing.
                            nachbarOben1 = Me.schaetzungAktuell.GetNachbarNext(kobkbdetail)
                            nachbarUnten1 = Me.schaetzungAktuell.GetNachbarPrevious(kobkbdetail)
                            If wohin = "NEXT" Then
                                nachbarUnten = kobkbdetail
                                nachbarOben = nachbarOben1
                            Else
                                nachbarUnten = nachbarUnten1
                                nachbarOben = kobkbdetail
                            End If
                        Case "FALL3"
                            ' CHILD behaves like FALL1; any other answer behaves like FALL2.
                            If wohin = "CHILD" Then
                                eleparent = kobkbdetail
                                nachbarOben = Me.schaetzungAktuell.GetFirstChild(eleparent)
                            Else
                                eleparent = einebene
                                Dim nachbarOben1 As cKoBKBNetDetail = Nothing
                                Dim nachbarUnten1 As cKoBKBNetDetail = Nothing
                                nachbarOben1 = Me.schaetzungAktuell.GetNachbarNext(kobkbdetail)
                                nachbarUnten1 = Me.schaetzungAktuell.GetNachbarPrevious(kobkbdetail)
                                If wohin = "NEXT" Then
                                    nachbarUnten = kobkbdetail
                                    nachbarOben = nachbarOben1
                                Else
                                    nachbarUnten = nachbarUnten1
                                    nachbarOben = kobkbdetail
                                End If
                            End If
                    End Select

                    ' fallX is always one of the three cases above, so eleparent is always
                    ' assigned here.
                    Dim elParID As Integer = eleparent.ID
                    Dim ueberID As Integer = 0
                    If nachbarUnten IsNot Nothing Then
                        ueberID = nachbarUnten.ID
                    End If
                    Dim unterID As Integer = 0
                    If nachbarOben IsNot Nothing Then
                        unterID = nachbarOben.ID
                    End If
                    ' Nothing as the text-source collection, so the heading has no catalog text
                    ' attached.
                    Me.schaetzungAktuell.insELEUeberschrift(elParID, ueberID, unterID, wasRein, Nothing)

                    ' All direct children of the parent, the new heading included, are flagged
                    ' WertChanged before the grid is rebuilt from eleparent; every insertion in
                    ' this file follows the same pattern.
                    Dim childCol As Collection = Me.schaetzungAktuell.getAllDirectChildsBKBNetDetail(eleparent)
                    For Each kobknDetail As cKoBKBNetDetail In childCol
                        kobknDetail.WertChanged = True
                    Next
                    fill_flex(eleparent)
                    Call Me.refresh_flex()
                    '------------------------------------------------------------
                    Me.C1FlexRootElementDetail.Row = -1
                    If aktRow > .Rows - 1 Then
                        Me.C1FlexRootElementDetail.Row = .Rows - 1
                    Else
                        Me.C1FlexRootElementDetail.Row = aktRow
                    End If
                    ' The root element's unit price is shown with thousands grouping and two
                    ' decimals, since the insert can change totals.
                    Me.txtELERootEP.Text = Me.mvarElementRoot.EP.ToString("#,###,###,##0.00")
                End If
            End If

        End With

' Jump target for a cancelled dialog.
Aends:

    End Sub

#End Region

#Region "Positionen in Flex einfügen"
    ''' <summary>
    ''' Behandelt das Click-Event des Menüpunkts 'Position in Leistungsverz. einfügen' im Kontextmenü des FlexGrids.
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuPositionHinzufuegenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles mnuPositionHinzufuegenToolStripMenuItem.Click
        If Me.IsReadOnlyDBD Then
            Dim doIt As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) + vbNewLine + Trt(MsgDelDBDELEMENT), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("Element direkt ändern")) = MsgBoxResult.Yes Then
                doIt = True
            End If
            If doIt = False Then
                Exit Sub
            Else
                Me.IsReadOnlyDBD = False
            End If
        End If

        ' Adding, not replacing, is the default. The actual insertion happens later in
        ' AddStammtextPositionen, once the opened catalog hands over its selection.
        Me._POSITIONErsetzenMode = False
        '20110224
        Call Me.StammtexteCreate()  'Klasse wird erstmalig angelegt.
        ' 20110324G
        Me.clsStammtexte.bShowLb(False)
    End Sub
#End Region


    ''' <summary>
    ''' Runs when the catalog hands over data. Only when the clip table holds "LBS" is
    ''' StammtextPositionenAdded raised; any other content is ignored. TopLevel is set only while
    ''' the form is visible.
    ''' </summary>
    Private Sub clsStammtexte_TakeData(ByRef OLE_Bereich As bp_Runtime.enumCLIP_StorageArea)
        Dim clp As String
        clp = Me.clsClip.GetData(bp_Runtime.enumCLIP_StorageArea.CLIP_ClipTable)
        If clp = "LBS" Then
            RaiseEvent StammtextPositionenAdded()
            If Me.Visible Then
                Me.TopLevel = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Outside design mode, errors raised during the insertion are passed over by On Error Resume
    ''' Next and execution continues; in design mode they surface.
    ''' </summary>
    Private Sub frmStart_StammtextPositionenAdded() Handles Me.StammtextPositionenAdded
        If Not modDebug.IsDesignNET Then
            On Error Resume Next
        End If
        Call AddStammtextPositionen()
    End Sub

    ''' <summary>
    ''' Inserts the catalog texts listed in the clip area at the selected grid row. It does nothing
    ''' while the form is hidden. When called off the UI thread, it re-invokes itself through Invoke
    ''' and returns.
    ''' </summary>
    Private Sub AddStammtextPositionen()

        If Me.Visible Then
            ' Captured before replace mode can be reset below, so the row marking at the end still
            ' knows whether this run was a replacement.
            Dim Erstzen As Boolean = Me._POSITIONErsetzenMode
            If Me.InvokeRequired Then
                Me.Invoke(New AddStammtextPositions(AddressOf AddStammtextPositionen))
                Exit Sub
            End If
            If Not Me.schaetzungAktuell Is Nothing AndAlso Me.schaetzungAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                Dim insPos As Boolean = False
                With Me.schaetzungAktuell
                    ' The gross price format is used only when BruttoFlag is set and the gross
                    ' digit count is 2 to 5. Example: a count of 6 falls back to the net format.
                    If .BruttoFlag = True And modKoFunc.MYDigitsBruttoEle >= 2 And modKoFunc.MYDigitsBruttoEle <= 5 Then
                        Me.MYNumberFormatEP4Detail = modKoFunc.MYNumberFormatEPBruttoEle
                    Else
                        Me.MYNumberFormatEP4Detail = modKoFunc.MYNumberFormatEP
                    End If
                    If .MWStLosBauFre = 0 Then
                        Dim ProNrStr As String = modGlobal.KoProjektAktuell.ProNr
                        Call modKoFunc.GetMWSTSatz(ProNrStr)
                    End If

                    Dim selDetailKey As String = ""
                    Dim detKoBKBNet As cKoBKBNetDetail

                    With Me.C1FlexRootElementDetail
                        ' The key comes only from a data row; without one, selDetailKey stays
                        ' empty and nothing is inserted.
                        If .Row >= .FixedRows And .Row <= .Rows - 1 Then

                            selDetailKey = .RowData(.Row).ToString()
                        End If
                    End With
                    If selDetailKey <> "" Then

                        detKoBKBNet = .KoBKBNetDetailCol(selDetailKey)
                        ' Positions may only go under nodes with Kennung "ELENR"; any other target
                        ' gets the information box instead.
                        If detKoBKBNet.Kennung = "ELENR" Then
                            insPos = True
                        End If
                        If insPos Then


                            Dim sirCol As Collection = Nothing
                            ' The file name without its path becomes the text source. dbname is
                            ' the part before its first underscore. Example: a file named ABC_Teil
                            ' gives dbname "ABC" and textquelle "LB:ABC_Teil".
                            Dim objdb As String = Me.clsClip.sFile
                            Dim szFile As String = FunktionenNET.OhnePfad(objdb, True)
                            Dim dotIdx As Integer = szFile.IndexOf("_"c)
                            Dim dbname As String = szFile.Substring(0, dotIdx)
                            Dim textquelle As String = "LB:" + szFile
                            Dim idListe As String = Me.clsClip.sIDList
                            ' The clip ID list is separated by Chr(158); it is turned into commas,
                            ' and each part is trimmed and kept only if it parses as Long.
                            ' Example: "12", Chr(158), " 7", Chr(158), "x" becomes "12,7", so the
                            ' IN clauses below hold only numbers.
                            idListe = idListe.Replace(VB.Chr(158), ","c)
                            Dim gueltigeIDs As New List(Of String)
                            For Each idTeil As String In idListe.Split(","c)
                                Dim idWert As Long
                                If Long.TryParse(idTeil.Trim(), idWert) Then
                                    gueltigeIDs.Add(idWert.ToString())
                                End If
                            Next
                            idListe = String.Join(",", gueltigeIDs)
                            Dim idCL As String = "ID IN (" + idListe + ")"
                            Dim ORDERBY As String = "SelNr"
                            ' Texts are loaded ordered by SelNr so they are inserted in catalog
                            ' order.
                            sirCol = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(objdb, GetType(cBaseTEXTE), idCL, ORDERBY, Nothing, Nothing)

                            Dim varPreisSpalte As Short = modKoFunc.getPreisSpalteFromINI()
                            Dim preisCol As Collection = Nothing

                            ' Prices are loaded for the same IDs, but only from the price column
                            ' configured in the INI.
                            idCL = "POSID IN (" + idListe + ") AND SpaltenNummer = " + varPreisSpalte.ToString + " "
                            ORDERBY = "POSID"
                            preisCol = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(objdb, GetType(bpEleKatDB.cBasePreise), idCL, ORDERBY, Nothing, Nothing)

                            Dim detailParent As cKoBKBNetDetail
                            detailParent = detKoBKBNet

                            Dim einObjektDetailCol As New Collection
                            ' Each text takes the price whose POSID equals its ID; the first match
                            ' wins, and no match leaves 0. This is a linear scan of preisCol for
                            ' each text.
                            For Each met As cBaseTEXTE In sirCol
                                Dim preis As Decimal = 0
                                For Each pr As bpEleKatDB.cBasePreise In preisCol
                                    If pr.POSID = met.ID Then
                                        preis = pr.Preis
                                        Exit For
                                    End If
                                Next
                                ' detailParent starts as the selected node and becomes the node
                                ' just inserted after each pass, so every text lands after its
                                ' predecessor and SelNr order is kept. A heading or position
                                ' target gives its parent's ID, itself as predecessor
                                ' (elternLfdNr) and its next sibling as successor. Any other
                                ' target takes the text as its first child.
                                Dim elternID As Integer = 0
                                Dim elternLfdNr As Integer = 0
                                Dim nachbarUeberschriftID As Integer = 0
                                If detailParent.ELENRTyp = "UEBERSCHRIFT" Or detailParent.ELENRTyp = "POSITION" Then
                                    elternID = detailParent.KoBKBNetParent.GetParent(detailParent).ID
                                    elternLfdNr = detailParent.ID
                                    Dim nachbar As cKoBKBNetDetail = detailParent.KoBKBNetParent.GetNachbarNext(detailParent)
                                    If nachbar IsNot Nothing Then

                                        nachbarUeberschriftID = nachbar.ID
                                    End If
                                Else
                                    elternID = detailParent.ID
                                    elternLfdNr = 0
                                    Dim ersteTochterOberhalbDieserUeberschrift As cKoBKBNetDetail = detailParent.KoBKBNetParent.GetFirstChild(detailParent)
                                    If ersteTochterOberhalbDieserUeberschrift IsNot Nothing Then
                                        nachbarUeberschriftID = ersteTochterOberhalbDieserUeberschrift.ID
                                    End If
                                End If
                                Dim textquelleColl As Collection = New Collection
                                ' The source record keeps the database name, file, text ID, key,
                                ' SelNr, price column and time, linking the new entry to its
                                ' catalog text.
                                Dim txtquelle As New cTextQuelleLB(dbname, szFile, met.ID, met.Key, met.SelNr, varPreisSpalte, met.Zeit)
                                textquelleColl.Add(txtquelle)


                                ' PosKZ "N" creates a priced position; any other value creates a
                                ' heading from the Kurztext alone.
                                If met.PosKZ = "N" Then

                                    Dim vFaktor As Double = 1
                                    Dim selNr As Double = met.SelNr
                                    Dim bezKey As String
                                    ' The label key is SelNr as text unless the catalog Key is
                                    ' non-empty. Example: SelNr 3 with an empty Key gives "3"; Key
                                    ' "01.02" gives "01.02".
                                    bezKey = selNr.ToString
                                    If Not met.Key Is Nothing AndAlso met.Key <> "" Then
                                        bezKey = met.Key
                                    End If
                                    ' In replace mode, the replaced position's quantity factor is
                                    ' kept only when the units match. Example: m2 replacing m2
                                    ' keeps factor 12.5; m replacing m2 starts at 1.
                                    If _POSITIONErsetzenMode AndAlso met.Dimension = detKoBKBNet.Dimension Then vFaktor = detKoBKBNet.ELEFaktor
                                    Dim phase As String = ""
                                    detailParent = .insELEPosition(elternID, elternLfdNr, nachbarUeberschriftID, bezKey, met.Kurztext, met.Langtext, Nothing, Nothing, Nothing, dbname, met.Din18, met.DinNrNeu06, met.DinNrNeu, met.DinNr, met.AKSNr, phase, preis, vFaktor, "NNN", met.Dimension, textquelleColl, False, textquelle)
                                    einObjektDetailCol.Add(detailParent)

                                Else
                                    detailParent = .insELEUeberschrift(elternID, elternLfdNr, nachbarUeberschriftID, met.Kurztext, textquelleColl)
                                End If


                            Next

                            ' The old position is deleted only when the selected node is a
                            ' position and at least one position, not just headings, was inserted.
                            ' detKoBKBNet then points at the last inserted node for recalculation
                            ' and refill. Whenever the selection was a position, the catalog is
                            ' hidden and replace mode ends, even if nothing was inserted.
                            If _POSITIONErsetzenMode Then
                                If detKoBKBNet.ELENRTyp = "POSITION" And detailParent IsNot Nothing Then
                                    If einObjektDetailCol.Count > 0 Then


                                        'dass es immer auf übergeordnter Überschrifte Level, auch wenn röpisition als Ueberschrift gsetzt wurde
                                        .delELEPosition(detKoBKBNet.ID)
                                        detKoBKBNet = detailParent

                                    End If
                                    Me.clsStammtexte.bHide()
                                    Me._POSITIONErsetzenMode = False
                                End If
                            End If
                            ' First the unit price of the enclosing element is recalculated, then
                            ' the totals with "GPSCHAETZ".
                            Dim eleBKBDetail As cKoBKBNetDetail = .GetElementEingebunden(detKoBKBNet)
                            .NewCalcELE_EP(eleBKBDetail)
                            .NewCalc(eleBKBDetail, "GPSCHAETZ", Nothing, False)

                            ' For a heading or position target, the grid is refilled from its
                            ' parent so the new siblings appear next to it.
                            Dim fillDetailParent As cKoBKBNetDetail = detKoBKBNet
                            If detKoBKBNet.ELENRTyp = "UEBERSCHRIFT" Or detKoBKBNet.ELENRTyp = "POSITION" Then
                                fillDetailParent = .GetParent(detKoBKBNet)
                            End If
                            Dim childCol As Collection = .getAllDirectChildsBKBNetDetail(fillDetailParent)
                            For Each kobknDetail As cKoBKBNetDetail In childCol
                                kobknDetail.WertChanged = True
                            Next
                            ' Selection moves one row down, where the first entry inserted after
                            ' the selected node appears, clamped to the last row. Example: row 5
                            ' of 20 gives 6; row 19 of 20 stays 19.
                            Dim aktuellerRow As Integer = Me.C1FlexRootElementDetail.Row
                            Call Me.fill_flex(fillDetailParent)
                            Me.refresh_flex()
                            Me.C1FlexRootElementDetail.Row = -1
                            If aktuellerRow + 1 > Me.C1FlexRootElementDetail.Rows - 1 Then
                                Me.C1FlexRootElementDetail.Row = Me.C1FlexRootElementDetail.Rows - 1
                            Else
                                Me.C1FlexRootElementDetail.Row = aktuellerRow + 1
                            End If

                            Me.txtELERootEP.Text = Me.mvarElementRoot.EP.ToString("#,###,###,##0.00")

                            ' The new rows get the flex_newdetail image in the fixed column;
                            ' Erstzen passes on whether this run was a replacement.
                            Call modKoFunc.markDeMarkFixedColForDetailsInGrid(Me.C1FlexRootElementDetail, einObjektDetailCol, My.Resources.flex_newdetail, Erstzen)
                        Else


                            ' Shown when the selected node is not an ELENR node.
                            Dim titel1 As String = Trt("Hier kann keine 'Position' erstellt werden!")
                            Dim titel2 As String = "'" + Trt("Position") + "'"
                            Dim titel3 As String = Trt("einfügen")
                            MsgBox(titel1, MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, titel2 & titel3)

                        End If
                    End If
                End With

            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as AddStammtextPositionen, but the entries come from a sirAdos Baudaten string
    ''' parsed by clsGetBaudatenClass. An empty string or a hidden form does nothing. Off the UI
    ''' thread, it re-invokes itself with the same string.
    ''' </summary>
    Private Sub AddSiradosbaudatenPositionen(parData As String)

        If Not parData = "" Then
            Dim baudaten As bp_GetBaudaten.clsGetBaudaten = Nothing
            Dim positionen As Integer = 0
            Dim einfuegenAnz As Integer = 0
            If Me.Visible = True Then

                Dim Erstzen As Boolean = Me._POSITIONErsetzenMode
                If Me.InvokeRequired Then
                    Me.Invoke(New Action(Of String)(AddressOf AddSiradosbaudatenPositionen), parData)
                    If modDebug.IsDesignNET Then
                        Debugger.Break()
                    End If
                    Exit Sub
                End If
                If Not Me.schaetzungAktuell Is Nothing AndAlso Me.schaetzungAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                    Dim insPos As Boolean = False
                    With Me.schaetzungAktuell
                        If .BruttoFlag = True And modKoFunc.MYDigitsBruttoEle >= 2 And modKoFunc.MYDigitsBruttoEle <= 5 Then
                            Me.MYNumberFormatEP4Detail = modKoFunc.MYNumberFormatEPBruttoEle
                        Else
                            Me.MYNumberFormatEP4Detail = modKoFunc.MYNumberFormatEP
                        End If
                        ' The VAT rate comes from the estimate, or from the current project when
                        ' that is 0; it is needed for the gross conversion below.
                        Dim mwst As Double = .MWStLosBauFre
                        If mwst = 0 Then
                            Dim ProNrStr As String = modGlobal.KoProjektAktuell.ProNr
                            mwst = modKoFunc.GetMWSTSatz(ProNrStr)
                        End If

                        Dim selDetailKey As String = ""
                        Dim detKoBKBNet As cKoBKBNetDetail

                        With Me.C1FlexRootElementDetail
                            If .Row >= .FixedRows And .Row <= .Rows - 1 Then

                                selDetailKey = .RowData(.Row).ToString()
                            End If
                        End With
                        If selDetailKey <> "" Then

                            detKoBKBNet = .KoBKBNetDetailCol(selDetailKey)
                            If detKoBKBNet.Kennung = "ELENR" Then
                                insPos = True
                            End If
                            If insPos Then

                                ' A parse exception, or a string yielding zero entries, sets
                                ' insPos to False and leads to the same information box as an
                                ' invalid target.
                                Try
                                    baudaten = New bp_GetBaudaten.clsGetBaudatenClass
                                    Dim textString As String = Nothing
                                    If baudaten.GetBaudatenFromString(parData, textString) Then

                                        positionen = baudaten.colSirBaudaten.Count
                                    End If

                                Catch ex As Exception
                                    insPos = False
                                End Try
                                If positionen = 0 Then
                                    insPos = False

                                End If
                            End If

                            If insPos Then

                                Dim varPreisSpalte As Short = modKoFunc.getPreisSpalteFromINI()
                                Dim nachVergabePreis As Boolean = modKoFunc.getKalkPreisWantedFromINI()

                                Dim detailParent As cKoBKBNetDetail
                                detailParent = detKoBKBNet

                                Dim einObjektDetailCol As New Collection
                                ' Entries without a Dimension are skipped and not counted.
                                For Each baud As bp_GetBaudaten.clsGetBaudaten In baudaten.colSirBaudaten
                                    If baud.Dimension <> "" Then
                                        Dim POSIDCode As String = baud.LBNr
                                        Dim EP As Decimal = 0
                                        ' Price column 2 selects Mittelpreis and 3 selects
                                        ' BisPreis; any other value selects VonPreis. A non-zero
                                        ' Kalkulationspreis overrides these when the INI asks for
                                        ' it.
                                        Select Case varPreisSpalte
                                            Case 2
                                                EP = baud.Mittelpreis
                                            Case 3
                                                EP = baud.BisPreis
                                            Case Else
                                                EP = baud.VonPreis
                                        End Select
                                        If baud.Kalkulationspreis <> 0 And nachVergabePreis = True Then EP = baud.Kalkulationspreis


                                        ' Gross conversion adds the VAT share. Example: EP 100 at
                                        ' 19 becomes 100 + 100 / 100 * 19 = 119.
                                        If .BruttoFlag Then
                                            EP = EP + (EP / 100 * mwst)
                                        End If

                                        Dim elternID As Integer = 0
                                        Dim elternLfdNr As Integer = 0
                                        Dim nachbarUeberschriftID As Integer = 0
                                        If detailParent.ELENRTyp = "UEBERSCHRIFT" Or detailParent.ELENRTyp = "POSITION" Then
                                            elternID = detailParent.KoBKBNetParent.GetParent(detailParent).ID
                                            elternLfdNr = detailParent.ID
                                            Dim nachbar As cKoBKBNetDetail = detailParent.KoBKBNetParent.GetNachbarNext(detailParent)
                                            If nachbar IsNot Nothing Then

                                                nachbarUeberschriftID = nachbar.ID
                                            End If
                                        Else
                                            elternID = detailParent.ID
                                            elternLfdNr = 0
                                            Dim ersteTochterOberhalbDieserUeberschrift As cKoBKBNetDetail = detailParent.KoBKBNetParent.GetFirstChild(detailParent)
                                            If ersteTochterOberhalbDieserUeberschrift IsNot Nothing Then
                                                nachbarUeberschriftID = ersteTochterOberhalbDieserUeberschrift.ID
                                            End If
                                        End If
                                        Dim textquelleColl As Collection = New Collection
                                        Dim txtquelle As New cTextQuelleSIRADOS(baud.PositionsNummer)
                                        textquelleColl.Add(txtquelle)
                                        ' The label names the source as sirAdos plus the position
                                        ' number.
                                        Dim bez As String = ""
                                        If Not textquelleColl Is Nothing Then
                                            bez = "sirAdos " + baud.PositionsNummer
                                        End If

                                        Dim vFaktor As Double = 1

                                        If _POSITIONErsetzenMode AndAlso baud.Dimension = detKoBKBNet.Dimension Then vFaktor = detKoBKBNet.ELEFaktor

                                        Dim posNrText As String = baud.PositionsNummer
                                        ' The long text is passed as a byte array, and LBNr takes
                                        ' the argument slot that the catalog path fills with the
                                        ' database name. Only non-Nothing results are collected
                                        ' and counted.
                                        detailParent = .insELEPosition(elternID, elternLfdNr, nachbarUeberschriftID, posNrText, baud.Kurztext, ModBpIniNET.TextStringToByteArray(baud.Langtext), Nothing, Nothing, Nothing, POSIDCode, baud.DIN276_18, baud.DIN276, "", "", "", "", EP, vFaktor, "NNN", baud.Dimension, textquelleColl, False, bez)
                                        If detailParent IsNot Nothing Then

                                            einObjektDetailCol.Add(detailParent)
                                            einfuegenAnz += 1
                                        End If
                                    End If
                                Next

                                ' Here the recalculation and child flagging run before the
                                ' replaced position is deleted below, whereas the catalog path
                                ' deletes first.
                                Dim eleBKBDetail As cKoBKBNetDetail = .GetElementEingebunden(detKoBKBNet)
                                .NewCalcELE_EP(eleBKBDetail)
                                .NewCalc(eleBKBDetail, "GPSCHAETZ", Nothing, False)


                                Dim fillDetailParent As cKoBKBNetDetail = detKoBKBNet
                                If detKoBKBNet.ELENRTyp = "UEBERSCHRIFT" Or detKoBKBNet.ELENRTyp = "POSITION" Then
                                    fillDetailParent = .GetParent(detKoBKBNet)
                                End If
                                Dim childCol As Collection = .getAllDirectChildsBKBNetDetail(fillDetailParent)
                                For Each kobknDetail As cKoBKBNetDetail In childCol
                                    kobknDetail.WertChanged = True
                                Next

                                ' Replace mode ends whenever the selection was a position; unlike
                                ' the catalog path, no catalog is hidden here.
                                If _POSITIONErsetzenMode Then
                                    If detKoBKBNet.ELENRTyp = "POSITION" Then
                                        If einObjektDetailCol.Count > 0 Then


                                            'dass es immer auf übergeordnter Überschrifte Level, auch wenn röpisition als Ueberschrift gsetzt wurde
                                            .delELEPosition(detKoBKBNet.ID)
                                            detKoBKBNet = detailParent

                                        End If

                                        Me._POSITIONErsetzenMode = False
                                    End If
                                End If
                                Call Me.fill_flex(fillDetailParent)
                                Call Me.refresh_flex()
                                ' Selection stays at the current index instead of moving down,
                                ' clamped to the last row.
                                Dim gewaehlteZeile As Integer = Me.C1FlexRootElementDetail.Row
                                Me.C1FlexRootElementDetail.Row = -1
                                If gewaehlteZeile > Me.C1FlexRootElementDetail.Rows - 1 Then
                                    Me.C1FlexRootElementDetail.Row = Me.C1FlexRootElementDetail.Rows - 1
                                Else
                                    Me.C1FlexRootElementDetail.Row = gewaehlteZeile
                                End If


                                Me.txtELERootEP.Text = Me.mvarElementRoot.EP.ToString("#,###,###,##0.00")

                                Call modKoFunc.markDeMarkFixedColForDetailsInGrid(Me.C1FlexRootElementDetail, einObjektDetailCol, My.Resources.flex_newdetail, Erstzen)
                            Else


                                Dim titel1 As String = Trt("Hier kann keine 'Position' erstellt werden!")
                                Dim titel2 As String = "'" + Trt("Position") + "'"
                                Dim titel3 As String = Trt("einfügen")
                                MsgBox(titel1, MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, titel2 & titel3)

                            End If
                        End If
                    End With

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Behandelt das Schliessen des Stammdatenkatalogs.
    ''' 
    ''' </summary>
    ''' <param name="bChanged"></param>
    ''' <remarks>Dieses Sub wird aufgerufen, wenn der Stammdatenkatalog geschlossen wird</remarks>
    Private Sub clsStammtexte_Schliessen(ByRef bChanged As Boolean)
        ' Remembers the catalog database for the next opening. It also empties the clip table that
        ' TakeData reads, so an old selection is not handed over again.
        Me.LastStammtextDB = Me.clsStammtexte.sLvDbName
        If Me.clsClip IsNot Nothing Then
            Me.clsClip.Clear(bp_Runtime.enumCLIP_DeleteArea.CLIP_ClipTable)
        End If
        Me.clsStammtexte.bHide()
    End Sub
#End Region

#End Region

End Class
