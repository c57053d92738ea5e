' Copies an existing cost estimate from a source project into a newly created estimate in a target
' project, either in full or as structure only. A caller sets KoBKBNetQuelle to prefill the source
' fields and propose the same project as target. The user can also pick projects and estimates
' through frmAuswahl lists filled by SQL queries. The chosen objects live in the Tag of
' txtQuellProNr, cboQuellSchaetzArt and txtZielProNr, and the TextChanged handlers reset those
' Tags whenever the text is edited, so btnOk_Click treats a non-null Tag as a confirmed choice.
' KoBKBNetZiel is only assigned when every step of the copy has run without an exception.
Imports BPCoreLib
Imports BPControlsNet

Public Class frmKostenschaeSpeichernUnter

    ''' <summary>
    ''' Backing field for EnableQuelleSelectable; the setter switches the four source-selection
    ''' controls together.
    ''' </summary>
    Private mvarEnableQuelleSelectable As Boolean
    ''' <summary>
    ''' Source estimate supplied by the caller; assigning it through the property refills the source
    ''' and target fields.
    ''' </summary>
    Private mvarKoBKBNetQuelle As cKoBKBNet
    ''' <summary>
    ''' Estimate created by a completed copy; stays Nothing if the copy was cancelled or threw.
    ''' </summary>
    Private mvarKoBKBNetZiel As cKoBKBNet
    ''' <summary>
    ''' Placeholder name: when the target name equals it, an empty name is passed to
    ''' neuKostenschaetzung.
    ''' </summary>
    Private Const NEU_SCHAETZUNG_BEZ As String = "$STANDARDNAME$"

    Public Sub New()

        InitializeComponent()

        ' While this flag is True, cboQuellSchaetzArt_TextChanged does nothing, so text set during
        ' TransForm leaves the Tags intact; it stays True if TransForm returns False.
        _InTransFormMe = True
        If TransForm(Me, Nothing) Then
            _InTransFormMe = False
        End If

    End Sub

    Public Property EnableQuelleSelectable() As Boolean
        Get
            EnableQuelleSelectable = mvarEnableQuelleSelectable
        End Get
        Set(ByVal Value As Boolean)

            ' With False the user can still change the target project, type and name, but not the
            ' source.
            mvarEnableQuelleSelectable = Value
            txtQuellProNr.Enabled = Value
            btnQuellProAuswahl.Enabled = Value
            cboQuellSchaetzArt.Enabled = Value
            btnQuellSchaetzAuswahl.Enabled = Value

        End Set
    End Property

    Public Property KoBKBNetQuelle() As cKoBKBNet
        Get
            KoBKBNetQuelle = mvarKoBKBNetQuelle
        End Get
        Set(ByVal Value As cKoBKBNet)

            ' Assigning Nothing stores it but changes no control, because FillQuelleControls exits
            ' early.
            mvarKoBKBNetQuelle = Value
            Call FillQuelleControls()

        End Set
    End Property

    Public ReadOnly Property KoBKBNetZiel() As cKoBKBNet
        Get
            KoBKBNetZiel = mvarKoBKBNetZiel
        End Get
    End Property


    ''' <summary>
    ''' Writes the source project and estimate into the source fields and their Tags, then, if the
    ''' estimate has a parent project, proposes that same project as target with a generated default
    ''' name.
    ''' </summary>
    Private Sub FillQuelleControls()


        If mvarKoBKBNetQuelle Is Nothing Then Exit Sub
        'Projekt
        If mvarKoBKBNetQuelle.KoProjektParent Is Nothing = False Then
            txtQuellProNr.Text = mvarKoBKBNetQuelle.KoProjektParent.ProNr
            txtQuellProBez.Text = mvarKoBKBNetQuelle.KoProjektParent.ProBez
            ' The Tag is assigned after the Text because setting Text fires
            ' txtQuellProNr_TextChanged, which clears this Tag and the estimate fields.
            txtQuellProNr.Tag = mvarKoBKBNetQuelle.KoProjektParent
        End If
        'Schätzung
        cboQuellSchaetzArt.Text = cKoKostenGrpHead.GetAnzeigeNameFromName(mvarKoBKBNetQuelle.NachLBoderDIN)
        txtQuellSchaetzBez.Text = mvarKoBKBNetQuelle.Bezeichnung
        cboQuellSchaetzArt.Tag = mvarKoBKBNetQuelle


        If mvarKoBKBNetQuelle.KoProjektParent Is Nothing = False Then
            'Projekt
            txtZielProNr.Text = mvarKoBKBNetQuelle.KoProjektParent.ProNr
            txtZielProBez.Text = mvarKoBKBNetQuelle.KoProjektParent.ProBez
            txtZielProNr.Tag = mvarKoBKBNetQuelle.KoProjektParent
            'Schätzung
            cboZielSchaetzArt.Text = cKoKostenGrpHead.GetAnzeigeNameFromName(mvarKoBKBNetQuelle.NachLBoderDIN)
            ' For element-based estimates the target type stays fixed; btnOk_Click also skips the
            ' type check for them.
            If mvarKoBKBNetQuelle.IsSchaetzungNachELEMENTE Then
                cboZielSchaetzArt.Enabled = False
            End If
            ' The proposed name comes from the project, based on the current time and whether the
            ' estimate is element-based.
            txtZielSchaetzBez.Text = mvarKoBKBNetQuelle.KoProjektParent.GetStandardBezForBKBNet(Date.Now, mvarKoBKBNetQuelle.IsSchaetzungNachELEMENTE)
            ' The target always receives a new estimate, so no existing one is bound here.
            cboZielSchaetzArt.Tag = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Runs the completeness checks in order; each failing check shows a message and returns with
    ''' the dialog still open. Then it cross-checks Tags against the visible texts, decides whether
    ''' only structure is copied, and performs the copy.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        'Prüfungen auf Vollständigkeit
        If txtQuellProNr.Tag Is Nothing Then
            MsgBox(Trt("Kein Quellprojekt spezifiziert! Kopieren nicht möglich."), MsgBoxStyle.Information, Trt("Kopieren Schätzung"))
            Exit Sub
        End If
        If cboQuellSchaetzArt.Tag Is Nothing Then
            MsgBox(Trt("Keine Quellschätzung spezifiziert! Kopieren nicht möglich."), MsgBoxStyle.Information, Trt("Kopieren Schätzung"))
            Exit Sub
        End If
        If txtZielProNr.Tag Is Nothing Then
            MsgBox(Trt("Kein Zielprojekt spezifiziert! Kopieren nicht möglich."), MsgBoxStyle.Information, Trt("Kopieren Schätzung"))
            Exit Sub
        End If
        If mvarKoBKBNetQuelle.IsSchaetzungNachELEMENTE = False Then
            ' The typed type must match a list entry exactly, otherwise it cannot be converted to
            ' a stored type name.
            If cboZielSchaetzArt.Items.Contains(cboZielSchaetzArt.Text) = False Then
                MsgBox(Trt("Spezifizieren Sie zunächst die Art der Zielschaetzung! Kopieren nicht möglich."), MsgBoxStyle.Information, Trt("Kopieren Schätzung"))
                cboZielSchaetzArt.Focus()
                Exit Sub
            End If
        End If
        If txtZielSchaetzBez.Text = "" Then
            MsgBox(Trt("Vergeben Sie zunächst eine Bezeichnung für die Zielschaetzung! Kopieren nicht möglich."), MsgBoxStyle.Information, Trt("Kopieren Schätzung"))
            txtZielSchaetzBez.Focus()
            Exit Sub
        End If

        Dim tmpQuellProjekt As cBaseProjekt
        tmpQuellProjekt = txtQuellProNr.Tag
        ' Guards against a Tag that no longer belongs to the number shown in the box.
        If tmpQuellProjekt.ProNr <> txtQuellProNr.Text Then
            MsgBox("Interner Fehler beim kopieren einer Schätzung: Unterschiedliche ProjektNummern (" & tmpQuellProjekt.ProNr & "; " & txtQuellProNr.Text & ") in Quelle!", MsgBoxStyle.Information, "Fehler beim Kopieren")
            Exit Sub
        End If


        Dim tmpQuellSchaetzung As cBaseBKBNet
        Dim tmpQuellElemtypName As String

        tmpQuellSchaetzung = cboQuellSchaetzArt.Tag
        tmpQuellElemtypName = cKoKostenGrpHead.GetNameFromAnzeigeName(cboQuellSchaetzArt.Text)
        ' For NachElemente estimates the name is converted once more from its upper-case form
        ' before the comparison below.
        If tmpQuellSchaetzung.NachLBoderDIN = cKoKostenGrpHead.NachElemente Then
            tmpQuellElemtypName = cKoKostenGrpHead.GetNameFromAnzeigeName(tmpQuellElemtypName.ToUpper)
        End If
        If tmpQuellSchaetzung.NachLBoderDIN <> cKoKostenGrpHead.GetNameFromAnzeigeName(tmpQuellElemtypName) Then
            MsgBox("Interner Fehler beim kopieren einer Schätzung: Unterschiedliche Schätzunstypen (" & tmpQuellSchaetzung.NachLBoderDIN & "; " & cboQuellSchaetzArt.Text & ") in Quelle!", MsgBoxStyle.Information, "Fehler beim Kopieren")
            Exit Sub
        End If

        Dim tmpZielProjekt As cBaseProjekt
        tmpZielProjekt = txtZielProNr.Tag

        If tmpZielProjekt.ProNr <> txtZielProNr.Text Then
            MsgBox("Interner Fehler beim kopieren einer Schätzung: Unterschiedliche ProjektNummern (" & tmpZielProjekt.ProNr & "; " & txtZielProNr.Text & ") in Ziel!", MsgBoxStyle.Information, "Fehler beim Kopieren")
            Exit Sub
        End If

        Dim tmpZielElemTyp As String
        Dim tmpZielElemtypName As String
        Dim tmpZielBezeichnung As String
        Dim tmpNurStruktur As Boolean
        Dim tmpMitWerten As Boolean
        Dim tmpMitMassenansaetzen As Boolean

        ' The source type is taken from the source combo and the target type from the target
        ' combo; when they differ only the structure can be copied.
        tmpZielElemtypName = cKoKostenGrpHead.GetNameFromAnzeigeName(cboQuellSchaetzArt.Text)
        tmpZielElemTyp = cKoKostenGrpHead.GetNameFromAnzeigeName(cboZielSchaetzArt.Text)
        tmpZielBezeichnung = txtZielSchaetzBez.Text
        If tmpZielBezeichnung = NEU_SCHAETZUNG_BEZ Then tmpZielBezeichnung = ""

        tmpNurStruktur = chkNurStruktur.Checked
        tmpMitWerten = chkMitWerten.Checked
        tmpMitMassenansaetzen = chkMitMassenansaetzen.Checked


        ' Example: source type A, target type B, structure-only unchecked: the user is asked, No
        ' aborts without closing, Yes forces a structure-only copy.
        If tmpZielElemTyp <> tmpZielElemtypName Then
            If tmpNurStruktur = False Then
                If MsgBox(Trt("Da die Schätzungsarten für Quelle und Ziel unterschiedlich sind kann nur die Struktur der Schätzung kopiert werden. Fortfahren?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Trt("Kopiere Schätzung")) <> MsgBoxResult.Yes Then Exit Sub
                tmpNurStruktur = True
            End If
        End If

        Try
            ' The form is locked during the copy; Finally unlocks it even after an exception.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' Both projects are reloaded into fresh cKoProjekt objects by ID instead of reusing
            ' the objects held in the Tags.
            Dim tmpQuellELEstruktur As cKoProjekt = New cKoProjekt
            tmpQuellELEstruktur.ID = tmpQuellProjekt.ID
            tmpQuellELEstruktur.Laden()

            ' Estimates are keyed by "K" plus their ID, e.g. ID 42 gives "K42".
            tmpQuellELEstruktur.KoBKBNetAktuell = tmpQuellELEstruktur.KoBKBNetCol.Item("K" & tmpQuellSchaetzung.ID)
            tmpQuellELEstruktur.KoBKBNetAktuell.Laden()

            Dim tmpZielEstruktur As cKoProjekt = New cKoProjekt
            tmpZielEstruktur.ID = tmpZielProjekt.ID
            tmpZielEstruktur.Laden()

            ' The new estimate takes gross flag, currency and the MWSt setting from the source;
            ' the lines after this work on KoBKBNetAktuell as the new estimate.
            tmpZielEstruktur.neuKostenschaetzung(tmpZielElemTyp, tmpZielBezeichnung, tmpQuellELEstruktur.KoBKBNetAktuell.BruttoFlag, tmpQuellELEstruktur.KoBKBNetAktuell.Waehrung, tmpQuellELEstruktur.KoBKBNetAktuell.MWStLosBauFre, 0, False)
            tmpZielEstruktur.KoBKBNetAktuell.Laden()

            Call tmpZielEstruktur.copyKostenschaetzung_MIT_INSERT_INTO_UND_CorrectParentIDsModified(tmpQuellELEstruktur.KoBKBNetAktuell, tmpZielEstruktur.KoBKBNetAktuell, tmpNurStruktur, tmpMitWerten, tmpMitMassenansaetzen, False)

            ' Reloaded after the copy so the returned object holds the copied content.
            tmpZielEstruktur.KoBKBNetAktuell.Laden()

            Me.mvarKoBKBNetZiel = tmpZielEstruktur.KoBKBNetAktuell

        Catch ex As Exception
            ' The exception is not rethrown; KoBKBNetZiel keeps its previous value and the dialog
            ' still closes.
            MsgBox(Trt("Es ist ein Fehler beim Kopieren einer Schätzung aufgetreten!"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Trt("Fehler beim 'Speichern unter'"))
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
        End Try
        Me.Close()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' If a source number is already typed, its project ID is looked up so the selection list opens
    ''' at that project.
    ''' </summary>
    Private Sub btnQuellProAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuellProAuswahl.Click

        Dim tmpProjektObj As cBaseProjekt

        Dim tmpIDToPositionTo As Integer = 0

        If txtQuellProNr.Text.Trim <> "" Then
            Dim tmpTempESTObj As cBaseProjekt
            tmpTempESTObj = New cBaseProjekt
            tmpTempESTObj.ProNr = txtQuellProNr.Text.Trim
            tmpTempESTObj.Laden()
            tmpIDToPositionTo = tmpTempESTObj.ID
        End If


        ' False limits the list to projects that have at least one estimate, since only those can
        ' serve as source.
        tmpProjektObj = Projektauswahl(False, tmpIDToPositionTo)

        If tmpProjektObj Is Nothing = False Then
            ' Text is set first because txtQuellProNr_TextChanged clears this Tag whenever the
            ' number changes.
            txtQuellProNr.Text = tmpProjektObj.ProNr
            txtQuellProBez.Text = tmpProjektObj.ProBez
            txtQuellProNr.Tag = tmpProjektObj
            cboQuellSchaetzArt.Tag = Nothing
            cboQuellSchaetzArt.Text = ""
            txtQuellSchaetzBez.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Queries the projects, shows them in a single-select frmAuswahl and returns the chosen
    ''' project loaded by ID; it returns Nothing when the query yields no rows or the dialog returns
    ''' no positive ID.
    ''' </summary>
    Private Function Projektauswahl(ByVal parAlle As Boolean, ByVal parIDToPositionTo As Integer) As cBaseProjekt

        Projektauswahl = Nothing

        Dim aCollHash As List(Of Hashtable)
        Dim tmpID As Integer

        Dim BaseProjektObj As cBaseProjekt = New cBaseProjekt
        Dim tmpStatement As String = ""

        If parAlle = True Then
            tmpStatement = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez " & _
                            "FROM [Projekt] ORDER BY [Projekt].[ProNr]"

        Else
            ' The INNER JOIN keeps only projects with estimates; DISTINCT removes the duplicates
            ' the join gives for projects with several estimates.
            tmpStatement = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez " & _
                            "FROM [Projekt] " & _
                            "INNER JOIN [BKBNet] ON [BKBNet].[ProjektID] = [Projekt].[ID] " & _
                            "ORDER BY [Projekt].[ProNr]"
        End If
        aCollHash = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(BaseProjektObj.FullDatabaseName, tmpStatement)

        ' With no rows the dialog is not shown at all and Nothing is returned.
        If aCollHash.Count > 0 Then
            Dim tmpfrmAuswahl As New frmAuswahl
            tmpfrmAuswahl.typeOfObjects = BaseProjektObj.GetType
            tmpfrmAuswahl.bWithMultilineSelect = False
            tmpfrmAuswahl.CollOfHashtable = aCollHash
            tmpfrmAuswahl.lIDToPositionTo = parIDToPositionTo
            tmpfrmAuswahl.ShowDialog()
            tmpID = tmpfrmAuswahl.RetID
            ' RetID is read before Dispose.
            tmpfrmAuswahl.Dispose()
            If tmpID > 0 Then
                Projektauswahl = New cBaseProjekt
                Projektauswahl.ID = tmpID
                Projektauswahl.Laden()
            End If
        End If


    End Function

    ''' <summary>
    ''' Selects the target project from all projects, positioned at the typed target number, or the
    ''' source number if no target number is typed. Unlike the source side, the estimate fields are
    ''' not reset.
    ''' </summary>
    Private Sub btnZielProAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZielProAuswahl.Click

        Dim tmpZielProjektObj As cBaseProjekt
        Dim tmpID As Integer

        Dim tmpProNr = txtQuellProNr.Text.Trim

        If txtZielProNr.Text.Trim <> "" Then
            tmpProNr = txtZielProNr.Text.Trim
        End If

        If tmpProNr <> "" Then
            Dim tmpTempESTObj As cBaseProjekt
            tmpTempESTObj = New cBaseProjekt
            tmpTempESTObj.ProNr = tmpProNr
            tmpTempESTObj.Laden()
            tmpID = tmpTempESTObj.ID
        End If

        tmpZielProjektObj = Projektauswahl(True, tmpID)

        If tmpZielProjektObj Is Nothing = False Then
            ' Text first, Tag afterwards, because txtZielProNr_TextChanged clears the Tag.
            txtZielProNr.Text = tmpZielProjektObj.ProNr
            txtZielProBez.Text = tmpZielProjektObj.ProBez
            txtZielProNr.Tag = tmpZielProjektObj
        End If

    End Sub

    Private Sub frmKostenschaeSpeichernUnter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A combo text of "ART" is emptied before the lists are filled.
        If cboQuellSchaetzArt.Text = "ART" Then
            cboQuellSchaetzArt.Text = ""
        End If
        If cboZielSchaetzArt.Text = "ART" Then
            cboZielSchaetzArt.Text = ""
        End If

        Call FillCombosSchaetzArt(cboQuellSchaetzArt)
        Call FillCombosSchaetzArt(cboZielSchaetzArt)

    End Sub

    ''' <summary>
    ''' Fills a combo with display names of all cost group types: rows with VonKunde False first,
    ''' then those with VonKunde True, each block sorted by Name. The list is cleared only before
    ''' the first block, so it stays as it was if that query returns Nothing.
    ''' </summary>
    Private Sub FillCombosSchaetzArt(ByVal parCombo As ComboBox)
        Dim tmpKostenGrpHead As cBaseKostenGrpHead = New cBaseKostenGrpHead
        Dim tmpStatement As String = "SELECT [ID] AS ID, [Name] AS NAME FROM [KostenGrpHead] WHERE [VonKunde] = "
        Dim CollOfHashtable As List(Of Hashtable)

        CollOfHashtable = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(tmpKostenGrpHead.FullDatabaseName, tmpStatement & _
                                                             False.ToString & " ORDER BY [Name]")
        If CollOfHashtable Is Nothing = False Then
            parCombo.Items.Clear()
            For Each aHash As Hashtable In CollOfHashtable
                ' The key "NAME" matches the column alias in the query.
                parCombo.Items.Add(cKoKostenGrpHead.GetAnzeigeNameFromName(aHash.Item("NAME".ToUpper).ToString))
            Next
        End If

        CollOfHashtable = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(tmpKostenGrpHead.FullDatabaseName, tmpStatement & _
                                                             True.ToString & " ORDER BY [Name]")
        If CollOfHashtable Is Nothing = False Then
            For Each aHash As Hashtable In CollOfHashtable
                parCombo.Items.Add(cKoKostenGrpHead.GetAnzeigeNameFromName(aHash.Item("NAME".ToUpper).ToString))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Works only once a source project is bound; the chosen type filters the list unless it is not
    ''' found among the combo entries, in which case all estimates of the project are offered.
    ''' </summary>
    Private Sub btnQuellSchaetzAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuellSchaetzAuswahl.Click

        If txtQuellProNr.Tag Is Nothing = False Then

            Dim tmpProjektObj As cBaseProjekt
            tmpProjektObj = txtQuellProNr.Tag

            Dim tmpArt As String = cKoKostenGrpHead.GetNameFromAnzeigeName(cboQuellSchaetzArt.Text)

            If cboQuellSchaetzArt.Items.Contains(tmpArt.ToUpper) = False Then
                tmpArt = ""
            End If

            Dim tmpBKBNetObj As cBaseBKBNet = Nothing

            tmpBKBNetObj = Schaetzungsauswahl(tmpProjektObj.ID, tmpArt)

            If tmpBKBNetObj Is Nothing = False Then
                cboQuellSchaetzArt.Tag = tmpBKBNetObj
                cboQuellSchaetzArt.Text = cKoKostenGrpHead.GetAnzeigeNameFromName(tmpBKBNetObj.NachLBoderDIN)
                txtQuellSchaetzBez.Text = tmpBKBNetObj.Bezeichnung
            End If

        End If

    End Sub

    ''' <summary>
    ''' Lists the estimates of one project sorted by type and LfdNr, optionally filtered by type,
    ''' and returns the chosen one loaded by ID or Nothing.
    ''' </summary>
    Private Function Schaetzungsauswahl(ByVal parProID As Long, ByVal parArt As String) As cBaseBKBNet

        Schaetzungsauswahl = Nothing

        Dim aCollHash As List(Of Hashtable)
        Dim tmpID As Integer

        Dim BaseBKBNetObj As cBaseBKBNet = New cBaseBKBNet
        Dim tmpStatement As String = ""

        If String.IsNullOrEmpty(parArt) Then
            tmpStatement = "SELECT [BKBNet].[ID] AS ID, [BKBNet].[NachLBoderDIN] AS NACHLBODERDIN, [BKBNet].[LfdNr] AS LFDNR, [BKBNet].[Bezeichnung] AS BEZEICHNUNG " & _
                            "FROM [BKBNet] WHERE [BKBNet].[ProjektID] = " & parProID.ToString & " " & _
                           "ORDER BY [BKBNet].[NachLBoderDIN], [BKBNet].[LfdNr]"


        Else
            tmpStatement = "SELECT [BKBNet].[ID] AS ID, [BKBNet].[NachLBoderDIN] AS NACHLBODERDIN, [BKBNet].[LfdNr] AS LFDNR, [BKBNet].[Bezeichnung] AS BEZEICHNUNG " & _
                           "FROM [BKBNet] WHERE [BKBNet].[ProjektID] = " & parProID.ToString & " " & _
                           "AND [BKBNet].[NachLBoderDIN] = '" & parArt.Replace("'", "''") & "' " & _
                           "ORDER BY [BKBNet].[NachLBoderDIN], [BKBNet].[LfdNr]"
        End If
        aCollHash = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(BaseBKBNetObj.FullDatabaseName, tmpStatement)

        ' No positioning ID is passed here, so the list opens at its start.
        If aCollHash.Count > 0 Then
            Dim tmpfrmAuswahl As New frmAuswahl
            tmpfrmAuswahl.typeOfObjects = BaseBKBNetObj.GetType
            tmpfrmAuswahl.bWithMultilineSelect = False
            tmpfrmAuswahl.CollOfHashtable = aCollHash
            tmpfrmAuswahl.ShowDialog()
            tmpID = tmpfrmAuswahl.RetID
            tmpfrmAuswahl.Dispose()
            If tmpID > 0 Then
                Schaetzungsauswahl = New cBaseBKBNet
                Schaetzungsauswahl.ID = tmpID
                Schaetzungsauswahl.Laden()
            End If
        End If


    End Function

    ''' <summary>
    ''' Binds the typed number to a project only when exactly one match exists; otherwise the Tag
    ''' stays cleared from TextChanged and btnOk_Click rejects the source.
    ''' </summary>
    Private Sub txtQuellProNr_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQuellProNr.Leave

        Dim tmpProjektObj As cBaseProjekt
        tmpProjektObj = getKoProjekt_ByProNr(txtQuellProNr.Text)
        If tmpProjektObj Is Nothing = False Then
            txtQuellProNr.Tag = tmpProjektObj
            txtQuellProBez.Text = tmpProjektObj.ProBez
        End If


    End Sub

    ''' <summary>
    ''' Any edit of the source number invalidates the bound project and everything chosen for its
    ''' estimate.
    ''' </summary>
    Private Sub txtQuellProNr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQuellProNr.TextChanged

        txtQuellProNr.Tag = Nothing
        txtQuellProBez.Clear()
        cboQuellSchaetzArt.Tag = Nothing
        cboQuellSchaetzArt.Text = ""
        txtQuellSchaetzBez.Clear()

    End Sub

    Private _InTransFormMe As Boolean = False

    ''' <summary>
    ''' Changing the source type drops the chosen source estimate and reapplies the structure-only
    ''' rule.
    ''' </summary>
    Private Sub cboQuellSchaetzArt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboQuellSchaetzArt.TextChanged

        If _InTransFormMe Then Exit Sub
        cboQuellSchaetzArt.Tag = Nothing

        txtQuellSchaetzBez.Clear()

        ' Example: source "A", target "B" checks and locks structure-only; equal texts uncheck and
        ' unlock it, discarding an earlier manual choice.
        If cboQuellSchaetzArt.Text <> cboZielSchaetzArt.Text Then
            chkNurStruktur.Checked = True
            chkNurStruktur.Enabled = False
        Else
            chkNurStruktur.Checked = False
            chkNurStruktur.Enabled = True
        End If

    End Sub

    Private Function getKoProjekt_ByProNr(ByVal parProNr As String) As cBaseProjekt

        Dim tmpProjekt As cBaseProjekt
        tmpProjekt = New cBaseProjekt
        tmpProjekt.ProNr = parProNr

        ' Only an Exist result of exactly 1 counts as found; any other value gives Nothing.
        If tmpProjekt.Exist() = 1 Then
            tmpProjekt.Laden()
            getKoProjekt_ByProNr = tmpProjekt
        Else
            getKoProjekt_ByProNr = Nothing
        End If

    End Function


    ''' <summary>
    ''' Target counterpart of txtQuellProNr_Leave, following the same exactly-one-match rule.
    ''' </summary>
    Private Sub txtZielProNr_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZielProNr.Leave

        Dim tmpProjektObj As cBaseProjekt
        tmpProjektObj = getKoProjekt_ByProNr(txtZielProNr.Text)
        If tmpProjektObj Is Nothing = False Then
            txtZielProNr.Tag = tmpProjektObj
            txtZielProBez.Text = tmpProjektObj.ProBez
        End If

    End Sub

    ''' <summary>
    ''' Only the project binding is cleared; target type and name are kept.
    ''' </summary>
    Private Sub txtZielProNr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZielProNr.TextChanged
        txtZielProNr.Tag = Nothing
        txtZielProBez.Clear()
    End Sub

    ''' <summary>
    ''' Same structure-only rule as the source handler, but without the _InTransFormMe guard.
    ''' </summary>
    Private Sub cboZielSchaetzArt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboZielSchaetzArt.TextChanged
        If cboQuellSchaetzArt.Text <> cboZielSchaetzArt.Text Then
            chkNurStruktur.Checked = True
            chkNurStruktur.Enabled = False
        Else
            chkNurStruktur.Checked = False
            chkNurStruktur.Enabled = True
        End If

    End Sub

End Class
