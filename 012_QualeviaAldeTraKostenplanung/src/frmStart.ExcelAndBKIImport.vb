' Handles the project tree and the estimate detail grid of the start form: type-ahead search in
' the project tree, importing estimates from Excel or BKI files, inserting GEWO_276 subgroups,
' granting rights, and filling detail cells through percentage, price and cost-group choices. Both
' import paths follow the same order. An importer returns the new estimate ID. The project node is
' reselected with the AfterSelect handler detached. The importing user gets owner rights on the
' estimate key. The tree is then walked down to the new estimate node. The handlers share the
' current project in KoProjektAktuell, the tree tvProjekte and the grid C1FlexGridClassicDetail.
' Every grid edit is routed through flexDetailAfterEdit so that the estimate data follows the
' cell.
Imports System.ComponentModel
Imports System.IO
Imports System.Data.SqlTypes
Imports System.Runtime.InteropServices.ComTypes
Imports Qualevia.AldeTra.BPStrukturIdReturn
Imports Qualevia.Allgemein.BPSearchDialogNET
Imports C1.C1Excel
Imports C1.Win.C1Ribbon
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports System.Data.SqlClient

Imports BenutzerverwaltungNetLib.FunktionenNET

Imports BPMassen.ModMassenGlobalsNet

Imports MDIEinlesen
Imports BpKostengruppenSucheCREANET

Imports C1.C1Excel.XFont

Imports bp_dXML
Imports LadeBauphasen
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea

Imports Qualevia.AldeTra.BPStrukturIdReturn.modUserVerwLoginNET

Imports BPSAPImportNET.ClsFilterNET

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "LB/DIN Detailanzeige"

#End Region

#Region " Vom Windows Form Designer generierter Code "

