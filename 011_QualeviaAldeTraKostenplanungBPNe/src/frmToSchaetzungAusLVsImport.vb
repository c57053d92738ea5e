' A dialog that collects settings for building an estimate (Schätzung) from the service
' specifications (LVs) of a project. The caller fills the public fields before showing it. On
' first activation the form loads the project and LVs from them and preselects the controls. The
' user can pick another project or a subset of LVs. OK validates the input, writes the controls
' back into the same fields, sets OkPressed and closes. Throughout the form, txtLVNrs.Tag holds
' the chosen LV IDs as a comma-separated string, with an empty string meaning all LVs of the
' project.
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB

Public Class frmToSchaetzungAusLVsImport


    ''' <summary>
    ''' Set to True only by btnOk_Click after all checks pass; cancel and the window close button
    ''' leave it False.
    ''' </summary>
    Public OkPressed As Boolean = False
    Public ProNr As String = ""
    ''' <summary>
    ''' Input and output: empty or the translated word for "ALLE" means every LV of the project;
    ''' otherwise only entries made of digits are used.
    ''' </summary>
    Public LVIDsToTakeSepByKomma As String = "" '"123455,124254"
    Public SchaetzungBez As String = "" 'Eine Zeichenkette
    Public SchaetzungAktivSetzen As Boolean = False
    Public SchaetzungWaehrung As String = "" '"DM" oder "EURO",...
    Public SchaetzungMWSTLosBauFre As Double = 0.0 'z.B. 16.5 für 16,5%
    Public KostenberechnungsArt As String = "" 'RP=rechnungsprüfungssummen LA=Auftragssummen KA=aktueller Kostenstand LV=LV-Summen
    Public KostengruppenArt As String = "" 'DIN276, bzw. ganz neu auch Leistungsbereiche

    'Brutto oder Netto
    Public Brutto As Boolean = False
    'Los- oder BT-Gliederung übernehmen
    Public MitLos As Boolean = False
    Public MitBT As Boolean = False

    ''' <summary>
    ''' Activated fires each time the window regains focus, so this flag limits the initialisation
    ''' to the first activation after Load.
    ''' </summary>
    Private comeFromLoad As Boolean = True


    Private Sub frmSchaetzungAusLVsErstellen_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If comeFromLoad = True Then

            Dim KGArtNameProjektKunde As String = ""

            'Beim Oeffnen wird das Projekt selektiert, aus dem Daten geholt werden sollen
            Dim ProZiel As New cBaseProjekt
            ' The project is looked up by number; an ID of 0 or less after Laden is treated as not
            ' found.
            ProZiel.ProNr = Me.ProNr
            ProZiel.Laden()
            If ProZiel.ID > 0 Then
                Me.txtProNr.Text = ProZiel.ProNr
                Me.txtProBez.Text = ProZiel.ProBez
                Me.txtProBez.Tag = ProZiel.ID
                ' Remembered so that the customer-specific cost group scheme of this project can
                ' be offered in cobKGArt below.
                KGArtNameProjektKunde = ProZiel.KGFrei_Name1

                Me.grbProjekt.Enabled = True

                'LVs ermitteln
                If Me.LVIDsToTakeSepByKomma.Trim = "" Or Me.LVIDsToTakeSepByKomma.Trim = Trt("ALLE") Then
                    'ALLE werden genommen
                    Dim LVList As New Collection
                    Dim whereClause As String = "ProjektID = " & ProZiel.ID
                    Dim sortClause As String = "LVNr"
                    LVList = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(New cBaseLVHeader().FullDatabaseName, GetType(cBaseLVHeader), whereClause, sortClause, Nothing, Nothing)
                    Dim ErstellteIDs As String = ""
                    Dim BezTrt As String = Trt("ALLE")
                    For Each CurLV As cBaseLVHeader In LVList
                        ErstellteIDs = ErstellteIDs & CurLV.ID & ","
                    Next
                    If ErstellteIDs.EndsWith(",") Then
                        ErstellteIDs = ErstellteIDs.Substring(0, ErstellteIDs.Length - 1)
                    End If
                    Me.txtLVNrs.Text = BezTrt
                    ' An empty Tag is the convention for all LVs; btnOk_Click copies it back
                    ' unchanged into LVIDsToTakeSepByKomma.
                    Me.txtLVNrs.Tag = ""
                Else
                    'Es würden nur bestimmte LVs mitkommen
                    Dim LVList As New Collection
                    ' Keeps only trimmed tokens made entirely of digits, so for example " 12, a3
                    ' ,45," becomes "12,45" before it goes into the IN clause.
                    Dim lvIDListe As String = String.Join(",", Me.LVIDsToTakeSepByKomma.Split(","c).Select(Function(t) t.Trim()).Where(Function(t) t <> "" AndAlso t.All(Function(c) Char.IsDigit(c))))
                    ' The ProjektID condition drops IDs that belong to other projects, so the Tag
                    ' afterwards holds only LVs of this project.
                    Dim whereClause As String = "ProjektID = " & ProZiel.ID & " AND ID IN (" & lvIDListe & ")"
                    Dim sortClause As String = "LVNr"
                    LVList = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(New cBaseLVHeader().FullDatabaseName, GetType(cBaseLVHeader), whereClause, sortClause, Nothing, Nothing)
                    Dim ErstellteIDs As String = ""
                    Dim ErstellteNrs As String = ""
                    For Each CurLV As cBaseLVHeader In LVList
                        ErstellteIDs = ErstellteIDs & CurLV.ID & ","
                        ErstellteNrs = ErstellteNrs & CurLV.LVNr & ", "
                    Next
                    If ErstellteIDs.EndsWith(",") Then
                        ErstellteIDs = ErstellteIDs.Substring(0, ErstellteIDs.Length - 1)
                    End If
                    ' Removes the trailing separator, e.g. "01, 02, " becomes "01, 02".
                    If ErstellteNrs.EndsWith(", ") Then
                        ErstellteNrs = ErstellteNrs.Substring(0, ErstellteNrs.Length - 2)
                    End If
                    Me.txtLVNrs.Text = ErstellteNrs
                    Me.txtLVNrs.Tag = ErstellteIDs
                End If
            Else
                Me.txtProNr.Text = ""
                Me.txtProBez.Text = ""
                ' Tag 0 is what btnLVAuswahl_Click checks to refuse the LV selection while no
                ' project is chosen.
                Me.txtProBez.Tag = 0
                Me.grbProjekt.Enabled = True
            End If
            'ENDE Projekt laden

            'Parameter ermitteln
            Me.txtBezeichnungZiel.Text = Me.SchaetzungBez
            Me.chkSchaetzungAKTIVsetzen.Checked = Me.SchaetzungAktivSetzen

            'SetErstelleLVspositionenSelektiver
            Select Case Me.KostenberechnungsArt
                Case "LV"
                    Me.rabMitLVMenge.Checked = True
                Case "LA"
                    Me.rabMitAuftragsMenge.Checked = True
                Case "RP"
                    Me.rabMitVerbauterMenge.Checked = True
                Case "KA"
                    Me.rabMitAktuellemKostenstand.Checked = True
                Case Else
                    Me.rabMitLVMenge.Checked = True
            End Select

            'KGs ermitteln und setzen
            Dim col As Collection = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(New cBaseKostenGrpHead().FullDatabaseName, GetType(cBaseKostenGrpHead), "VonKunde = FALSE OR Name = '" & Replace(KGArtNameProjektKunde, "'", "''") & "'", "VonKunde, Name", Nothing, Nothing)

            ' Stays 0 when KostengruppenArt matches no scheme, so the first entry is preselected.
            Dim indexSelected As Integer = 0
            For Each gHd As cBaseKostenGrpHead In col
                ' The combo box shows display names; btnOk_Click and cobKGArt_SelectedIndexChanged
                ' map them back with GetNameFromAnzeigeName.
                Me.cobKGArt.Items.Add(cKoKostenGrpHead.GetAnzeigeNameFromName(gHd.Name))
                If Me.KostengruppenArt = gHd.Name Then
                    indexSelected = Me.cobKGArt.Items.Count - 1
                End If
            Next
            ' Changing the selected index raises cobKGArt_SelectedIndexChanged, which fills the
            ' description box for the preselected scheme.
            Me.cobKGArt.SelectedIndex = indexSelected

            'BruttoNetto
            If Me.Brutto = True Then
                Me.rbBrutto.Checked = True
            Else
                Me.rbNetto.Checked = True
            End If

            If ProZiel.ID > 0 Then
                ' Only called with a known project; the check boxes below are then set from MitLos
                ' and MitBT.
                isLosBtVorhanden(ProZiel.ID, Me.txtLVNrs.Tag.ToString, Me.MitLos, Me.MitBT)
            End If

            Me.chbMitLosGliederung.Checked = Me.MitLos
            Me.chbMitBTGliederung.Checked = Me.MitBT

            'Diese 2 Abschnitte werden hier nicht verwendet
            Me.chbMitLosGliederung.Enabled = False
            ' Disabled, so the user cannot change these flags here; btnOk_Click still copies their
            ' checked state back.
            Me.chbMitBTGliederung.Enabled = False
            'ENDE

            comeFromLoad = False
        End If

    End Sub

    Private Sub frmSchaetzungAusLVsErstellen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        comeFromLoad = True
        ' Load runs before Activated, so comeFromLoad is already True when the first Activated
        ' event runs the initialisation.
        TransForm(Me, Nothing)
    End Sub

    Private Sub btnPRJAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPRJAuswahl.Click
        ' True offers every project, not only those with BKBNet rows; Nothing means the user
        ' cancelled or no project exists.
        Dim ProZiel As cBaseProjekt = Me.projektAuswahlSingleGlobal(True, 0)
        If Not ProZiel Is Nothing Then
            Me.txtProNr.Text = ProZiel.ProNr
            Me.txtProBez.Text = ProZiel.ProBez
            Me.txtProBez.Tag = ProZiel.ID
            ' A new project invalidates any earlier LV choice, so the selection resets to all LVs.
            Me.txtLVNrs.Text = Trt("ALLE")
            Me.txtLVNrs.Tag = ""
            isLosBtVorhanden(ProZiel.ID, Me.txtLVNrs.Tag.ToString, Me.MitLos, Me.MitBT)
            Me.chbMitLosGliederung.Checked = Me.MitLos
            Me.chbMitBTGliederung.Checked = Me.MitBT
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        'PROJEKT-ZIEL
        Me.ProNr = Me.txtProNr.Text
        ' Validation runs in order project, cost calculation, sorting; the first failure shows a
        ' message, moves focus and keeps the dialog open without setting OkPressed.
        If Me.ProNr = "" Then
            MsgBox(Trt("Projekt fehlt !!!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Schätzung erstellen aus LVs"))
            Me.txtProNr.Focus()
            Exit Sub
        End If

        'PROJEKT-QUELLE
        Me.LVIDsToTakeSepByKomma = Me.txtLVNrs.Tag.ToString()

        'SCHÄTZUNG-ZIEL
        Me.SchaetzungBez = Me.txtBezeichnungZiel.Text
        Me.SchaetzungAktivSetzen = Me.chkSchaetzungAKTIVsetzen.Checked

        ' Kostenberechnung
        If Me.rabMitLVMenge.Checked = True Then
            Me.KostenberechnungsArt = "LV"
        End If
        If Me.rabMitAuftragsMenge.Checked = True Then
            Me.KostenberechnungsArt = "LA"
        End If
        If Me.rabMitVerbauterMenge.Checked = True Then
            Me.KostenberechnungsArt = "RP"
        End If
        If Me.rabMitAktuellemKostenstand.Checked = True Then
            Me.KostenberechnungsArt = "KA"
        End If
        ' Reached only if no option is checked and the field was empty on input; the field is then
        ' reset to LV before returning.
        If Me.KostenberechnungsArt = "" Then
            MsgBox(Trt("Kostenberchnungsart fehlt !!!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Schätzung erstellen aus LVs"))
            Me.KostenberechnungsArt = "LV"
            Me.rabMitAuftragsMenge.Focus()
            Exit Sub
        End If

        ' An empty result means the displayed text maps to no scheme name.
        Me.KostengruppenArt = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cobKGArt.Text)
        If Me.KostengruppenArt = "" Then
            MsgBox(Trt("Sortierung fehlt !!!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Schätzung erstellen aus LVs"))
            Me.cobKGArt.Focus()
            Exit Sub
        End If

        'BruttoNetto
        Me.Brutto = Me.rbBrutto.Checked
        Me.MitLos = Me.chbMitLosGliederung.Checked
        Me.MitBT = Me.chbMitBTGliederung.Checked

        ' Set only after every field has been written back, so a True value always comes with a
        ' complete set of outputs.
        Me.OkPressed = True
        ' Closed from ShowDialog the form stays, so the caller can still read the public fields.
        ' OkPressed stays False on cancel.
        Me.Close()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        ' Leaves OkPressed False and keeps the public fields at their input values.
        Me.Close()
    End Sub

    Private Sub cobKGArt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobKGArt.SelectedIndexChanged
        Dim kgHd As New cBaseKostenGrpHead
        kgHd.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cobKGArt.Text)
        kgHd.Laden()
        ' The description is updated only when the scheme exists; otherwise the previous text
        ' stays.
        If kgHd.ID > 0 Then
            Me.txtKGArtBez.Text = kgHd.Bezeichnung
        End If
    End Sub


