''' <summary>
''' A dialog that collects the settings for creating a comparison project: a project, a calculation
''' mode chosen by radio buttons, a cost-group kind chosen in a combo box, and one quantity per
''' Kenngroesse entered in a grid. The caller presets the public fields before showing the form.
''' Load uses those presets to preselect controls. When the project number changes, the project's
''' stored values are loaded into the private fields and the cost-group handler is rerun. That
''' handler overlays quantities from a BKBNet record and refills the grid. The grid row, the
''' Bezugsgroesse combo box and the value text box keep each other in sync through their change
''' events. OK validates the input, writes the results back into the public fields and sets
''' OkPressed.
''' </summary>
Public Class frmVglProjektErstellen
    ''' <summary>
    ''' Becomes True only after btnOk_Click passes every check, so the caller can tell OK apart from
    ''' Cancel or closing the window.
    ''' </summary>
    Public OkPressed As Boolean = False
    ''' <summary>
    ''' ProNr through KenngroessenWert are presets read in Load and are overwritten by btnOk_Click
    ''' when the dialog is accepted.
    ''' </summary>
    Public ProNr As String = ""
    Public KostenberechnungsArt As String = ""
    Public KostengruppenArt As String = ""
    Public Kenngroesse As String = ""
    Public KenngroessenWert As Double = 0
    ''' <summary>
    ''' Filled by btnOk_Click with one entry per grid row whose quantity parses to a value greater
    ''' than 0, keyed by the row's Kuerzel.
    ''' </summary>
    Public OutHashOfKenngroessenMitMenge As New Hashtable
    ''' <summary>
    ''' Three decimals with group separators taken from the current culture. For example, 1234.5 is
    ''' shown as "1,234.500" under en-US.
    ''' </summary>
    Private Const MYNumberFormatMENGE As String = "#,###,###,##0.000"
    ''' <summary>
    ''' Handed to AfterRowColChangeNet on every row change; this form never assigns it.
    ''' </summary>
    Private ImageFlexArrow As System.Drawing.Image = Nothing
    ''' <summary>
    ''' Values of the selected project, set in txtProNr_TextChanged. A value of 0 or less counts as
    ''' absent and is skipped when cobKGArt_SelectedIndexChanged builds its defaults.
    ''' </summary>
    Private dBGF_Pro As Double = 0, dBRI_Pro As Double = 0, dHNF_Pro As Double = 0, dFF_Pro As Double = 0
    Private dNNF_Pro As Double = 0, dNRI_Pro As Double = 0, dVF_Pro As Double = 0, dWF_Pro As Double = 0
    ''' <summary>
    ''' Outer height minus client height, measured in Load before TransForm runs, and used by Resize
    ''' to turn the client height back into a window height.
    ''' </summary>
    Dim lHeightOfWindowBar As Integer     'Obige Höhe der Titelleiste
    ''' <summary>
    ''' These layout values belong to the form at its minimum size; Resize adds the height gained
    ''' beyond that minimum to each of them.
    ''' </summary>
    Dim lBtnOKTop As Integer = 430
    Dim lBtnAbbruchTop As Integer = 430
    Dim lGrbBezugsgroesseHeight As Integer = 150
    Dim lC1FlexGridClassicParameterHeight As Integer = 127

    Private Sub frmVglProjektErstellen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lActPos As Integer = 0
        Dim workBaseKenngroessen As cBaseKoKenngroessen
        Dim collOfbase As Collection
        ' Measured first, while the size still reflects the designer layout.
        lHeightOfWindowBar = Me.Size.Height - Me.ClientSize.Height
        TransForm(Me, Nothing)
        lActPos = 0
        ' The grid columns must exist before fillFlex, because fillFlex addresses every cell by
        ' column key. At this point the grid only has its header, so no quantities are carried
        ' over.
        initFlex()
        fillFlex(Nothing)

        ' Sorted by SortIndex and then Kuerzel, the same order fillFlex uses for the grid rows.
        collOfbase = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(New cBaseKoKenngroessen().FullDatabaseName, GetType(cBaseKoKenngroessen), "", "SortIndex, Kuerzel", Nothing, Nothing)
        lActPos = 0
        ' Remembers the position of the preset Kenngroesse; if it is not found, the first item
        ' stays selected.
        For Each workBaseKenngroessen In collOfbase
            cobBezugsgroesse.Items.Add(workBaseKenngroessen.Kuerzel)
            If Kenngroesse = workBaseKenngroessen.Kuerzel Then
                lActPos = cobBezugsgroesse.Items.Count - 1
            End If
        Next
        ' Setting the index fires cobBezugsgroesse_SelectedIndexChanged, which fills lblDimension
        ' and the value text box from the grid.
        cobBezugsgroesse.SelectedIndex = lActPos

        Dim sKGArt As String = ""
        Dim workProjekt As New cBaseProjekt
        workProjekt.ProNr = ProNr
        ' A project counts as found when ID is greater than 0. Assigning txtProNr.Text fires
        ' txtProNr_TextChanged at once, which happens before cobKGArt has been filled.
        workProjekt.Laden()
        If workProjekt.ID > 0 Then
            txtProNr.Text = workProjekt.ProNr
            txtProBez.Text = workProjekt.ProBez
            txtProBez.Tag = workProjekt.ID
            sKGArt = workProjekt.KGFrei_Name1
            ' A preset project that exists is locked, so the user cannot switch to another one.
            grbProjekt.Enabled = False
        Else
            txtProNr.Text = ""
            txtProBez.Text = ""
            txtProBez.Tag = 0
            grbProjekt.Enabled = True
        End If

        ' Maps the preset code to its radio button. An empty or unknown code falls back to the LV
        ' button.
        Select Case KostenberechnungsArt
            Case "LV"
                rabMitLVMenge.Checked = True
            Case "LA"
                rabMitAuftragsMenge.Checked = True
            Case "RP"
                rabMitVerbauterMenge.Checked = True
            Case "KA"
                rabMitAktuellemKostenstand.Checked = True
            Case "KPL"
                rabMitSchaetzwerten.Checked = True
            Case Else
                rabMitLVMenge.Checked = True
        End Select

        ' Lists the kinds where VonKunde is false, plus the kind named in the project's
        ' KGFrei_Name1. Replace doubles each apostrophe so the name fits inside the SQL string
        ' literal.
        Dim collOfKGh As Collection = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(New cBaseKostenGrpHead().FullDatabaseName, GetType(cBaseKostenGrpHead), "VonKunde = FALSE OR Name = '" & Replace(sKGArt, "'", "''") & "'", "VonKunde, Name", Nothing, Nothing)
        lActPos = 0
        For Each workBaseKoGrpHead As cBaseKostenGrpHead In collOfKGh
            ' The combo box shows display names. btnOk_Click and cobKGArt_SelectedIndexChanged
            ' convert them back with GetNameFromAnzeigeName.
            cobKGArt.Items.Add(cKoKostenGrpHead.GetAnzeigeNameFromName(workBaseKoGrpHead.Name))
            If KostengruppenArt = workBaseKoGrpHead.Name Then lActPos = cobKGArt.Items.Count - 1
        Next
        ' Fires cobKGArt_SelectedIndexChanged, which loads the project's quantities into the grid
        ' now that a kind is selected.
        cobKGArt.SelectedIndex = lActPos

    End Sub

    Private Sub btnPRJAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPRJAuswahl.Click

        ' True lists every project, not only those that have a BKBNet row; 0 means no preselected
        ' row.
        Dim baseProjekt As cBaseProjekt = projektAuswahlSingleGlobal(True, 0)

        If Not baseProjekt Is Nothing Then
            ' Setting the number fires txtProNr_TextChanged, which reloads the project values and
            ' refills the grid.
            txtProNr.Text = baseProjekt.ProNr
            txtProBez.Text = baseProjekt.ProBez
            txtProBez.Tag = baseProjekt.ID
        End If

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' The project is taken from the text box, so a number typed by hand is accepted as well as
        ' one picked in the list.
        ProNr = txtProNr.Text
        If ProNr = "" Then
            MsgBox(Trt("Projekt fehlt !!!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Vergleichsprojekt erstellen"))
            txtProNr.Focus()
            Exit Sub
        End If
        ' If several buttons are checked, the last matching line wins. If none is checked, the
        ' previous value is kept.
        If rabMitLVMenge.Checked Then KostenberechnungsArt = "LV"
        If rabMitAuftragsMenge.Checked Then KostenberechnungsArt = "LA"
        If rabMitVerbauterMenge.Checked Then KostenberechnungsArt = "RP"
        If rabMitAktuellemKostenstand.Checked Then KostenberechnungsArt = "KA"
        If rabMitSchaetzwerten.Checked Then KostenberechnungsArt = "KPL"
        ' This is reached only when no button is checked and the preset was empty. Unlike the
        ' other checks it does not abort; it falls back to LV and continues.
        If KostenberechnungsArt = "" Then
            MsgBox(Trt("Kostenberchnungsart fehlt !!!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Vergleichsprojekt erstellen"))
            KostenberechnungsArt = "LV"
        End If

        ' Converts the shown display name back to the stored name; an empty result aborts the OK.
        KostengruppenArt = cKoKostenGrpHead.GetNameFromAnzeigeName(cobKGArt.Text)
        If KostengruppenArt = "" Then
            MsgBox(Trt("Sortierung fehlt !!!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Vergleichsprojekt erstellen"))
            cobKGArt.Focus()
            Exit Sub
        End If

        ' Cleared first so that a retry after a failed check does not try to add keys that are
        ' already present.
        OutHashOfKenngroessenMitMenge.Clear()
        With C1FlexGridClassicParameter
            ' Row 0 is the header row.
            For lRow As Integer = 1 To C1FlexGridClassicParameter.Rows - 1
                Dim dMenge As Double = 0
                ' Double.TryParse with its default styles accepts group separators, so the
                ' formatted text, for example "1,234.500", parses back correctly. Unparsable text
                ' is ignored.
                If Double.TryParse(.TextMatrix(lRow, .ColIndex("MENGE")), dMenge) Then
                    If dMenge > 0 Then
                        Dim sKuerzel As String = .TextMatrix(lRow, .ColIndex("KUERZEL"))
                        ' Hashtable.Add throws if the same Kuerzel appears in two rows.
                        OutHashOfKenngroessenMitMenge.Add(sKuerzel, dMenge)
                    End If
                End If
            Next
        End With

        ' At least one row must have a positive quantity.
        If OutHashOfKenngroessenMitMenge.Count = 0 Then
            MsgBox(Trt("Vergeben Sie mindestens einen gültigen Bezugsgrössenwert !!!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Vergleichsprojekt erstellen"))
            C1FlexGridClassicParameter.Focus()
            ' Any error raised while moving to the first data row is swallowed, so the message box
            ' path still ends normally.
            Try
                C1FlexGridClassicParameter.Row = 1
            Catch
            End Try
            Exit Sub
        End If

        Kenngroesse = cobBezugsgroesse.Text

        ' If the text does not parse, TryParse sets KenngroessenWert to 0.
        Double.TryParse(txtBezugsgroesseWert.Text, KenngroessenWert)

        OkPressed = True
        ' Close ends ShowDialog but keeps the instance, so the caller can still read the public
        ' fields.
        Me.Close()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Also called directly by txtProNr_TextChanged with Nothing arguments. Builds a
    ''' Kuerzel-to-quantity collection with the project's own values as defaults. It then overrides
    ''' them with the quantities of one BKBNet record found in three steps: the active estimate for
    ''' the selected kind, otherwise the newest record for that kind, otherwise the newest record of
    ''' any kind.
    ''' </summary>
    Private Sub cobKGArt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobKGArt.SelectedIndexChanged

        Dim bKG As New cBaseKostenGrpHead
        bKG.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(cobKGArt.Text)
        bKG.Laden()
        ' An unknown kind, or a missing project number or project, leaves the grid untouched.
        If bKG.ID > 0 Then
            txtKGArtBez.Text = bKG.Bezeichnung
            If txtProNr.Text <> "" Then
                Dim collOfKenngroessenWerten As New Collection
                ' The Collection is keyed by Kuerzel; only values greater than 0 are added.
                If dBGF_Pro > 0 Then collOfKenngroessenWerten.Add(dBGF_Pro, "BGF")
                If dBRI_Pro > 0 Then collOfKenngroessenWerten.Add(dBRI_Pro, "BRI")
                If dHNF_Pro > 0 Then collOfKenngroessenWerten.Add(dHNF_Pro, "HNF")
                If dFF_Pro > 0 Then collOfKenngroessenWerten.Add(dFF_Pro, "FF")
                If dNNF_Pro > 0 Then collOfKenngroessenWerten.Add(dNNF_Pro, "NNF")
                If dNRI_Pro > 0 Then collOfKenngroessenWerten.Add(dNRI_Pro, "NRI")
                If dVF_Pro > 0 Then collOfKenngroessenWerten.Add(dVF_Pro, "VF")
                If dWF_Pro > 0 Then collOfKenngroessenWerten.Add(dWF_Pro, "WF")

                Dim workBaseProjektGlobal As New cBaseProjekt
                workBaseProjektGlobal.ProNr = txtProNr.Text
                workBaseProjektGlobal.Laden()
                If workBaseProjektGlobal.ID <> 0 Then
                    Dim SQL As String = "SELECT BKBNet.ID As BKBNETID FROM BKBNet WHERE ProjektID = " & workBaseProjektGlobal.ID & " "
                    SQL &= "AND BKBNet.AktiveSchaetzung = TRUE AND BKBNet.NachLBoderDIN = '" & Replace(bKG.Name, "'", "''") & "' "
                    Dim collOfHash As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(workBaseProjektGlobal.FullDatabaseName, SQL)
                    ' The quantities live in a separate database file per project, named after the
                    ' project number with the extension .BP3KS, in the folder returned by
                    ' WinPfad("BKB", False).
                    Dim sProjektBkbNetDB As String = WinPfad("BKB", False) & workBaseProjektGlobal.ProNr & ".BP3KS"
                    If collOfHash.Count > 0 Then
                        ' Only the first returned row is used.
                        Dim lID As Integer = CType(collOfHash.Item(0).Item("BKBNETID".ToUpper), Integer)
                        Dim collOfKenngroessen As Collection = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(sProjektBkbNetDB, GetType(cKoBKBNetKenngroessen), "KoID = " & lID, "", Nothing, Nothing)
                        For Each workKoBKBNetKenngroessen As cKoBKBNetKenngroessen In collOfKenngroessen
                            Dim sKuerzel As String = workKoBKBNetKenngroessen.KoKenngroessenKuerzel
                            Dim dMenge As Double = workKoBKBNetKenngroessen.Menge
                            If dMenge > 0 Then
                                ' Collection.Add throws on an existing key, so the project default
                                ' is removed first. For example, a project BGF of 1200 and a
                                ' record value of 1250 leave 1250.
                                If collOfKenngroessenWerten.Contains(sKuerzel) Then
                                    collOfKenngroessenWerten.Remove(sKuerzel)
                                End If
                                collOfKenngroessenWerten.Add(dMenge, sKuerzel)
                            End If
                        Next
                    Else
                        ' No active estimate matched, so the record with the latest
                        ' Erstellungsdatum for this kind is used. If several share that date, the
                        ' first row returned wins.
                        SQL = "SELECT BKBNet.ID AS BKBNETID FROM BKBNet WHERE " &
                              "ProjektID = " & workBaseProjektGlobal.ID & " AND BKBNet.NachLBoderDIN = '" & Replace(bKG.Name, "'", "''") & "' " &
                              "AND BKBNet.Erstellungsdatum = (SELECT MAX(Erstellungsdatum) FROM BKBNet " &
                              "WHERE ProjektID = " & workBaseProjektGlobal.ID & " AND BKBNet.NachLBoderDIN = '" & Replace(bKG.Name, "'", "''") & "') "
                        collOfHash = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(workBaseProjektGlobal.FullDatabaseName, SQL)
                        If collOfHash.Count > 0 Then
                            Dim lID As Integer = CType(collOfHash.Item(0).Item("BKBNETID".ToUpper), Integer)
                            Dim collOfKenngroessen As Collection = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(sProjektBkbNetDB, GetType(cKoBKBNetKenngroessen), "KoID = " & lID, "", Nothing, Nothing)
                            For Each workKoBKBNetKenngroessen As cKoBKBNetKenngroessen In collOfKenngroessen
                                Dim sKuerzel As String = workKoBKBNetKenngroessen.KoKenngroessenKuerzel
                                Dim dMenge As Double = workKoBKBNetKenngroessen.Menge
                                If dMenge > 0 Then
                                    If collOfKenngroessenWerten.Contains(sKuerzel) Then collOfKenngroessenWerten.Remove(sKuerzel)
                                    collOfKenngroessenWerten.Add(dMenge, sKuerzel)
                                End If
                            Next
                        Else
                            ' Same lookup without the kind filter, taking the newest record of the
                            ' project.
                            SQL = "SELECT BKBNet.ID AS BKBNETID FROM BKBNet WHERE " &
                                  "ProjektID = " & workBaseProjektGlobal.ID & " AND BKBNet.Erstellungsdatum = (SELECT MAX(Erstellungsdatum) FROM BKBNet " &
                                  "WHERE ProjektID = " & workBaseProjektGlobal.ID & ") "
                            collOfHash = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(workBaseProjektGlobal.FullDatabaseName, SQL)
                            If collOfHash.Count > 0 Then
                                Dim lID As Integer = CType(collOfHash.Item(0).Item("BKBNETID".ToUpper), Integer)
                                Dim collOfKenngroessen As Collection = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(sProjektBkbNetDB, GetType(cKoBKBNetKenngroessen), "KoID = " & lID, "", Nothing, Nothing)
                                For Each workKoBKBNetKenngroessen As cKoBKBNetKenngroessen In collOfKenngroessen
                                    Dim sKuerzel As String = workKoBKBNetKenngroessen.KoKenngroessenKuerzel
                                    Dim dMenge As Double = workKoBKBNetKenngroessen.Menge
                                    If dMenge > 0 Then
                                        If collOfKenngroessenWerten.Contains(sKuerzel) Then collOfKenngroessenWerten.Remove(sKuerzel)
                                        collOfKenngroessenWerten.Add(dMenge, sKuerzel)
                                    End If
                                Next
                            End If
                        End If
                    End If
                    ' fillFlex keeps the quantities the grid already shows and lets these values
                    ' override them.
                    fillFlex(collOfKenngroessenWerten)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the dimension of the chosen Kenngroesse and copies its grid quantity into the value
    ''' text box. That assignment fires txtBezugsgroesseWert_TextChanged, which writes the same text
    ''' back to the row.
    ''' </summary>
    Private Sub cobBezugsgroesse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobBezugsgroesse.SelectedIndexChanged
        Dim workBaseKenngroessen As New cBaseKoKenngroessen
        workBaseKenngroessen.Kuerzel = cobBezugsgroesse.Text
        workBaseKenngroessen.Laden()
        If workBaseKenngroessen.ID > 0 Then
            lblDimension.Text = workBaseKenngroessen.Dimension
            With C1FlexGridClassicParameter
                ' Searches from the first data row in the KUERZEL column, case-sensitive and as a
                ' full match; FindRow returns -1 when nothing matches.
                Dim lRow As Integer = .FindRow(workBaseKenngroessen.Kuerzel, .FixedRows, .ColIndex("KUERZEL"), True, True)
                If lRow > 0 Then
                    ' Moving the row fires AfterRowColChange, which sets the combo box back to the
                    ' same Kuerzel.
                    .Row = lRow
                    txtBezugsgroesseWert.Text = .TextMatrix(.Row, .ColIndex("MENGE"))
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when there are no projects to list or when the picker returns no ID greater
    ''' than 0.
    ''' </summary>
    Public Function projektAuswahlSingleGlobal(ByVal parAlle As Boolean, ByVal parIDToPositionTo As Integer) As cBaseProjekt

        projektAuswahlSingleGlobal = Nothing

        Dim lAusgewaehlteProjektID As Integer = 0
        Dim tobaseProjekt As New cBaseProjekt
        Dim sSQLProjekt = ""
        ' With parAlle False, the inner join limits the list to projects with at least one BKBNet
        ' row; DISTINCT removes the duplicates the join creates.
        If parAlle Then
            sSQLProjekt = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez FROM [Projekt] ORDER BY [Projekt].[ProNr]"
        Else
            sSQLProjekt = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez FROM [Projekt] INNER JOIN [BKBNet] ON [BKBNet].[ProjektID] = [Projekt].[ID] ORDER BY [Projekt].[ProNr]"
        End If
        Dim setUpProjekt As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(tobaseProjekt.FullDatabaseName, sSQLProjekt)

        If setUpProjekt.Count > 0 Then
            Dim frmHelpAuswahl As New frmAuswahl
            With frmHelpAuswahl
                .typeOfObjects = tobaseProjekt.GetType()
                .bWithMultilineSelect = False
                .CollOfHashtable = setUpProjekt
                .lIDToPositionTo = parIDToPositionTo
                .ShowDialog()
                lAusgewaehlteProjektID = .RetID
            End With
            ' Disposed only after RetID has been read.
            frmHelpAuswahl.Dispose()
            If lAusgewaehlteProjektID > 0 Then
                ' The picker only returns an ID, so the full project is loaded again by that ID.
                projektAuswahlSingleGlobal = New cBaseProjekt
                projektAuswahlSingleGlobal.ID = lAusgewaehlteProjektID
                projektAuswahlSingleGlobal.Laden()
            End If
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the grid from nothing: a narrow fixed column 0 and then the KUERZEL, BEZEICHNUNG,
    ''' MENGE and DIMENSION columns. All other code finds columns by key, so the order can change as
    ''' long as the keys stay.
    ''' </summary>
    Private Sub initFlex()

        Dim lColI As Integer

        With C1FlexGridClassicParameter

            ' Both counts are set to 0 first so no earlier columns or rows survive.
            .Rows = 0
            .Cols = 0
            .Rows = 1
            .FixedRows = 1
            .Cols = 1
            .FixedCols = 1

            .ColKey(0) = "FIXEDCOL"
            .ColWidth(.ColIndex("FIXEDCOL")) = 25

            .Cols += 1
            .ColKey(.Cols - 1) = "KUERZEL"
            lColI = .Cols - 1
            .TextMatrix(0, lColI) = Trt("Kürzel")

            .Cols += 1
            .ColKey(.Cols - 1) = "BEZEICHNUNG"
            lColI = .Cols - 1
            .TextMatrix(0, lColI) = Trt("Bezeichnung")
            .ColWidth(.Cols - 1) = .ColWidth(.Cols - 1) * 3

            .Cols += 1
            .ColKey(.Cols - 1) = "MENGE"
            lColI = .Cols - 1
            .TextMatrix(0, lColI) = Trt("Menge")
            ' MENGE is typed Double and shown in the quantity format.
            .ColumnCollection.Item("MENGE").DataType = GetType(Double)
            .ColumnCollection.Item("MENGE").Format = MYNumberFormatMENGE

            .Cols += 1
            .ColKey(.Cols - 1) = "DIMENSION"
            lColI = .Cols - 1
            .TextMatrix(0, lColI) = Trt("Dim.")
            .ColWidth(.Cols - 1) = CInt(.ColWidth(.Cols - 1) / 2)

        End With
    End Sub

    ''' <summary>
    ''' Rebuilds one row per Kenngroesse from the database. Each MENGE starts at 0, is replaced by
    ''' any positive quantity the grid showed before, and that in turn is replaced by an entry in
    ''' parCollOfKenngroessenWerten.
    ''' </summary>
    Private Sub fillFlex(ByVal parCollOfKenngroessenWerten As Collection)

        Dim lRowSelect As Integer = 0
        Dim tobaseKenngroessen As New cBaseKoKenngroessen
        Dim collOfbase As Collection = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(tobaseKenngroessen.FullDatabaseName, tobaseKenngroessen.GetType, "", "SortIndex, Kuerzel", Nothing, Nothing)

        With C1FlexGridClassicParameter

            ' Saves the current positive quantities by Kuerzel before the rows are dropped, so
            ' user input survives a refill. Collection.Add throws if two rows share a Kuerzel.
            Dim collOfKenngroessenMitMenge As New Collection
            collOfKenngroessenMitMenge.Clear()

            For lRow As Integer = .FixedRows To .Rows - 1
                Dim sKuerzel As String = .TextMatrix(lRow, .ColIndex("KUERZEL"))
                Dim dMenge As Double = 0
                Double.TryParse(.TextMatrix(lRow, .ColIndex("MENGE")), dMenge)
                If dMenge > 0 Then
                    collOfKenngroessenMitMenge.Add(dMenge, sKuerzel)
                End If
            Next

            ' Keeps only the header row.
            .Rows = 1

            For Each workBaseKenngroessen As cBaseKoKenngroessen In collOfbase
                .Rows += 1
                .TextMatrix(.Rows - 1, .ColIndex("KUERZEL")) = workBaseKenngroessen.Kuerzel
                .TextMatrix(.Rows - 1, .ColIndex("BEZEICHNUNG")) = workBaseKenngroessen.Bezeichnung
                .TextMatrix(.Rows - 1, .ColIndex("MENGE")) = CDbl(0).ToString(MYNumberFormatMENGE)
                If collOfKenngroessenMitMenge.Contains(workBaseKenngroessen.Kuerzel) Then
                    Dim dMenge As Double = CDbl(collOfKenngroessenMitMenge.Item(workBaseKenngroessen.Kuerzel))
                    Dim sString As String = dMenge.ToString(MYNumberFormatMENGE)
                    .TextMatrix(.Rows - 1, .ColIndex("MENGE")) = sString
                End If
                If Not parCollOfKenngroessenWerten Is Nothing Then
                    If parCollOfKenngroessenWerten.Contains(workBaseKenngroessen.Kuerzel) Then
                        Dim dMenge As Double = CDbl(parCollOfKenngroessenWerten.Item(workBaseKenngroessen.Kuerzel))
                        ' The override is written with plain ToString rather than
                        ' MYNumberFormatMENGE.
                        .TextMatrix(.Rows - 1, .ColIndex("MENGE")) = dMenge.ToString
                    End If
                End If
                .TextMatrix(.Rows - 1, .ColIndex("DIMENSION")) = workBaseKenngroessen.Dimension
                ' Each row is tagged with "K" followed by the Kenngroesse ID.
                .RowData(.Rows - 1) = "K" & workBaseKenngroessen.ID
                If workBaseKenngroessen.Kuerzel = Kenngroesse Then
                    lRowSelect = .Rows - 1
                End If
            Next
        End With

        ' Recolored after every refill because the rows are new.
        setCellColors()

        With C1FlexGridClassicParameter
            If lRowSelect > 0 Then
                ' Resetting to -1 first makes the next assignment a real row change even when the
                ' index is the same as before. AfterRowColChange then runs and syncs the combo
                ' box.
                .Row = -1
                .Row = lRowSelect
            Else
                .Row = -1
                ' Without a matching preset, the first data row is selected if one exists.
                If .Rows > 1 Then
                    .Row = 1
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Colors every column except MENGE with sperrFarbeFlex; the KeyDown handler uses that color to
    ''' tell which cells to skip.
    ''' </summary>
    Private Sub setCellColors()
        With C1FlexGridClassicParameter
            If .Rows > 1 Then
                .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, 1, .ColIndex("KUERZEL"), .Rows - 1, .ColIndex("KUERZEL")) = sperrFarbeFlex
                .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, 1, .ColIndex("BEZEICHNUNG"), .Rows - 1, .ColIndex("BEZEICHNUNG")) = sperrFarbeFlex
                .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, 1, .ColIndex("DIMENSION"), .Rows - 1, .ColIndex("DIMENSION")) = sperrFarbeFlex
            End If
        End With
    End Sub

    Private Sub C1FlexGridClassicParameter_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGridClassicParameter.AfterRowColChange
        ' Reacts only to data rows and only when the row index changes, so moving between columns
        ' does nothing.
        If e.NewRange.r1 >= 1 Then
            If e.NewRange.r1 <> e.OldRange.r1 Then
                AfterRowColChangeNet(C1FlexGridClassicParameter, e, ImageFlexArrow)
                With C1FlexGridClassicParameter
                    Dim stext As String = .TextMatrix(.Row, .ColIndex("KUERZEL"))
                    Dim lSelectIndex As Integer = 0
                    ' Looks for the row's Kuerzel among the combo box items; if none matches, the
                    ' first item is chosen.
                    For lIndex As Integer = 0 To cobBezugsgroesse.Items.Count - 1
                        Dim obj As Object = cobBezugsgroesse.Items.Item(lIndex)
                        If stext = obj.ToString Then
                            lSelectIndex = lIndex
                            Exit For
                        End If
                    Next

                    ' Guards against setting an index on an empty combo box.
                    If cobBezugsgroesse.Items.Count > 0 Then
                        cobBezugsgroesse.SelectedIndex = lSelectIndex
                    End If
                End With
            End If
        End If
    End Sub

    Private Sub C1FlexGridClassicParameter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles C1FlexGridClassicParameter.KeyDown
        ' Enter on a colored cell moves on to the next editable cell; Enter on MENGE outside edit
        ' mode does nothing here.
        If e.KeyCode = Keys.Enter Then
            Dim lFlexCellWeiterschaltung As FlexCellWeiterschaltung = FlexCellWeiterschaltung.LeftRightDown
            With C1FlexGridClassicParameter
                If .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, .Row, .Col, .Row, .Col).Equals(sperrFarbeFlex) Then
                    Flex_PositionToNextEditableCell(C1FlexGridClassicParameter, lFlexCellWeiterschaltung, "")
                End If
            End With
        End If
    End Sub

    Private Sub C1FlexGridClassicParameter_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles C1FlexGridClassicParameter.KeyDownEdit
        ' Enter while editing always moves on to the next editable cell.
        If e.KeyCode = Keys.Enter Then
            Dim lFlexCellWeiterschaltung As FlexCellWeiterschaltung = FlexCellWeiterschaltung.LeftRightDown
            With C1FlexGridClassicParameter
                Flex_PositionToNextEditableCell(C1FlexGridClassicParameter, lFlexCellWeiterschaltung, "")
            End With
        End If
    End Sub

    Private Sub txtBezugsgroesseWert_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBezugsgroesseWert.TextChanged
        Dim dWert As Double = 0
        ' Only parsable text is written, and the raw text is stored in the row named by the combo
        ' box without reformatting.
        If Double.TryParse(txtBezugsgroesseWert.Text, dWert) Then
            With C1FlexGridClassicParameter
                Dim lRow As Integer = .FindRow(cobBezugsgroesse.Text, .FixedRows, .ColIndex("KUERZEL"), True, True)
                If lRow > 0 Then
                    .TextMatrix(lRow, .ColIndex("MENGE")) = txtBezugsgroesseWert.Text
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Runs on every change of the text, including each keystroke. A number that matches no project
    ''' sets all eight values to 0.
    ''' </summary>
    Private Sub txtProNr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProNr.TextChanged
        Dim workBaseProjekt As New cBaseProjekt
        workBaseProjekt.ProNr = txtProNr.Text
        workBaseProjekt.Laden()
        If workBaseProjekt.ID > 0 Then
            dBGF_Pro = workBaseProjekt.BGF
            dBRI_Pro = workBaseProjekt.BRI
            dHNF_Pro = workBaseProjekt.HNF
            dFF_Pro = workBaseProjekt.FF
            dNNF_Pro = workBaseProjekt.NNF
            dNRI_Pro = workBaseProjekt.NRI
            dVF_Pro = workBaseProjekt.VF
            dWF_Pro = workBaseProjekt.WF
        Else
            dBGF_Pro = 0
            dBRI_Pro = 0
            dHNF_Pro = 0
            dFF_Pro = 0
            dNNF_Pro = 0
            dNRI_Pro = 0
            dVF_Pro = 0
            dWF_Pro = 0
        End If
        ' Reruns the lookup so the grid reflects the new project's values.
        cobKGArt_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub frmVglProjektErstellen_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Does nothing until a minimum size is set. The difference is the current outer height
        ' minus the minimum height; for example, a minimum of 500 and an outer height of 600 give
        ' 100, which moves both buttons from 430 to 530.
        If Me.MinimumSize.Height > 0 Then
            Dim lDifference As Integer = (Me.ClientSize.Height + lHeightOfWindowBar) - Me.MinimumSize.Height
            btnOk.Top = (lBtnOKTop + lDifference)
            btnAbbruch.Top = (lBtnAbbruchTop + lDifference)
            grbBezugsgroesse.Height = (lGrbBezugsgroesseHeight + lDifference)
            C1FlexGridClassicParameter.Height = (lC1FlexGridClassicParameterHeight + lDifference)
        End If
    End Sub

End Class