#End Region
    ''' <summary>
    ''' Type-ahead search: each typed character is added to the shared search buffer and the node
    ''' key returned by clsSearchInTreeView.Search is selected. Typing is ignored while a node label
    ''' is being edited, so the label editor still gets the keys.
    ''' </summary>
    Private Sub tvProjekte_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tvProjekte.KeyPress
        Dim Node As TreeNode = tvProjekte.SelectedNode
        If Node IsNot Nothing AndAlso Node.IsEditing Then Exit Sub
        ' A "*" key is left out of the buffer, but the search below still runs with the unchanged
        ' buffer.
        If e.KeyChar.ToString() <> "*" Then
            clsSearchInTreeView.Buffer = clsSearchInTreeView.Buffer + e.KeyChar.ToString()
        End If

        Dim sKey As String = clsSearchInTreeView.Search()
        If sKey <> "" Then
            ' Find with searchAllChildren True looks through the whole tree, and the first match
            ' is selected, which raises AfterSelect like a mouse selection.
            Dim tnFound As TreeNode = tvProjekte.Nodes.Find(sKey, True)(0)
            tvProjekte.SelectedNode = tnFound
        End If
    End Sub

    ''' <summary>
    ''' Ends the search timer of clsSearchInTreeView when focus leaves the tree.
    ''' </summary>
    Private Sub tvProjekte_Leave(sender As Object, e As EventArgs) Handles tvProjekte.Leave
        clsSearchInTreeView.EndTimer()
    End Sub
    Private Sub mnuAusExcel_Click(sender As Object, e As EventArgs) Handles mnuAusExcel.Click
        ExcelImportSchaetzung()
    End Sub

    ''' <summary>
    ''' Asks for one Excel file, lets doTheExcelImport create a new estimate in the current project,
    ''' and then moves the tree selection onto that estimate. Does nothing when no project is
    ''' current or the dialog is cancelled. Exceptions are shown in a message box, and the wait
    ''' cursor is always reset in Finally.
    ''' </summary>
    Private Sub ExcelImportSchaetzung()
        Dim KoProjekt As cKoProjekt = KoProjektAktuell

        If KoProjekt Is Nothing Then Return

        OFDialog.Title = Trt("Auswahl der Excel-Datei für Schätzungsimport")
        OFDialog.Multiselect = False
        OFDialog.CheckPathExists = True
        OFDialog.CheckFileExists = True
        OFDialog.Filter = "Excel Dateien (*.xls, *.xlsx)|*.xls*"
        If OFDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim fileExcel As String = OFDialog.FileName.Trim()

        If fileExcel = "" Then Exit Sub

        ' The check is case-sensitive and looks only at the name without extension, so
        ' "Kosten_ELEMENT.xlsx" is refused while "Kosten_element.xlsx" is imported.
        If IO.Path.GetFileNameWithoutExtension(fileExcel).EndsWith("ELEMENT") Then
            MsgBox(Trt("Elementkalkulationen können nicht importiert werden."), vbInformation Or vbSystemModal, Trt("Excel Import"))
            Exit Sub
        End If

        Try
            StartCursorAnimation(False)

            ' A positive return value is the ID of the created estimate. Zero or less skips all
            ' tree positioning.
            Dim iNeueSchaetzung As Integer = doTheExcelImport(fileExcel, KoProjekt)

            If iNeueSchaetzung > 0 Then
                ' Estimates are keyed "K" plus their ID in KoBKBNetCol and in the tree. For
                ' example, ID 17 gives "K17".
                Dim key As String = "K" & iNeueSchaetzung.ToString()
                KoProjekt.KoBKBNetAktuell = KoProjekt.KoBKBNetCol(key)
                ' The handler is detached so that selecting the top-level project node "P" plus
                ' the project ID does not run the AfterSelect logic in between. Nodes.Find with
                ' False searches only the root level.
                RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect 'Gleiches
                tvProjekte.SelectedNode = tvProjekte.Nodes.Find("P" & KoProjekt.ID.ToString(), False)(0)
                AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect 'Gleiches
                ' A count of 1 means this import created the project's first estimate. A child
                ' node keyed "K" plus the project ID (not the estimate ID) is then added to mark
                ' that estimates exist.
                If KoProjekt.KoBKBNetCol.Count = 1 Then
                    tvProjekte.SelectedNode.Nodes.Add( _
                        ("K" & KoProjekt.ID.ToString()), "Kostenschaetzung vorhanden", _
                        "book_closed_pro", "book_open_pro")
                End If

                ' The project node is reselected, this time with the handler attached, and then
                ' collapsed and expanded again so that its child nodes reflect the new estimate.
                tvProjekte.SelectedNode = tvProjekte.Nodes.Find("P" & KoProjekt.ID.ToString(), False)(0)

                tvProjekte.SelectedNode.Collapse()
                tvProjekte.SelectedNode.Expand()

                If KoProjekt.KoBKBNetAktuell IsNot Nothing Then

                    'Gruppe und Besitzer ebenfalls anlegen, da das Projekt noch nicht angelegt ist
                    If Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                        ' The rights key of a project's estimates is the project number plus
                        ' ".BP3KS". For example, ProNr "4711" gives "4711.BP3KS". The logged-in
                        ' user gets rights on it and the flags are mirrored into the in-memory
                        ' dictionary before VererbeBerechtigung is called.
                        Dim sTyp As String = "KS"
                        Dim sKey As String = KoProjektAktuell.ProNr & ".BP3KS"
                        SetBerechtigungen(Qualevia.AldeTra.BPStrukturIdReturn.modUserVerwLoginNET.lLoggedInUserId, sTyp, sKey, True, True, True, False)
                        SetBerechtigungenInDic(sTyp, sKey, True, True, True, Nothing)
                        VererbeBerechtigung(sTyp, sKey)
                    End If

                    RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                    ' Below the project node, the estimate is grouped under a node keyed "X" plus
                    ' its NachLBoderDIN value. That group node is selected without firing
                    ' AfterSelect.
                    tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find("X" & KoProjekt.KoBKBNetAktuell.NachLBoderDIN, False)(0)
                    AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                    tvProjekte.SelectedNode.Expand()
                    ' Only this last selection, of the estimate node itself, runs with AfterSelect
                    ' attached, so the estimate is loaded once.
                    tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find(key, False)(0)
                End If
            End If
        Catch ex As Exception
            MsgBox("ExcelImportSchaetzung:" & vbCrLf & ex.Message, vbInformation Or vbSystemModal, "KPL")
        Finally
            EndCursorAnimation()
        End Try
    End Sub
    Private Sub popmnuAlleGEWO276UntergruppenEinfuegen_Click(sender As Object, _
        e As System.EventArgs) Handles popmnuAlleGEWO276UntergruppenEinfuegen.Click

        If Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
            addGEWO_276Untergruppen(KoProjektAktuell.KoBKBNetAktuell)
        End If

    End Sub
    ''' <summary>
    ''' Adds level-4 cost groups under every level-3 detail of an estimate whose structure is
    ''' "GEWO_276", taking them from the cost-group head of the same name. Afterwards the detail
    ''' grid is rebuilt from the estimate's detail tree.
    ''' </summary>
    Private Sub addGEWO_276Untergruppen(ByVal parKoBKBNet As cKoBKBNet)
        Dim bBearbeitungsFlag As Boolean
        Dim KoKostenGrpHead As cKoKostenGrpHead
        Dim KoBKBNetDetail As cKoBKBNetDetail

        If parKoBKBNet Is Nothing Then Return
        ' Any other structure is left unchanged.
        If parKoBKBNet.NachLBoderDIN <> "GEWO_276" Then Return

        bBearbeitungsFlag = True
        KoKostenGrpHead = New cKoKostenGrpHead
        KoKostenGrpHead.Name = parKoBKBNet.NachLBoderDIN
        KoKostenGrpHead.Laden()
        ' An ID of zero or less after Laden means no cost-group head with that name exists, so
        ' nothing is inserted.
        If KoKostenGrpHead.ID <= 0 Then
            bBearbeitungsFlag = False
        End If

        If bBearbeitungsFlag Then

            'Cursor als Sanduhr darstellen
            StartCursorAnimation(False)

            Try
                ' The detail that was current before the insert is kept and handed to fillFlexNeu
                ' when the grid is refilled.
                KoBKBNetDetail = parKoBKBNet.KoBKBNetDetailAktuell

                Dim iGewuenschteStufe As Integer = 4

                ' Level-3 details are matched to cost-group details by number. Details without a
                ' matching cost-group detail or tree node are skipped.
                Dim dicBKBDetailDINNRColOfStufe As Hashtable = parKoBKBNet.getBKBDetailDINNRColOfStufe(3)
                For Each bpBKBNetDetail As cKoBKBNetDetail In dicBKBDetailDINNRColOfStufe.Values
                    Dim bpKostenGrpDetail As cKoKostenGrpDetail = KoKostenGrpHead.GetDetailByNumber(bpBKBNetDetail.Nr)
                    Debug.Print("Detail-Nr: " & bpBKBNetDetail.Nr)
                    If bpKostenGrpDetail IsNot Nothing Then
                        Dim oTreeNode As System.Windows.Forms.TreeNode = KoKostenGrpHead.GetTreeNodeById(bpKostenGrpDetail.ID)
                        If oTreeNode IsNot Nothing Then
                            ' Inserts into KoProjektAktuell.KoBKBNetAktuell rather than into
                            ' parKoBKBNet. The popup handler passes exactly that object.
                            KoProjektAktuell.KoBKBNetAktuell.insKostengruppen(bpBKBNetDetail.ID, oTreeNode, "", iGewuenschteStufe)
                        End If
                    End If
                Next

                'Das neue Wurzelverzeichnis holen
                Dim nodeTree As TreeNode = KoProjektAktuell.KoBKBNetAktuell.TvDetailTree.Nodes(0)

                ' The highlight of the current row is removed before the rows are rebuilt.
                zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)

                'Die Zeilen neu befüllen
                fillFlexNeu(nodeTree, KoBKBNetDetail, True)

                ' Widens the NR column as well as shrinking it, to fit the inserted numbers.
                FlexNetSpaltenOptimierenAuchVergroessern(C1FlexGridClassicDetail, C1FlexGridClassicDetail.ColIndex("NR"), 0)

            Catch ex As Exception
                MsgBox("Sub insKostengruppen: " & ex.Message, MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, GlobalAppName)
            Finally
                EndCursorAnimation()
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Opens the rights dialog for the project (type "PR", key ProNr) in project view, otherwise
    ''' for its estimates (type "KS", key ProNr plus ".BP3KS").
    ''' </summary>
    Private Sub mnuBerechtigungsvergabe_Click(sender As Object, e As System.EventArgs) Handles mnuBerechtigungsvergabe.Click
        If Not KoProjektAktuell Is Nothing Then
            Dim sTyp As String = ""
            Dim sKey As String = ""
            If bIsProjektView = True Then
                sTyp = "PR"
                sKey = KoProjektAktuell.ProNr
            Else
                sTyp = "KS"
                sKey = KoProjektAktuell.ProNr & ".BP3KS"
            End If
            ShowBerechtigungsVergabe(sTyp, sKey)
        End If
    End Sub

    ''' <summary>
    ''' Enables the rights menu entry only for an owner of the same type and key that the click
    ''' handler uses. The two key computations must stay in step. A hidden entry is left as it is.
    ''' </summary>
    Private Sub mnuExtras_DropDownOpening(sender As Object, e As EventArgs) Handles mnuExtras.DropDownOpening
        If mnuBerechtigungsvergabe.Visible Then
            If KoProjektAktuell Is Nothing Then
                mnuBerechtigungsvergabe.Enabled = False
            Else
                Dim sTyp As String = ""
                Dim sKey As String = ""
                If bIsProjektView = True Then
                    sTyp = "PR"
                    sKey = KoProjektAktuell.ProNr
                Else
                    sTyp = "KS"
                    sKey = KoProjektAktuell.ProNr & ".BP3KS"
                End If
                If UserIstBesitzerFromDic(sTyp, sKey, Nothing) Then
                    mnuBerechtigungsvergabe.Enabled = True
                Else
                    mnuBerechtigungsvergabe.Enabled = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the current texts of all six status labels and hands them back to SetStatusBarLabels,
    ''' so the labels are laid out again for the new width with unchanged content.
    ''' </summary>
    Private Sub StatusBar_Resize(sender As Object, e As EventArgs) Handles StatusBar.Resize
        Dim sLBDetAnzeige As String = LBAktDetailAnzeige.Text
        Dim TextLBBruttoNetto As String = LBBruttoNetto.Text
        Dim TextAktiveSchaetzung As String = LBAktiveSchaetzung.Text
        Dim TextLBPhaseSchaetzung As String = LBPhaseSchaetzung.Text
        Dim TextLBLesestatus As String = LBLesestatus.Text
        Dim TextLBPosition As String = LBPosition.Text

        SetStatusBarLabels(sLBDetAnzeige, TextLBBruttoNetto, TextAktiveSchaetzung, TextLBPhaseSchaetzung, TextLBLesestatus, TextLBPosition)

    End Sub

    ''' <summary>
    ''' Imports one or more BKI project files chosen in the BKI browser, asking for import options
    ''' per file. The tree is then positioned on the resulting estimate in the same way as after an
    ''' Excel import.
    ''' </summary>
    Private Sub mnuAusBKI_Click(sender As Object, e As EventArgs) Handles mnuAusBKI.Click
        Dim selKo As cKoProjekt = KoProjektAktuell

        If selKo Is Nothing Then Exit Sub

        Dim iNeueSchaetzung As Integer = 0
        ' Captured before any import. True when the project had no estimate yet, which decides
        ' whether the "Kostenschaetzung vorhanden" node is added afterwards.
        Dim bNeuAnzulegeneSchaetzung As Boolean = (selKo.KoBKBNetCol.Count = 0)

        Dim sFilesBKIName As Collection
        sFilesBKIName = clsBKIImport.ShowBKIProjektBrowser()

        ' Missing files and files whose XML content is blank are skipped without a message.
        For Each sFileBKI As String In sFilesBKIName
            If IO.File.Exists(sFileBKI) = False Then Continue For

            Dim sXMLContent As String
            sXMLContent = clsBKIImport.GetBKIXMLStr(sFileBKI)

            If sXMLContent.Trim() = "" Then Continue For

            Dim frmBKIOptions As frmBKIOptions
            Dim sNachLBoderDIN As String
            Dim iBisStufe As Integer
            Dim bAuchNachLB As Boolean

            frmBKIOptions = New frmBKIOptions()
            frmBKIOptions.lblImportWas.Text = "Importieren von: " & sFileBKI
            frmBKIOptions.ShowDialog()
            ' Cancelling the options dialog skips only this file. The remaining files are still
            ' offered.
            If Not frmBKIOptions.OKPressed Then
                frmBKIOptions.Dispose()
                Continue For
            Else

                Try
                    'Parameter können geändert worden sein, daher erst nach Cancel abfragen

                    sNachLBoderDIN = frmBKIOptions.Out_NachLBoderDIN
                    iBisStufe = frmBKIOptions.Out_BisStufe
                    bAuchNachLB = frmBKIOptions.Out_AuchNachLB

                    'Cursor als Sanduhr darstellen
                    StartCursorAnimation(False)

                    ' Overwritten for each imported file, so the tree is positioned on the value
                    ' returned for the latest file. A file whose import throws keeps the previous
                    ' value.
                    iNeueSchaetzung = clsBKIImport.CreateSchaetzungFromBKIXMLStr( _
                        sXMLContent, selKo, sNachLBoderDIN, iBisStufe, bAuchNachLB)
                Catch ex As Exception
                    ' The cursor is reset before the message box so that the message is shown with
                    ' a normal cursor. Finally resets it again.
                    EndCursorAnimation()
                    MsgBox(Trt("Fehler beim Erstellen einer Schätzung aus BKI!") & vbCrLf & ex.Message, _
                        vbInformation Or vbSystemModal, Trt("BKI Import"))
                Finally
                    'Cursor als Normal darstellen
                    EndCursorAnimation()
                    If frmBKIOptions IsNot Nothing Then
                        frmBKIOptions.Dispose()
                        frmBKIOptions = Nothing
                    End If
                End Try
            End If

        Next

        Try
            'Cursor als Sanduhr darstellen
            StartCursorAnimation(False)

            ' Same positioning sequence as in ExcelImportSchaetzung, but the first-estimate node
            ' depends on the flag captured before the loop instead of the collection count.
            If iNeueSchaetzung > 0 Then
                Dim key As String = "K" & iNeueSchaetzung.ToString
                selKo.KoBKBNetAktuell = selKo.KoBKBNetCol(key)
                RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect 'Gleiches
                tvProjekte.SelectedNode = tvProjekte.Nodes.Find("P" & selKo.ID.ToString(), False)(0)
                AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect 'Gleiches
                If bNeuAnzulegeneSchaetzung Then
                    tvProjekte.SelectedNode.Nodes.Add( _
                        ("K" & selKo.ID.ToString()), "Kostenschaetzung vorhanden", _
                        "book_closed_pro", "book_open_pro")
                End If

                tvProjekte.SelectedNode = tvProjekte.Nodes.Find("P" & selKo.ID.ToString(), False)(0)

                tvProjekte.SelectedNode.Collapse()
                tvProjekte.SelectedNode.Expand()

                If selKo.KoBKBNetAktuell IsNot Nothing Then

                    'Gruppe und Besitzer ebenfalls anlegen, da das Projekt noch nicht angelegt ist
                    If Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                        Dim sTyp As String = "KS"
                        Dim sKey As String = KoProjektAktuell.ProNr & ".BP3KS"
                        SetBerechtigungen(Qualevia.AldeTra.BPStrukturIdReturn.modUserVerwLoginNET.lLoggedInUserId, sTyp, sKey, True, True, True, False)
                        SetBerechtigungenInDic(sTyp, sKey, True, True, True, Nothing)
                        VererbeBerechtigung(sTyp, sKey)
                    End If

                    RemoveHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                    tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find("X" & selKo.KoBKBNetAktuell.NachLBoderDIN, False)(0)
                    AddHandler tvProjekte.AfterSelect, AddressOf tvProjekte_AfterSelect
                    tvProjekte.SelectedNode.Expand()
                    tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find(key, False)(0)
                End If
            End If
        Catch ex As Exception
            ' Positioning errors are reported only in a development environment. Otherwise they
            ' are swallowed.
            If FunktionenNET.bIstEntwicklungNET() = True Then
                MsgBox("mnuAusBKI_Click: Fehler beim Positionieren" & vbCrLf & ex.Message, vbInformation Or vbSystemModal, "KPL")
            End If
        Finally
            'Cursor als Normal darstellen
            EndCursorAnimation()
        End Try

    End Sub

    ''' <summary>
    ''' Writes a KG 700 amount into the current grid cell as a percentage of the summed GPSchaetz of
    ''' KG 300 and KG 400. The percentage entered is remembered as a setting for the next call.
    ''' </summary>
    Private Sub popmnuKG700ProzentualZuKG300KG400_Click(sender As Object, e As EventArgs)
        Dim sPrz, sEingabe As String, dPrz As Double

        ' The last used percentage, or "0,00" if none is stored, becomes the default in the input
        ' box.
        sPrz = Bechwin_Eintrag("KOSTENPLANUNG", "KG700PRZ", "0,00")
        sEingabe = myInputBox(Me, sPrz)

        ' myInputBox returns "" on cancel, so cancelling ends here.
        If sEingabe Is Nothing OrElse sEingabe = "" Then Exit Sub

        dPrz = 0
        ' Parsed with the current culture. Only 0 to 100 is accepted, and 0 ends silently without
        ' changing the cell.
        If Double.TryParse(sEingabe, dPrz) AndAlso dPrz >= 0 AndAlso dPrz <= 100 Then
            If dPrz = 0 Then Exit Sub

            ' KG 300 and KG 400 are looked up among the KG or LB details that share the Pfad of
            ' the current detail. The loop stops once both are found.
            Dim sParentPfad As String = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell.Pfad
            Dim det300 As cKoBKBNetDetail = Nothing
            Dim det400 As cKoBKBNetDetail = Nothing
            For Each det As cKoBKBNetDetail In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Values
                If det.DetailIsKGorLB AndAlso det.Pfad = sParentPfad Then
                    If det.Nr = "300" Then det300 = det
                    If det.Nr = "400" Then det400 = det
                    If det300 IsNot Nothing AndAlso det400 IsNot Nothing Then Exit For
                End If
            Next
            Dim dKostBasis As Double = 0.0
            If det300 IsNot Nothing Then dKostBasis = dKostBasis + Convert.ToDouble(det300.GPSchaetz)
            If det400 IsNot Nothing Then dKostBasis = dKostBasis + Convert.ToDouble(det400.GPSchaetz)

            ' Example: 300 at 100000 and 400 at 50000 with 5 % gives 150000 * 5 / 100 = 7500.00. A
            ' missing group counts as 0, and midpoints round away from zero to two decimals.
            Dim dKost As Double = Math.Round(dKostBasis * dPrz / 100, 2, MidpointRounding.AwayFromZero)
            ' A result of 0 leaves both the cell and the stored percentage unchanged.
            If dKost <> 0 Then
                Dim iRow As Integer = C1FlexGridClassicDetail.Row
                Dim iCol As Integer = C1FlexGridClassicDetail.Col

                C1FlexGridClassicDetail.TextMatrix(iRow, iCol) = dKost.ToString("#,###,###,##0.00")

                ' Runs the normal after-edit processing so that the typed-in value reaches the
                ' estimate detail.
                flexDetailAfterEdit(iRow, iCol, False, False)

                sPrz = dPrz.ToString("#,###,###,##0.00")
                Bechwin_Schreiben("KOSTENPLANUNG", "KG700PRZ", sPrz)
            End If
        Else
            'Fehlerhafte Eingabe!
            MsgBox(Trt("Fehlerhafte Eingabe!"), vbSystemModal, Trt("Prozentsatz"))
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Shows frmInputBox modally for a percentage and returns the entered text. Returns "" unless
    ''' the dialog ends with OK.
    ''' </summary>
    Private Function myInputBox(parFrmOwner As Form, ByVal parDefaultValue As String) As String
        Dim PrzFrm As frmInputBox, sText As String

        PrzFrm = New frmInputBox
        sText = ""
        PrzFrm.txtPrzSatz.Text = ""

        If Not parDefaultValue Is Nothing Then
            ' A non-numeric default is dropped and the box starts empty.
            If IsNumeric(parDefaultValue) Then
                PrzFrm.txtPrzSatz.Text = parDefaultValue
            End If
        End If

        If PrzFrm.ShowDialog(parFrmOwner) = Windows.Forms.DialogResult.OK Then
            If PrzFrm.txtPrzSatz.Text IsNot Nothing Then sText = PrzFrm.txtPrzSatz.Text
        End If

        PrzFrm.Close()
        PrzFrm.Dispose()
        PrzFrm = Nothing

        Return sText
    End Function

    ''' <summary>
    ''' Lets the user pick a unit price for the current EP cell from the library text the row came
    ''' from. It writes the price into the cell and records the chosen price column in the row's
    ''' text-source history.
    ''' </summary>
    Private Sub popmnuPreisWahl_Click(sender As Object, e As EventArgs)
        Dim FCK As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        FCK = C1FlexGridClassicDetail

        If Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
            Dim tgtKoBkbNet As cKoBKBNet
            tgtKoBkbNet = KoProjektAktuell.KoBKBNetAktuell


            Dim iRow As Integer = FCK.Row
            Dim iCol As Integer = FCK.Col
            ' The current cell must lie inside the scrollable grid area and in the column keyed
            ' "EP". Otherwise nothing happens.
            If iRow < FCK.FixedRows Or iRow > FCK.Rows - 1 Then Exit Sub
            If iCol < FCK.FixedCols Or iCol > FCK.Cols - 1 Then Exit Sub

            If FCK.ColKey(iCol) <> "EP" Then Exit Sub

            ' RowData of a detail row holds the key of its detail in KoBKBNetDetailCol.
            Dim RowID As String = FCK.RowData(iRow).ToString()
            Dim tgtBkbNetDetail As cKoBKBNetDetail
            tgtBkbNetDetail = tgtKoBkbNet.KoBKBNetDetailCol(RowID)


            Dim txtQuelleCol As Microsoft.VisualBasic.Collection
            txtQuelleCol = tgtBkbNetDetail.GetCollectionOfTextQuellen()

            Dim TxtQuelle As cTextQuelleLB = Nothing
            For Each Item In txtQuelleCol
                ' The exact type is compared, so only a plain cTextQuelleLB qualifies. The first
                ' one in the collection is used.
                If Item.GetType().Equals(GetType(cTextQuelleLB)) Then
                    TxtQuelle = CType(Item, cTextQuelleLB)
                    Exit For
                End If
            Next

            Dim ok As Boolean = False
            ' The price column starts at 1 and is replaced by the column stored in the text
            ' source, if there is one.
            Dim OutSaveNewVersionFromBibliothek As Short = 1

            Dim Txtname As String = ""
            Dim TextID As Integer = 0

            If Not TxtQuelle Is Nothing Then
                Txtname = TxtQuelle.LBDBNameOhneExt
                TextID = TxtQuelle.TexteID
                OutSaveNewVersionFromBibliothek = TxtQuelle.PreisSpalte
            End If

            ' Without both a library name and a text ID there is nothing to choose from.
            If Txtname = "" Or TextID = 0 Then
                Exit Sub
            Else
                'Mehrwertsteuer wieder beachten bei der Preiswahl
                Dim parMwst As Double = 0.0
                ' VAT is passed only for gross estimates. Otherwise 0 is used.
                If tgtKoBkbNet.BruttoFlag = True Then parMwst = tgtBkbNetDetail.MWSt
                Dim BezugsdatumSchaetzung As Date = New Date()
                ' With the setting absent the default -1 converts to True, so bIndexPreise is
                ' False and the reference date below is read.
                Dim bIndexPreise As Boolean = Not CBool(Bechwin_Eintrag(GlobalAppName, "TakeIndexPreis", -1))
                If bIndexPreise = False Then
                    'Bezugsdatum soll hier direkt aus dem Eintrag bezogen werden und nicht aus dem Detail
                    Dim DInputStr As String = Bechwin_Eintrag(GlobalAppName, "IndexPreisBezugsdatum", "")
                    ' Only a value containing "/" is converted. QuarterToDate must return day,
                    ' month and year at character positions 0-1, 3-4 and 6-9.
                    If DInputStr.Contains("/") = True Then
                        Dim DInputStrNeu As String = QuarterToDate(DInputStr, "")
                        Dim DInputStrTag As String = DInputStrNeu.Substring(0, 2)
                        Dim DInputStrMonat As String = DInputStrNeu.Substring(3, 2)
                        Dim DInputStrJahr As String = DInputStrNeu.Substring(6, 4)
                        Dim iTag As Integer = 0
                        Dim iMonat As Integer = 0
                        Dim iJahr As Integer = 0
                        Dim bParseOK As Boolean = True
                        If Integer.TryParse(DInputStrJahr, iJahr) = False Then bParseOK = False
                        If Integer.TryParse(DInputStrMonat, iMonat) = False Then bParseOK = False
                        If Integer.TryParse(DInputStrTag, iTag) = False Then bParseOK = False
                        ' If any part fails to parse, or the value has no "/", the reference date
                        ' stays at the default Date value.
                        If bParseOK = True Then
                            'Parsen der Werte hat geklappt
                            BezugsdatumSchaetzung = New Date(iJahr, iMonat, iTag)
                        End If
                    End If
                End If
                Dim dummy As Decimal

                dummy = PreisWahl(False, Txtname, TextID, parMwst, BezugsdatumSchaetzung, _
                                 bIndexPreise, True, OutSaveNewVersionFromBibliothek, ok)
                ' Only a confirmed choice changes anything. The returned price goes into the cell,
                ' and the price column is stored back into the text source.
                If ok Then
                    If TxtQuelle IsNot Nothing Then
                        TxtQuelle.PreisSpalte = OutSaveNewVersionFromBibliothek
                        ' The text-source collection is serialized to XML again so that the
                        ' changed PreisSpalte is kept in the detail's history.
                        tgtBkbNetDetail.TextQuelleHistory = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(txtQuelleCol)
                    End If
                    FCK.TextMatrix(iRow, iCol) = dummy.ToString("#,###,###,##0.00")
                    flexDetailAfterEdit(iRow, iCol, False, False)
                End If

            End If
            FCK = Nothing
        End If
    End Sub


    ''' <summary>
    ''' When the current column is LBNR, lets the user choose a trade section (Leistungsbereich) and
    ''' writes its number into every selected row that is visible and not locked.
    ''' </summary>
    Private Sub popmnuLBAuswahl_Click(sender As Object, e As EventArgs) Handles popmnuLBAuswahl.Click
        Dim fckView As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        fckView = CType(C1FlexGridClassicDetail, C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
        Dim col As Integer = fckView.Col()
        Dim colKey As String = fckView.ColKey(col).ToUpper()
        If colKey = "LBNR" Then 'Falls die Details neben der KG-300 auch LB enthält
            Dim actLB As String = fckView.TextMatrix(fckView.Row, fckView.Col).ToString().Trim()
            Dim actLBID As Integer = 0

            Dim bpKostenGrpDetail As cKoKostenGrpDetail

            ' The number already in the cell is looked up in the base cost-group head "LB" so that
            ' the dialog can preselect it. An unknown number leaves the ID at 0.
            If actLB <> "" Then
                'Look for Leistungsbereiche
                Dim bpBKGroupHead As New cBaseKostenGrpHead
                bpBKGroupHead.Name = "LB"
                bpBKGroupHead.Laden()
                If bpBKGroupHead.ID > 0 Then
                    Dim actBPBkGroupDetail As cBaseKostenGrpDetail
                    actBPBkGroupDetail = New cBaseKostenGrpDetail()
                    actBPBkGroupDetail.HeadID = bpBKGroupHead.ID
                    actBPBkGroupDetail.DINNummer = actLB
                    actBPBkGroupDetail.Laden()
                    If actBPBkGroupDetail.ID > 0 Then
                        'Aktuelle DIN ID setzen
                        actLBID = actBPBkGroupDetail.ID
                    End If
                End If
            End If
            bpKostenGrpDetail = kostengruppenAuswahlWahl("LB", Trt("Leistungsbereich Auswahl"), actLBID)
            If Not bpKostenGrpDetail Is Nothing Then
                Dim firstRow As Integer = fckView.Row
                Dim lastRow As Integer = fckView.Row
                ' The selection may be dragged upwards, so the bounds are ordered. For example, r1
                ' = 8 and r2 = 5 process rows 5 to 8.
                If fckView.Selection.IsValid Then
                    firstRow = Math.Min(fckView.Selection.r1, fckView.Selection.r2)
                    lastRow = Math.Max(fckView.Selection.r1, fckView.Selection.r2)
                End If

                Dim singleCell As Boolean = fckView.Selection.IsSingleCell
                For iRow As Integer = firstRow To lastRow
                    'Ausgeblendete Zeilen ausschließen
                    If Not fckView.RowHidden(iRow) Then
                        'Gesperrte Zellen ausnehmen
                        If Not fckView.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, _
                            iRow, fckView.ColIndex("LBNR")).Equals(ModC1FlexNetC.sperrFarbeFlex) Then
                            ' Locked cells are recognised by the back colour sperrFarbeFlex. Each
                            ' written cell runs flexDetailAfterEdit on its own.
                            fckView.TextMatrix(iRow, fckView.ColIndex("LBNR")) = bpKostenGrpDetail.DINNummer
                            flexDetailAfterEdit(iRow, fckView.ColIndex("LBNR"), False, False)
                        End If
                    End If
                Next
            End If
            fckView = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same row-wise fill as the LB choice, for the DIN 2008, DIN 2018 and free cost-group columns.
    ''' The value is written into the current column in every selected, visible, unlocked row.
    ''' </summary>
    Private Sub popmnuDINAuswahl_Click(sender As Object, e As EventArgs) Handles popmnuDINAuswahl.Click
        Dim fckView As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        fckView = CType(C1FlexGridClassicDetail, C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
        Dim col As Integer = fckView.Col()
        Dim colKey As String = fckView.ColKey(col).ToUpper()
        ' Column keys map to cost-group head names: DIN06NR to "DIN06", DIN18NR to "DIN18",
        ' DINFREINR to the project's KGFrei_Name1.
        If colKey = "DIN06NR" Or colKey = "DIN18NR" Or colKey = "DINFREINR" Then
            Dim kgName As String = "DIN06"
            Dim displayText As String = Trt("DIN 276:2008 Auswahl")
            If colKey = "DIN18NR" Then
                kgName = "DIN18"
                displayText = Trt("DIN 276:2018 Auswahl")
            End If
            If colKey = "DINFREINR" Then
                kgName = KoProjektAktuell.KGFrei_Name1
                displayText = Trt("Kostengruppen Auswahl (" & kgName & ")")
                ' A free cost-group column cannot be filled until the project has a free
                ' cost-group name.
                If kgName.Trim() = "" Then
                    MsgBox(Trt("Wählen Sie erst eine freie Kostengruppe für das Projekt"), vbSystemModal Or vbInformation, Trt("Freie Kostengruppe"))
                    Exit Sub
                End If
            End If
            ' The current cell value is resolved to a detail ID in the chosen head so that the
            ' dialog opens on it. An empty or unknown value gives 0.
            Dim actDIN As String = fckView.TextMatrix(fckView.Row, fckView.Col).ToString().Trim()
            Dim actDINID As Integer = 0

            Dim bpKostenGrpDetail As cKoKostenGrpDetail

            If actDIN <> "" Then
                'Look for DIN 18*
                Dim bpKostenGrpHead As New cBaseKostenGrpHead
                bpKostenGrpHead.Name = kgName.Trim()
                bpKostenGrpHead.Laden()
                If bpKostenGrpHead.ID > 0 Then
                    Dim bpKostenGrpDetail1 As cBaseKostenGrpDetail
                    bpKostenGrpDetail1 = New cBaseKostenGrpDetail()
                    bpKostenGrpDetail1.HeadID = bpKostenGrpHead.ID
                    bpKostenGrpDetail1.DINNummer = actDIN
                    bpKostenGrpDetail1.Laden()
                    If bpKostenGrpDetail1.ID > 0 Then
                        'Aktuelle DIN ID setzen
                        actDINID = bpKostenGrpDetail1.ID
                    End If
                End If
            End If
            'Abfrage über .ID Möglichkeit für auswahl der Überschrift, die dann selektiert wird
            bpKostenGrpDetail = kostengruppenAuswahlWahl(kgName.Trim(), displayText, actDINID)
            If Not bpKostenGrpDetail Is Nothing Then
                Dim firstRow As Integer = fckView.Row
                Dim lastRow As Integer = fckView.Row
                If fckView.Selection.IsValid Then
                    firstRow = Math.Min(fckView.Selection.r1, fckView.Selection.r2)
                    lastRow = Math.Max(fckView.Selection.r1, fckView.Selection.r2)
                End If

                Dim singleCell As Boolean = fckView.Selection.IsSingleCell
                For iRow As Integer = firstRow To lastRow
                    'Ausgeblendete Zeilen ausschließen
                    If Not fckView.RowHidden(iRow) Then
                        'Gesperrte Zellen ausnehmen
                        If Not fckView.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, _
                            iRow, col).Equals(ModC1FlexNetC.sperrFarbeFlex) Then
                            ' Unlike the LB handler, this uses the current column index, so all
                            ' three DIN columns share this code.
                            fckView.TextMatrix(iRow, col) = bpKostenGrpDetail.DINNummer
                            flexDetailAfterEdit(iRow, col, False, False)
                        End If
                    End If
                Next
            End If
            fckView = Nothing
        End If
    End Sub

End Class