#Region "Projekt and LV abfrage"
    ''' <summary>
    ''' Shows a single-select list of projects and loads the chosen one; returns Nothing when the
    ''' query returns no rows or the picker returns an ID of 0 or less. parIDToPositionTo is passed
    ''' on as the row to position to.
    ''' </summary>
    Private Function projektAuswahlSingleGlobal(ByVal parAlle As Boolean, ByVal parIDToPositionTo As Integer) As cBaseProjekt
        Dim frmAusw As frmAuswahl
        Dim tmpOk As Integer = 0
        Dim tmpProjekt As New cBaseProjekt

        Dim selection As String = ""
        Dim proj As cBaseProjekt = Nothing

        If parAlle Then
            selection = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez FROM [Projekt] ORDER BY [Projekt].[ProNr]"
        Else
            'Holt nur Projekte, die auch DBKs haben:
            selection = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez FROM [Projekt] INNER JOIN [BKBNet] ON [BKBNet].[ProjektID] = [Projekt].[ID] ORDER BY [Projekt].[ProNr]"
        End If

        'PROZIEL
        Dim ColOfHashTable As List(Of System.Collections.Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(tmpProjekt.FullDatabaseName, selection)
        If ColOfHashTable.Count > 0 Then
            frmAusw = New frmAuswahl()
            frmAusw.typeOfObjects = tmpProjekt.GetType
            frmAusw.bWithMultilineSelect = False
            frmAusw.CollOfHashtable = ColOfHashTable
            frmAusw.lIDToPositionTo = parIDToPositionTo
            frmAusw.ShowDialog()
            tmpOk = frmAusw.RetID

            If tmpOk > 0 Then
                proj = New cBaseProjekt
                proj.ID = tmpOk
                proj.Laden()
            End If
        End If
        Return proj
    End Function

    ''' <summary>
    ''' Lets the user pick several LVs of a project, updates txtLVNrs and returns the chosen IDs as
    ''' a comma-separated string, or "" for all LVs.
    ''' </summary>
    Private Function LVAuswahlMulti(ByVal parProId As Integer) As String
        Dim retVal As String = ""
        Dim CollOfLV As Collection

        Dim sortClause As String = "LVNr"

        Dim whereClause As String = "ProjektID = " & parProId
        CollOfLV = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(New cBaseLVHeader().FullDatabaseName, GetType(cBaseLVHeader), whereClause, sortClause, Nothing, Nothing)

        Dim CollOfOK As New Collection
        CollOfOK.Clear()
        For Each LV As cBaseLVHeader In CollOfLV
            ' The key "I" plus the ID lets the chosen IDs be mapped back to their LV headers
            ' below; entries with ID 0 or less are left out.
            If LV.ID > 0 Then CollOfOK.Add(LV, "I" & LV.ID)
        Next
        Dim AnzahlLVs As Integer = CollOfOK.Count

        Dim frmAusw As frmAuswahl
        If CollOfOK.Count > 0 Then
            frmAusw = New frmAuswahl
            frmAusw.typeOfObjects = GetType(cBaseLVHeader)
            frmAusw.bWithMultilineSelect = True
            frmAusw.bWithEdit = False
            frmAusw.CollOfSingleDBObjects = CollOfOK
            frmAusw.ShowDialog()
            '
            'Zugriff auf ein Array: Die Werte abklopfen
            Dim vorherTag As String = Me.txtLVNrs.Tag.ToString()
            Me.txtLVNrs.Tag = frmAusw.RetID
            If frmAusw.RetID > 0 Then
                retVal = frmAusw.RetIDs
                Dim ArrayIDs() As String
                ArrayIDs = retVal.Split(","c)
                ' Picking every LV is stored as "" (all); e.g. with LVs 5, 7 and 9, picking all
                ' three gives "ALLE", while picking 5 and 9 gives Tag "5,9" and the text shows
                ' their LV numbers.
                If ArrayIDs.Length = AnzahlLVs Then
                    Me.txtLVNrs.Text = Trt("ALLE")
                    retVal = ""
                    Me.txtLVNrs.Tag = retVal
                Else
                    Me.txtLVNrs.Text = ""
                    For Each CurLV_ID As String In ArrayIDs
                        Me.txtLVNrs.Text = Me.txtLVNrs.Text & CType(CollOfOK("I" & CurLV_ID), cBaseLVHeader).LVNr & ", "
                    Next
                    If Me.txtLVNrs.Text.EndsWith(" ") Then
                        ' Cuts the trailing ", " added after the last LV number.
                        Me.txtLVNrs.Text = Me.txtLVNrs.Text.Substring(0, Me.txtLVNrs.Text.Length - 2)
                    End If
                    Me.txtLVNrs.Tag = frmAusw.RetIDs
                End If
            Else
                ' A cancelled picker keeps the current choice: "" if all LVs were shown, otherwise
                ' the saved IDs.
                If Me.txtLVNrs.Text = Trt("ALLE") Then
                    retVal = ""
                    Me.txtLVNrs.Tag = retVal
                Else
                    retVal = vorherTag
                    Me.txtLVNrs.Tag = retVal
                End If
            End If
        End If

        Return retVal
    End Function

    Private Sub btnLVAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLVAuswahl.Click
        ' A Tag of "0" means no project is chosen yet; a Tag that is not numeric gives project ID
        ' 0.
        If Me.txtProBez.Tag.ToString <> "0" Then
            Dim ProID As Integer = 0
            If IsNumeric(Me.txtProBez.Tag.ToString) Then
                ProID = Integer.Parse(Me.txtProBez.Tag.ToString)
            End If
            Dim ret As String = ""
            ret = LVAuswahlMulti(ProID)
            ' LVAuswahlMulti has already set the Tag; this stores the same returned string again,
            ' including "" when the project has no LVs.
            Me.txtLVNrs.Tag = ret

            ' Rechecked after each LV choice so that the Los and BT flags follow the current
            ' selection.
            isLosBtVorhanden(ProID, Me.txtLVNrs.Tag.ToString, Me.MitLos, Me.MitBT)


            Me.chbMitLosGliederung.Checked = Me.MitLos
            Me.chbMitBTGliederung.Checked = Me.MitBT
        Else
            MsgBox(Trt("Bitte wählen Sie erst ein Projekt"))
        End If
    End Sub


#End Region

End Class
