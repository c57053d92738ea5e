' Runs a three-step wizard for maintaining a cost group (a head record with its detail rows). Step
' 1 (GroupBoxGrunddaten) picks or names the head and saves its base data. Step 2
' (GroupBoxKopierQuelle) can copy details from another head, filtered by level and by chosen
' first-level numbers. Step 3 (GroupBoxBearbeiteDetails) edits the details in a C1FlexGrid, shown
' as a flat list or as a tree. Grid edits go only to the in-memory detail objects of the shared
' KoKostenGrpHead and mark each one "I", "U" or "D"; the save routines read these marks, reload
' the head and walk its TvDetailTree recursively to store each level and parent number and to
' check the hierarchy.
Imports C1.Win.C1FlexGrid
Imports Qualevia.Allgemein.DB
Imports Qualevia.AldeTra.Allgemein.LeistungsBereich

Public Class frmMain

    ''' <summary>
    ''' Group name passed to the constructor and used in Load to preselect the name combo; an empty
    ''' string preselects the "&lt;Neu&gt;" entry.
    ''' </summary>
    Private KGVorbelegung As String = ""

    ''' <summary>
    ''' The head being edited. It stays Nothing until btnWeiter_Click saves step 1 and assigns it.
    ''' Steps 2 and 3 and every save routine read it, so they rely on step 1 having run.
    ''' </summary>
    Private KoKostenGrpHead As cKoKostenGrpHead = Nothing
    ''' <summary>
    ''' Source head of a detail copy. It is assigned in btnWeiter2_Click just before its detail
    ''' collection is iterated.
    ''' </summary>
    Private KoKostenGrpHeadQuelle As cKoKostenGrpHead = Nothing

    Private mvarGridAnsichtTree As Boolean
    ''' <summary>
    ''' Setting this only switches the row-insert controls. The grid itself is rebuilt by callers,
    ''' which follow the assignment with GroupBoxBearbeiteDetails_VisibleChanged.
    ''' </summary>
    Private Property GridAnsichtTree As Boolean
        Get
            GridAnsichtTree = mvarGridAnsichtTree
        End Get
        Set(value As Boolean)
            mvarGridAnsichtTree = value

            If mvarGridAnsichtTree = True Then
                ' Irgendwie hats noch nicht 100% funz.
                ' Die INS ENDE Zeile wird mit AddNew und Property UserData = "" zugefügt.
                ' Das speichern sollte auch im Tree klappen, aber darüberhinaus geht noch nicht, da
                ' das Eintragen in die UserData der TreeNodes noch nicht klappt
                Me.ContextMenuStripFlex.Enabled = False
                TSBZeileReinNach.Enabled = False
                TSBZeileReinVor.Enabled = False
            Else
                Me.ContextMenuStripFlex.Enabled = True
                TSBZeileReinNach.Enabled = True
                TSBZeileReinVor.Enabled = True
            End If
        End Set
    End Property

    Private comeFromNew As Boolean = True

    ''' <summary>
    ''' Layout measures taken from the designer positions in Load. frmMain_Resize adds them around
    ''' the visible group box to size the client area.
    ''' </summary>
    Private leftMargin As Integer
    Private rightMargin As Integer
    Private topMargin As Integer
    Private distBetweenBtns As Integer
    Private leftMarginGrid As Integer
    Private rightMarginGrid As Integer
    Private distBetweenGridAndBtns As Integer
    Private buttonHeight As Integer
    Private panelMenuDistTop As Integer

    ''' <summary>
    ''' Arrow image taken from imlFlex in Load. It is handed to AfterRowColChangeNet and to the
    ''' selection dialog.
    ''' </summary>
    Friend ImageFlexArrow As Image = Nothing

    ''' <summary>
    ''' Display format for VAT cells: grouped thousands and always two decimals. For example, 19
    ''' becomes 19.00 and 1234.5 becomes 1,234.50 (separators follow the current culture).
    ''' </summary>
    Private Const MYNumberFormatPRZ As String = "#,###,###,##0.00"

    ''' <summary>
    ''' Legend window, created on first use in TSBLegende_Click and disposed in FormClosing.
    ''' </summary>
    Private locFrmLegende As frmLegende = Nothing

    ''' <summary>
    ''' Row indexes that BeforeEdit records as also selected. AfterEdit writes the same new value
    ''' into these rows and then empties the array.
    ''' </summary>
    Private merkSelectedRows() As Integer

    Public Sub New(parKGName As String)
        comeFromNew = True
        InitializeComponent()
        '   Add any initialization after the InitializeComponent() call.
        Me.KGVorbelegung = parKGName
        comeFromNew = False
    End Sub

    ''' <summary>
    ''' Returns 1, 2 or 3 for the visible step box, or 0 if none is visible. The boxes are tested in
    ''' that order, so the first visible one wins.
    ''' </summary>
    Private ReadOnly Property WhatPanelIsVisible() As Integer
        Get
            Dim retVal As Integer

            If Me.GroupBoxGrunddaten.Visible Then
                retVal = 1
            ElseIf Me.GroupBoxKopierQuelle.Visible Then
                retVal = 2
            ElseIf Me.GroupBoxBearbeiteDetails.Visible Then
                retVal = 3
            Else
                retVal = 0
            End If

            WhatPanelIsVisible = retVal

        End Get
    End Property

    ''' <summary>
    ''' btnWeiter_Click saves a head before it has details. A head that still has no details at
    ''' close is deleted here, so no empty cost group is left behind.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If (Not (Me.KoKostenGrpHead Is Nothing)) Then
            If (Me.KoKostenGrpHead.KoKostenGrpDetailCol.Count = 0) Then
                Me.KoKostenGrpHead.Loeschen()
            End If
        End If
        ' The legend is hidden and disposed with any exception ignored, and its reference is
        ' cleared in every case, so a later open starts from a new instance.
        If Not (locFrmLegende Is Nothing) Then
            Try
                locFrmLegende.Hide()
                locFrmLegende.Dispose()
            Catch ex As Exception
            Finally
                locFrmLegende = Nothing
            End Try
        End If
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load

        TransForm(Me, Nothing)

        CalleTra_Eintrag("INTERN", "TestVers", "")

        Me.lblKoGrpSeparator.Visible = True
        Me.txtKoGrpSeparator.Visible = True

        ' Fills the name list and preselects the constructor's group. Setting the combo text there
        ' raises TextChanged, which loads the group's fields.
        Fill_cboKoKostenGrpName(Me.KGVorbelegung)

        ' The right margin mirrors the left one, and frmMain_Resize uses topMargin for both top
        ' and bottom.
        leftMargin = Me.GroupBoxGrunddaten.Location.X
        rightMargin = leftMargin
        topMargin = Me.GroupBoxGrunddaten.Location.Y
        ' The gap between the buttons. For example, btnWeiter at Left 100 with Width 75 and
        ' btnCancel at Left 185 give 185 - 175 = 10.
        distBetweenBtns = Me.btnCancel.Left - (Me.btnWeiter.Left + Me.btnWeiter.Width)
        leftMarginGrid = Me.C1FlexGridDetail.Left
        rightMarginGrid = leftMarginGrid
        panelMenuDistTop = Me.PanelMenu.Top
        buttonHeight = Me.btnCancel3.Height
        distBetweenGridAndBtns = Me.btnCancel3.Top - Me.C1FlexGridDetail.Top - Me.C1FlexGridDetail.Height

        ' imlFlex must be filled before the arrow image is read from it by key on the next line.
        fill_imlFlex()
        ImageFlexArrow = Me.imlFlex.Images("flex_arrow")

        ' Going through the property setter enables the row-insert controls, so the editor starts
        ' in list view.
        GridAnsichtTree = False

    End Sub

    ''' <summary>
    ''' The Excel import button is offered only when the selected name already exists as a head
    ''' (Exist greater than 0).
    ''' </summary>
    Private Sub cboKoGrpName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboKoGrpName.SelectedIndexChanged
        Dim myKoKostenGrpHead As New cBaseKostenGrpHead
        myKoKostenGrpHead.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cboKoGrpName.Text)
        If (myKoKostenGrpHead.Exist > 0) Then
            Me.btnExcel1.Visible = True
        Else
            Me.btnExcel1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Hands the step-1 field values to the import. The separator is passed only when
    ''' bIstEntwicklungNET() returns True.
    ''' </summary>
    Private Sub btnExcel1_Click(sender As Object, e As EventArgs) Handles btnExcel1.Click
        Dim myBPKGImport As New BPKGImport.clsBPKGImport
        With myBPKGImport
            .KoName = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cboKoGrpName.Text)
            .KoBez = Me.txtKoGrpBez.Text
            .KoStufe = Me.nudKoStrukTiefe.Value
            If bIstEntwicklungNET() Then
                .Separator = Me.txtKoGrpSeparator.Text
            End If
            .SperrKoInfoPanel = True
            .StartExcelKGImport()
        End With
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Toggling between customer and system groups refills the list with no preselection, which
    ''' leaves "&lt;Neu&gt;" in the combo.
    ''' </summary>
    Private Sub chbSystemKGsAnzeigen_CheckedChanged(sender As Object, e As EventArgs) Handles chbSystemKGsAnzeigen.CheckedChanged
        fill_cboKoKostenGrpName("")
    End Sub

    ''' <summary>
    ''' Loads the head named parText first. If it is a system group (VonKunde False), the checkbox
    ''' is checked so that the filtered list contains it. The list then holds either customer or
    ''' system groups, never both, ordered by name. Finally parText is shown by its display name.
    ''' </summary>
    Private Sub fill_cboKoKostenGrpName(parText As String)
        Dim vBaseKoKostenGrpHead As New cBaseKostenGrpHead
        Dim mySingleDBObjCollKostenGrpHead As Collection
        Dim myWhereAddon As String
        Dim myOrder As String
        Dim myKoKostenGrpHead As cKoKostenGrpHead

        vBaseKoKostenGrpHead.Name = parText
        vBaseKoKostenGrpHead.Laden()

        If (vBaseKoKostenGrpHead.ID > 0) Then
            If (Not vBaseKoKostenGrpHead.VonKunde) Then
                ' The handler is detached while the checkbox is set in code. Otherwise it would
                ' call this method again with an empty text and lose the preselection.
                RemoveHandler Me.chbSystemKGsAnzeigen.CheckedChanged, AddressOf chbSystemKGsAnzeigen_CheckedChanged
                Me.chbSystemKGsAnzeigen.Checked = True
                AddHandler Me.chbSystemKGsAnzeigen.CheckedChanged, AddressOf chbSystemKGsAnzeigen_CheckedChanged

            End If
        End If

        ' Unchecked lists only customer groups (VonKunde TRUE); checked lists only system groups.
        myWhereAddon = "VonKunde = TRUE"
        If Me.chbSystemKGsAnzeigen.Checked Then
            myWhereAddon = "VonKunde = FALSE"
        End If

        myOrder = "Name"

        mySingleDBObjCollKostenGrpHead = BPDBEngine.GetObjectResultColl(vBaseKoKostenGrpHead.FullDatabaseName, GetType(cKoKostenGrpHead), myWhereAddon, myOrder, Nothing, Nothing)

        Me.cboKoGrpName.Items.Clear()

        For Each myKoKostenGrpHead In mySingleDBObjCollKostenGrpHead
            Me.cboKoGrpName.Items.Add(cKoKostenGrpHead.GetAnzeigeNameFromName(myKoKostenGrpHead.Name))
        Next

        ' The text is first set to "<Neu>" and then replaced when a name was given. Each
        ' assignment raises TextChanged and so refreshes the step-1 fields.
        Me.cboKoGrpName.Text = Trt("<Neu>")
        If String.IsNullOrEmpty(parText) Then
            Me.cboKoGrpName.Text = Trt("<Neu>")
        Else
            Me.cboKoGrpName.Text = cKoKostenGrpHead.GetAnzeigeNameFromName(parText)

        End If

    End Sub
    ''' <summary>
    ''' A name with no head in the database counts as new: the fields are cleared, the level depth
    ''' defaults to 4 and everything is enabled. An existing head is loaded into the fields. A
    ''' system head can be edited only while system groups are shown, and it can never be deleted.
    ''' </summary>
    Private Sub cboKoGrpName_TextChanged(sender As Object, e As EventArgs) Handles cboKoGrpName.TextChanged
        Dim myBaseKoKostenGrpHead As New cBaseKostenGrpHead
        myBaseKoKostenGrpHead.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cboKoGrpName.Text)

        If myBaseKoKostenGrpHead.Exist() = 0 Then
            Me.txtKoGrpBez.Text = ""
            Me.nudKoStrukTiefe.Value = 4
            Me.txtKoGrpBez.Enabled = True
            Me.nudKoStrukTiefe.Enabled = True
            Me.btnWeiter.Enabled = True
            Me.btnLoeschen.Enabled = True
        Else
            myBaseKoKostenGrpHead.Laden()
            Me.txtKoGrpBez.Text = myBaseKoKostenGrpHead.Bezeichnung
            Me.nudKoStrukTiefe.Value = myBaseKoKostenGrpHead.StrukTiefe
            Me.txtKoGrpSeparator.Text = myBaseKoKostenGrpHead.Separator

            If Not (myBaseKoKostenGrpHead.VonKunde) Then
                If Me.chbSystemKGsAnzeigen.Checked Then
                    Me.txtKoGrpBez.Enabled = True
                    Me.nudKoStrukTiefe.Enabled = True
                    Me.btnWeiter.Enabled = True
                    Me.btnLoeschen.Enabled = False
                Else
                    Me.txtKoGrpBez.Enabled = False
                    Me.nudKoStrukTiefe.Enabled = False
                    Me.btnWeiter.Enabled = False
                    Me.btnLoeschen.Enabled = False
                End If
            Else
                Me.txtKoGrpBez.Enabled = True
                Me.nudKoStrukTiefe.Enabled = True
                Me.btnWeiter.Enabled = True
                Me.btnLoeschen.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletion is limited to customer groups that no cBaseBKBNet row references through
    ''' NachLBoderDIN. Otherwise up to five referencing descriptions are listed and nothing is
    ''' deleted.
    ''' </summary>
    Private Sub btnLoeschen_Click(sender As Object, e As EventArgs) Handles btnLoeschen.Click
        Dim myKoKostenGrpHead As New cKoKostenGrpHead

        myKoKostenGrpHead.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cboKoGrpName.Text)
        If myKoKostenGrpHead.Exist() = 0 Then
            ' Die Kostengruppe ist natürlich NICHT in der DB
        Else
            myKoKostenGrpHead.Laden()
            If myKoKostenGrpHead.VonKunde = False Then
                MsgBox(Trt("Kostengruppe '") & myKoKostenGrpHead.Name & Trt("' NICHT löschbar da Systemkostengruppe"), MsgBoxStyle.Information)
            Else
                ' Prüfen, ob Kosten für nachfragende Vorgangsbeschreibungen vorhanden sind
                Dim myBaseBKBNet As New cBaseBKBNet

                Dim mySingleDBObjCollBaseBKBNet As Collection
                Dim myWhereAddon As String
                Dim myOrder As String = "Erstellungsdatum"

                ' Single quotes in the name are doubled for the SQL literal. For example, the name
                ' A'B gives [NachLBoderDIN] = 'A''B'.
                myWhereAddon = "[NachLBoderDIN] = '" & myKoKostenGrpHead.Name.Replace("'", "''") & "'"

                mySingleDBObjCollBaseBKBNet = BPDBEngine.GetObjectResultColl(myBaseBKBNet.FullDatabaseName, GetType(cBaseBKBNet), myWhereAddon, myOrder, Nothing, Nothing)

                If mySingleDBObjCollBaseBKBNet.Count > 0 Then
                    Dim myStr As String
                    Dim count As Short = 0
                    Dim vBaseBKBNet As cBaseBKBNet

                    myStr = Trt("Es sind Schätzungen mit dieser Kostengruppe vorhanden: ")
                    For Each vBaseBKBNet In mySingleDBObjCollBaseBKBNet
                        count += 1
                        myStr = myStr & vbNewLine & vBaseBKBNet.Bezeichnung
                        ' The loop stops at the fifth entry and appends "..." at that point, even
                        ' when exactly five exist.
                        If count >= 5 Then
                            myStr = myStr & vbNewLine & "..."
                            Exit For
                        End If
                    Next
                    myStr = myStr & vbNewLine & Trt("Löschen NICHT möglich!")

                    MsgBox(myStr, MsgBoxStyle.Information)
                Else
                    If (MsgBox(Trt("Soll die Kostengruppenart mit sämtlichen Kostengruppendetails gelöscht werden?") & " ('" & myKoKostenGrpHead.Name & "')", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal, Trt("Kostengruppenart löschen?")) = MsgBoxResult.Yes) Then

                        ' The head and all of its details are removed, other parts are notified
                        ' through PostViaRuntime_KGDeleted, and the form closes.
                        myKoKostenGrpHead.LoeschenMitDetails()

                        PostViaRuntime_KGDeleted()
                        MsgBox(Trt("Kostengruppe '") & myKoKostenGrpHead.Name & Trt("' wurde gelöscht"), MsgBoxStyle.Information, Trt("KG Gelöscht"))
                        Me.Close()
                    End If

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Validates step 1, then loads the head by name. An unknown name (ID 0 or less) becomes a new
    ''' customer head. An existing system head is refused unless system groups are shown. The head
    ''' is saved before any details exist and is stored in KoKostenGrpHead. The next step is 2 when
    ''' the head has no details (offer a copy) and 3 otherwise.
    ''' </summary>
    Private Sub btnWeiter_Click(sender As Object, e As EventArgs) Handles btnWeiter.Click
        Dim myKoKostenGrpHead As cKoKostenGrpHead
        Dim NoDetailsLeft As Boolean

        ' The "<Neu>" placeholder and an empty name both count as no name.
        If Me.cboKoGrpName.Text = "" Or Me.cboKoGrpName.Text = Trt("<Neu>") Then
            Me.cboKoGrpName.Focus()
            Exit Sub
        End If
        ' The level depth must lie in the range 1 to 100.
        If Me.nudKoStrukTiefe.Value < 1 Or Me.nudKoStrukTiefe.Value > 100 Then
            Me.nudKoStrukTiefe.Focus()
            Exit Sub
        End If
        ' A description of only spaces is rejected and cleared.
        If Me.txtKoGrpBez.Text Is Nothing OrElse Me.txtKoGrpBez.Text.Trim.Length <= 0 Then
            Me.txtKoGrpBez.Text = ""
            Me.txtKoGrpBez.Focus()
            Exit Sub
        End If
        ' ########### Daten sammeln und in der DB speichern

        ' Grunddaten von der Main-Maske holen
        myKoKostenGrpHead = New cKoKostenGrpHead
        myKoKostenGrpHead.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cboKoGrpName.Text)
        ' Set to True for a new head, and also below when a saved head turns out to have no
        ' details.
        NoDetailsLeft = False
        myKoKostenGrpHead.Laden()
        ' Prüfen ob schon existiert, und wenn nicht alles anlegen
        If (myKoKostenGrpHead.ID <= 0) Then
            ' ################################### Neu anlegen
            NoDetailsLeft = True
            ' A head created here is always a customer group, so the user can delete it again
            ' later.
            myKoKostenGrpHead.VonKunde = True
        Else
            If Not (Me.chbSystemKGsAnzeigen.Checked) Then
                Dim myBaseKoKostenGrpHead As CBaseKostenGrpHead = New CBaseKostenGrpHead
                myBaseKoKostenGrpHead.Name = myKoKostenGrpHead.Name
                myBaseKoKostenGrpHead.Laden()
                If myBaseKoKostenGrpHead.VonKunde = False Then
                    MsgBox(Trt("Diese Kostengruppe ist KEINE EIGENE und kann deshalb NICHT geändert werden!"), MsgBoxStyle.Information)
                    Me.cboKoGrpName.Focus()
                    Exit Sub
                End If
            End If
        End If
        myKoKostenGrpHead.Bezeichnung = Me.txtKoGrpBez.Text
        myKoKostenGrpHead.StrukTiefe = Me.nudKoStrukTiefe.Value
        myKoKostenGrpHead.Aktualisierung = System.DateTime.Now
        ' The last user is always written as 0.
        myKoKostenGrpHead.LastUser = 0
        ' The trimmed separator decides how SaveKoKostenGrpHeadTvDetailTree finds levels. Empty
        ' means the level comes from the tree position; non-empty means it comes from the segments
        ' of the number.
        myKoKostenGrpHead.Separator = Trim(Me.txtKoGrpSeparator.Text)

        myKoKostenGrpHead.Speichern()

        ' Details Prüfen
        If myKoKostenGrpHead.KoKostenGrpDetailCol.Count = 0 Then
            NoDetailsLeft = True
        End If

        Me.KoKostenGrpHead = myKoKostenGrpHead

        ' Je nach Zustand den weitere Vorgehensweise in Gang setzen
        If NoDetailsLeft Then
            ' Noch keine Details der Kostengruppe vorhanden
            MakeVisibleGroupBox(2)
        Else
            MakeVisibleGroupBox(3)
        End If
    End Sub
    ''' <summary>
    ''' Runs the Excel import for the current head, then continues like btnWeiter2.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As EventArgs) Handles btnExcel.Click
        Dim myBPKGImport As New BPKGImport.clsBPKGImport

        ' Selecting "<Keine Quelle>" makes the btnWeiter2_Click call below skip the copy branch,
        ' so only the imported rows remain.
        cboKoGrpQuelle.SelectedIndex = 0

        With myBPKGImport
            .KoName = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cboKoGrpName.Text)
            .KoBez = txtKoGrpBez.Text
            .KoStufe = nudKoStrukTiefe.Value

            .SperrKoInfoPanel = True
            .StartExcelKGImport()
        End With
        ' The head is reloaded so that its detail collection contains the imported rows before
        ' step 3 builds the grid.
        Me.KoKostenGrpHead.Laden()
        Me.btnWeiter2_Click(Nothing, Nothing)
    End Sub
    Private Sub btnZurueck1_Click(sender As Object, e As EventArgs) Handles btnZurueck1.Click
        MakeVisibleGroupBox(1)
    End Sub
    ''' <summary>
    ''' Copies details only when a source is selected and the target has no details yet. Each source
    ''' detail is checked against its tree node: nodes deeper than lblBisStufeWert are skipped. When
    ''' lblKGAuswahlHier1 is not the "ALLE" entry, only nodes whose level-1 ancestor has a listed
    ''' number are kept. Kept details are cloned into one batch insert, and the target head is then
    ''' reloaded.
    ''' </summary>
    Private Sub btnWeiter2_Click(sender As Object, e As EventArgs) Handles btnWeiter2.Click
        Dim myKoKostenGrpHeadQuelle As cKoKostenGrpHead
        Dim mySingleDBObjColl As Collection
        Dim MaxCount As Integer
        Dim CurrCount As Integer
        Dim KoKostenGrpDetailQuelle As cKoKostenGrpDetail
        Dim KoKostenGrpDetail As cKoKostenGrpDetail

        ' Soll detail_Kopieren?
        If cboKoGrpQuelle.SelectedIndex > 0 Then
            ' Ginge auch in einem INSERT ... SELECT Statement oder zumindest einem DBObjColl.InsertDBObjekteInDB
            ' weil akt. UserID immer 0 ist.... Aber so ist mehr Kontrolle im Prg.
            If (KoKostenGrpHead.KoKostenGrpDetailCol.Count > 0) Then
                ' Muß nicht sein, da alles neue
            Else
                myKoKostenGrpHeadQuelle = New cKoKostenGrpHead
                myKoKostenGrpHeadQuelle.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cboKoGrpQuelle.Text)
                If (myKoKostenGrpHeadQuelle.Exist() = 1) Then
                    myKoKostenGrpHeadQuelle.Laden()
                    ' ################################################################# PERFORMANCE WICHTIG, Nr. 232185
                    Me.KoKostenGrpHeadQuelle = myKoKostenGrpHeadQuelle
                    ' MaxCount can't be 0 inside the loop, because the loop runs only when the
                    ' collection has entries.
                    MaxCount = KoKostenGrpHeadQuelle.KoKostenGrpDetailCol.Count
                    mySingleDBObjColl = New Microsoft.VisualBasic.Collection

                    For Each KoKostenGrpDetailQuelle In KoKostenGrpHeadQuelle.KoKostenGrpDetailCol
                        CurrCount += 1
                        ' Percentage of the copy done. For example, detail 3 of 12 gives 3 / 12 *
                        ' 100 = 25.
                        ProgressBarCopy.Value = CurrCount / MaxCount * 100
                        ' DoEvents lets the progress bar repaint, but it also lets other UI events
                        ' run in the middle of the copy.
                        Application.DoEvents()
                        ' Prüfen, ob Node in Auswahl durch User berücksichtigt werden soll
                        Dim myTVNode As TreeNode = Nothing
                        Try
                            ' Tree nodes are named "D" plus the detail ID. When Find returns no
                            ' node, indexing element 0 throws, the node stays Nothing and the
                            ' detail is copied without filtering.
                            myTVNode = KoKostenGrpHeadQuelle.TvDetailTree.Nodes.Find("D" & KoKostenGrpDetailQuelle.ID, True)(0)
                        Catch ex As Exception
                            myTVNode = Nothing
                        End Try
                        Dim myGehtOK As Boolean = True
                        If (Not myTVNode Is Nothing) Then
                            ' Tree levels start at 0 for the root, so first-level details are at
                            ' 1. With a limit of 2, a level-3 node is skipped; a limit of 0 skips
                            ' every node below the root.
                            If (myTVNode.Level > Integer.Parse(Me.lblBisStufeWert.Text)) Then
                                myGehtOK = False
                            End If
                            If (Me.lblKGAuswahlHier1.Text <> Trt("ALLE")) Then
                                ' STUFE 1
                                Dim _KoKostenGrpDINNummer As String = Me.lblKGAuswahlHier1.Text
                                ' The list is wrapped in commas so that Contains matches whole
                                ' entries only. For example, ",300,400," contains ",300," but not
                                ' ",30,".
                                If Not (_KoKostenGrpDINNummer.StartsWith(",")) Then _KoKostenGrpDINNummer = "," & _KoKostenGrpDINNummer
                                If Not (_KoKostenGrpDINNummer.EndsWith(",")) Then _KoKostenGrpDINNummer = _KoKostenGrpDINNummer & ","

                                Dim myTVNodeStufe1 As TreeNode = myTVNode
                                ' Walks up to the level-1 ancestor. If a parent is Nothing before
                                ' that level is reached, the loop stops and the number filter is
                                ' not applied.
                                While (myTVNodeStufe1.Level <> 1)
                                    myTVNodeStufe1 = myTVNodeStufe1.Parent
                                    If (myTVNodeStufe1 Is Nothing) Then Exit While
                                End While
                                If (Not (myTVNodeStufe1 Is Nothing)) Then
                                    Dim KoKostenGrpDetailStufe1 As cKoKostenGrpDetail = myTVNodeStufe1.Tag
                                    If Not (_KoKostenGrpDINNummer.Contains("," & KoKostenGrpDetailStufe1.DINNummer & ",")) Then
                                        myGehtOK = False
                                    End If
                                End If

                            End If
                        End If

                        If myGehtOK Then
                            ' The clone gets ID 0 so that the insert creates new rows, and it gets
                            ' the target HeadID so that the rows belong to the edited head.
                            KoKostenGrpDetail = KoKostenGrpDetailQuelle.Clone
                            KoKostenGrpDetail.ID = 0
                            KoKostenGrpDetail.HeadID = KoKostenGrpHead.ID
                            KoKostenGrpDetail.Bezeichnung = KoKostenGrpDetail.Bezeichnung.Trim
                            mySingleDBObjColl.Add(KoKostenGrpDetail)
                        End If
                    Next

                    ' All copied details go to the database in one call instead of one Speichern
                    ' per detail.
                    BPDBEngine.InsertSingleDBObjColl(mySingleDBObjColl, True)
                    ProgressBarCopy.Value = 0

                    ' The reload picks up the inserted rows with their new IDs for step 3.
                    KoKostenGrpHead.Laden()
                End If
            End If
        End If

        ' Step 3 follows whether or not anything was copied.
        MakeVisibleGroupBox(3)

    End Sub
    ''' <summary>
    ''' The source list is refilled each time step 2 becomes visible, so it always excludes the head
    ''' currently edited.
    ''' </summary>
    Private Sub GroupBoxKopierQuelle_VisibleChanged(sender As Object, e As EventArgs) _
    Handles GroupBoxKopierQuelle.VisibleChanged
        If (Me.GroupBoxKopierQuelle.Visible) Then
            Fill_cboKoGrpQuelle()
        End If
    End Sub
    ''' <summary>
    ''' Lists every head, sorted by VonKunde and then by name, except the one being edited. Index 0
    ''' is "&lt;Keine Quelle&gt;", which btnWeiter2_Click treats as "don't copy".
    ''' </summary>
    Private Sub fill_cboKoGrpQuelle()
        Dim myBaseKoKostenGrpHead As New cKoKostenGrpHead
        Dim mySingleDBObjCollKostenGrpHead As Collection
        Dim myWhereAddon As String
        Dim myOrder As String
        Dim myKoKostenGrpHead As cKoKostenGrpHead

        myWhereAddon = ""
        myOrder = "VonKunde, Name"

        mySingleDBObjCollKostenGrpHead = BPDBEngine.GetObjectResultColl(myBaseKoKostenGrpHead.FullDatabaseName, GetType(cKoKostenGrpHead), myWhereAddon, myOrder, Nothing, Nothing)

        Me.cboKoGrpQuelle.Items.Clear()
        Me.cboKoGrpQuelle.Items.Add(Trt("<Keine Quelle>"))

        For Each myKoKostenGrpHead In mySingleDBObjCollKostenGrpHead
            ' KoKostenGrpHead has to be set here, which holds because step 2 is only reached
            ' through btnWeiter_Click.
            If (myKoKostenGrpHead.Name <> Me.KoKostenGrpHead.Name) Then
                Me.cboKoGrpQuelle.Items.Add(cKoKostenGrpHead.GetAnzeigeNameFromName(myKoKostenGrpHead.Name))
            End If
        Next

        ' Selecting index 0 raises SelectedIndexChanged, which disables the extended selection
        ' button.
        Me.cboKoGrpQuelle.SelectedIndex = 0

    End Sub
    Private Sub cboKoGrpQuelle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboKoGrpQuelle.SelectedIndexChanged
        If (cboKoGrpQuelle.Text = Trt("<Keine Quelle>")) Then
            btnErweiterteAuswahl.Enabled = False
        Else
            btnErweiterteAuswahl.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Opens the selection dialog over the source head's first-level details, read-only and with
    ''' multi-select. On OK, the chosen detail IDs are turned into their numbers in
    ''' lblKGAuswahlHier1, and the hierarchy limit goes to lblBisStufeWert. btnWeiter2_Click reads
    ''' both labels.
    ''' </summary>
    Private Sub btnErweiterteAuswahl_Click(sender As Object, e As EventArgs) Handles btnErweiterteAuswahl.Click

        Dim myCollOfSingleDBObjects As Collection
        Dim myfrmAuswahl As frmAuswahl
        Dim myKoKostenGrpHeadQuelle As cKoKostenGrpHead

        myKoKostenGrpHeadQuelle = New cKoKostenGrpHead
        myKoKostenGrpHeadQuelle.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cboKoGrpQuelle.Text)
        myKoKostenGrpHeadQuelle.Laden()

        ' Collection füllen über Root Node vom DV-Tree (Level1-Node)
        myCollOfSingleDBObjects = New Microsoft.VisualBasic.Collection
        ' Nodes(0) is the single root, so its children are the level-1 details. They are keyed "I"
        ' plus their ID in the collection handed to the dialog.
        For Each tn As TreeNode In myKoKostenGrpHeadQuelle.TvDetailTree.Nodes(0).Nodes
            Dim myKoKostenGrpDetail As cKoKostenGrpDetail = tn.Tag
            myCollOfSingleDBObjects.Add(myKoKostenGrpDetail, "I" & myKoKostenGrpDetail.ID)
        Next

        ' Initialize
        myfrmAuswahl = New frmAuswahl
        myfrmAuswahl.ImageFlexArrow = Me.ImageFlexArrow
        myfrmAuswahl.Text = Trt("Quelle Kostengruppenauswahl")

        ' Setdata
        myfrmAuswahl.CollOfSingleDBObjects = myCollOfSingleDBObjects
        myfrmAuswahl.typeOfObjects = GetType(cKoKostenGrpDetail)
        myfrmAuswahl.ParentIDfuerKostengruppen = myKoKostenGrpHeadQuelle.ID
        myfrmAuswahl.MaxStufeFuerKostengruppen = myKoKostenGrpHeadQuelle.StrukTiefe
        myfrmAuswahl.bWithDelete = False
        myfrmAuswahl.bWithEdit = False
        myfrmAuswahl.bWithNeu = False
        myfrmAuswahl.bWithMultilineSelect = True

        ' Show
        myfrmAuswahl.ShowDialog()

        ' Get Data
        If myfrmAuswahl.bOk Then
            Dim StufeBis As System.Int32

            If Not myfrmAuswahl.TSButtonAlle.Checked Then
                Dim strDIAArRet() As String
                ' RetIDs holds comma-separated detail IDs that are looked up under the key "D"
                ' plus ID. For example, "12,15" with numbers 300 and 400 gives "300,400". IDs not
                ' found are skipped.
                strDIAArRet = myfrmAuswahl.RetIDs.Split(",")
                Me.lblKGAuswahlHier1.Text = ""
                For Each strDIAToken As String In strDIAArRet
                    Dim myKoKostenGrpDetail As cKoKostenGrpDetail = Nothing
                    If myKoKostenGrpHeadQuelle.KoKostenGrpDetailCol.Contains("D" & strDIAToken) Then myKoKostenGrpDetail = myKoKostenGrpHeadQuelle.KoKostenGrpDetailCol("D" & strDIAToken)
                    If Not (myKoKostenGrpDetail Is Nothing) Then
                        Me.lblKGAuswahlHier1.Text &= myKoKostenGrpDetail.DINNummer & ","
                    End If
                Next
                ' The trailing comma is cut off here; btnWeiter2_Click adds delimiters again
                ' before matching.
                If Me.lblKGAuswahlHier1.Text.EndsWith(",") Then
                    Me.lblKGAuswahlHier1.Text = Me.lblKGAuswahlHier1.Text.Substring(0, Me.lblKGAuswahlHier1.Text.Length - 1)
                End If
                ' If no chosen ID resolves to a number, the filter falls back to the "ALLE" entry.
                If Me.lblKGAuswahlHier1.Text.Trim = "" Then
                    Me.lblKGAuswahlHier1.Text = Trt("ALLE")
                End If
            Else
                Me.lblKGAuswahlHier1.Text = Trt("ALLE")
            End If
            ' Non-numeric hierarchy text gives the limit 0.
            If (Not Integer.TryParse(myfrmAuswahl.TSTextBoxHierarchie.Text, StufeBis)) Then
                StufeBis = 0
            End If
            Me.lblBisStufeWert.Text = StufeBis.ToString
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after its results have been read.
        myfrmAuswahl.Dispose()
        ' ####################################################################
    End Sub
    ''' <summary>
    ''' True when no head is loaded or when no detail carries an "I", "U" or "D" mark. The back and
    ''' cancel buttons use it to decide whether to ask about saving.
    ''' </summary>
    Public ReadOnly Property AllChangesOnDetailsSaved() As Boolean
        Get
            If (Me.KoKostenGrpHead Is Nothing) Then
                Return True
            End If
            For Each myKostenGrpDetail As cKoKostenGrpDetail In Me.KoKostenGrpHead.KoKostenGrpDetailCol
                If (myKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "I" Or _
                myKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "U" Or _
                myKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "D") Then
                    Return False
                End If
            Next
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Writes the marked details: "I" is stored with ID reset to 0 so that it is inserted, "U" is
    ''' stored, and "D" is deleted only when it already has a database ID.
    ''' </summary>
    Private Sub SaveDetailsToDB()
        If (Not Me.KoKostenGrpHead Is Nothing) Then
            For Each myKostenGrpDetail As cKoKostenGrpDetail In Me.KoKostenGrpHead.KoKostenGrpDetailCol
                Select Case myKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ
                    Case "I"
                        myKostenGrpDetail.ID = 0 ' ###### Nötig wegen Folge-Saves nach insert
                        myKostenGrpDetail.Speichern()
                    Case "U"
                        myKostenGrpDetail.Speichern()
                    Case "D"
                        If myKostenGrpDetail.ID > 0 Then
                            myKostenGrpDetail.Loeschen()
                        End If
                End Select
            Next
        End If
    End Sub
    Private Sub btnZurueck2_Click(sender As Object, e As EventArgs) _
    Handles btnZurueck2.Click

        ' Pins the box to top-left so that the size change of the next step doesn't stretch it.
        Me.GroupBoxBearbeiteDetails.Anchor = AnchorStyles.Top + AnchorStyles.Left

        If (Not Me.AllChangesOnDetailsSaved) Then
            ' OkCancel (1) combined with AbortRetryIgnore (2) gives the value 3, which is
            ' YesNoCancel. Yes saves, No continues without saving, and Cancel stays in step 3.
            Select Case MsgBox(Trt("Sie haben Änderungen an den Kostengruppen durchgeführt. Jetzt speichern?") _
                   , MsgBoxStyle.OkCancel Or _
                      MsgBoxStyle.AbortRetryIgnore Or _
                      MsgBoxStyle.Question, _
                      Trt("Kostengruppen speichern"))

                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Abort
                    ' No Code. Rückgabewert nötig wegen "retryButton"
                    Exit Sub
                Case MsgBoxResult.Yes
                    Me.SaveDetailsToDB()

            End Select
        End If

        ' A head with details returns to step 1; a head without details returns to the copy step.
        If Me.KoKostenGrpHead.KoKostenGrpDetailCol.Count > 0 Then
            MakeVisibleGroupBox(1)
        Else
            MakeVisibleGroupBox(2)
        End If
    End Sub
    Private Sub GroupBoxBearbeiteDetails_Resize(sender As Object, e As EventArgs) Handles GroupBoxBearbeiteDetails.Resize

    End Sub
    ''' <summary>
    ''' Also called directly after a view switch. Rebuilds the grid from the head: in tree view the
    ''' head's tree is refreshed first, then the columns are rebuilt, the rows filled and the column
    ''' widths fitted.
    ''' </summary>
    Private Sub GroupBoxBearbeiteDetails_VisibleChanged(sender As Object, e As EventArgs) _
    Handles GroupBoxBearbeiteDetails.VisibleChanged
        If (Me.GroupBoxBearbeiteDetails.Visible) Then
            If Me.GridAnsichtTree Then
                Me.KoKostenGrpHead.fillTree()
            End If
            initC1FlexGridDetail(Me.GridAnsichtTree)
            fillC1FlexGridDetail(Me.GridAnsichtTree)
            FlexNetSpaltenOptimierenAuchVergroessern(Me.C1FlexGridDetail, 0)

            ' An empty group leaves only the header (list view), or the header and the root row
            ' (tree view, 2 rows). It then gets fixed widths and 50 blank rows for typing.
            If Me.C1FlexGridDetail.Rows.Count = 1 Or (Me.C1FlexGridDetail.Rows.Count = 2 And Me.GridAnsichtTree) Then
                With Me.C1FlexGridDetail
                    .Cols("DINNummer").Width = 70
                    .Cols("Bezeichnung").Width = 380
                    .Cols("MWSt").Width = 50
                End With
                InsertRowsAtTheEnd(50)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Styles are added only once, because the grid keeps them across rebuilds. The "SperrColumns"
    ''' color marks read-only cells for BeforeEdit. Columns and rows are then rebuilt: one fixed
    ''' marker column and three data columns.
    ''' </summary>
    Private Sub initC1FlexGridDetail(parAsTree As Boolean)

        With Me.C1FlexGridDetail
            ' *** Eigentlich überflüssig
            ' Styles
            If Not .Styles.Contains("SperrColumns") Then
                Dim cs As CellStyle = .Styles.Add("SperrColumns")
                cs.BackColor = sperrFarbeFlex
            End If
            If Not .Styles.Contains("EntSperrColumns") Then
                Dim cs As CellStyle = .Styles.Add("EntSperrColumns")
                cs.BackColor = entsperrFarbeFlex
            End If
            If Not .Styles.Contains("MerkFixedRow") Then
                Dim cs As CellStyle = .Styles.Fixed
            End If
            If Not .Styles.Contains("InsertedRow") Then
                Dim cs As CellStyle = .Styles.Add("InsertedRow")
                cs.BackColor = Color.Green
            End If
            If Not .Styles.Contains("UpdatedRow") Then
                Dim cs As CellStyle = .Styles.Add("UpdatedRow")
                cs.BackColor = Color.Yellow
            End If
            If Not .Styles.Contains("DeletedRow") Then
                Dim cs As CellStyle = .Styles.Add("DeletedRow")
                cs.BackColor = Color.Red
            End If
            ' *** BIS HIER

            ' Löschen der Cols
            .Cols.Count = 0

            ' Fixedcol:
            .Cols.Add()
            .Cols(.Cols.Count - 1).Name = "FIXEDCOL"
            .Cols(.Cols.Count - 1).Width = 25
            .Item(0, "FIXEDCOL") = ""
            .Cols.Fixed = 1

            ' Fixed Rows
            .Rows.Count = 0
            .Rows.Count = 1
            .Rows.Fixed = 1

            ' Columns
            .Cols.Add()
            ' The data column names equal the detail properties that the reflection fill methods
            ' look up with GetProperty. Renaming a column therefore leaves that column empty.
            .Cols(.Cols.Count - 1).Name = "DINNummer"
            .Cols("DINNummer").DataType = GetType(String)
            .Item(0, "DINNummer") = "Nr."

            .Cols.Add()
            .Cols(.Cols.Count - 1).Name = "Bezeichnung"
            .Item(0, "Bezeichnung") = "Bezeichnung"

            .Cols.Add()
            .Cols(.Cols.Count - 1).Name = "MWSt"
            .Item(0, "MWSt") = "MwSt"

            ' In tree view the outline is drawn in column 1, the number column.
            If parAsTree Then
                .Tree.Column = 1
            End If
        End With

    End Sub
    ''' <summary>
    ''' Tree view: fills rows from TvDetailTree (levels up to 99), adds one menu item per tree level
    ''' and shows the head's name and description as a read-only row 1. List view: fills rows from
    ''' the detail collection. Both views then color the marker column from each detail's pending
    ''' mark.
    ''' </summary>
    Private Sub fillC1FlexGridDetail(parAsTree As Boolean)
        Dim myTSMenuItem As ToolStripMenuItem
        Dim i As Integer


        Me.TSDDBHierarchie.DropDownItems.Clear()
        If (parAsTree) Then
            fillFlexByTreeAllgemein(Me.C1FlexGridDetail, Me.KoKostenGrpHead.TvDetailTree, 99)

            Me.TSDDBHierarchie.Enabled = True
            With Me.C1FlexGridDetail
                ' For example, a MaximumLevel of 3 gives "Hierarchie 1" to "Hierarchie 3"; each
                ' item's Tag holds its level for TSMI_X_Click.
                For i = 1 To .Tree.MaximumLevel
                    myTSMenuItem = New ToolStripMenuItem
                    myTSMenuItem.Name = "TSMI_" & i
                    myTSMenuItem.Text = Trt("Hierarchie ") & i
                    myTSMenuItem.Tag = i
                    AddHandler myTSMenuItem.Click, AddressOf TSMI_X_Click
                    Me.TSDDBHierarchie.DropDownItems.Add(myTSMenuItem)
                Next
                ' ######## Überschriften der einzelnen Hierarchien definieren
                If .Rows.Count > 1 Then
                    Me.C1FlexGridDetail(1, .Cols("DINNummer").Index) = Me.KoKostenGrpHead.Name
                    Me.C1FlexGridDetail(1, .Cols("Bezeichnung").Index) = Me.KoKostenGrpHead.Bezeichnung
                    Me.C1FlexGridDetail(1, .Cols("MWSt").Index) = ""
                    ' The SperrColumns background equals sperrFarbeFlex, so BeforeEdit refuses
                    ' edits on the head row.
                    Me.C1FlexGridDetail.SetCellStyle(1, Me.C1FlexGridDetail.Cols("DINNummer").Index, Me.C1FlexGridDetail.Styles("SperrColumns"))
                    Me.C1FlexGridDetail.SetCellStyle(1, Me.C1FlexGridDetail.Cols("Bezeichnung").Index, Me.C1FlexGridDetail.Styles("SperrColumns"))
                    Me.C1FlexGridDetail.SetCellStyle(1, Me.C1FlexGridDetail.Cols("MWSt").Index, Me.C1FlexGridDetail.Styles("SperrColumns"))
                End If
            End With
        Else
            Me.TSDDBHierarchie.Enabled = False
            ' ################################### Notwendig und vorhanden bei Teilkopien MASSENPERFORMANCE
            fillFlexByCollAllgemein(Me.C1FlexGridDetail, Me.KoKostenGrpHead.KoKostenGrpDetailCol)
        End If
        If Me.KoKostenGrpHead.Name.StartsWith("LB") Then
            Dim img As Image = Me.imlFlex.Images("flex_lb")
        Else
            Dim img As Image = Me.imlFlex.Images("flex_dinnr")
        End If

        'Set Flex-Control of Changes
        For Each row As Row In Me.C1FlexGridDetail.Rows
            If (Not row.UserData Is Nothing) Then
                Dim userdata As String = row.UserData.ToString
                If userdata.StartsWith("D") Then
                    Dim myKoKostenGrpDetail As cKoKostenGrpDetail = Me.KoKostenGrpHead.KoKostenGrpDetailCol(userdata)
                    Select Case myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ
                        Case "I"
                            Me.C1FlexGridDetail.SetCellStyle(row.Index, Me.C1FlexGridDetail.Cols("FIXEDCOL").Index, Me.C1FlexGridDetail.Styles("InsertedRow"))
                        Case "U"
                            Me.C1FlexGridDetail.SetCellStyle(row.Index, Me.C1FlexGridDetail.Cols("FIXEDCOL").Index, Me.C1FlexGridDetail.Styles("UpdatedRow"))
                        Case "D"
                            Me.C1FlexGridDetail.SetCellStyle(row.Index, Me.C1FlexGridDetail.Cols("FIXEDCOL").Index, Me.C1FlexGridDetail.Styles("DeletedRow"))
                    End Select
                End If
            End If
        Next

        ' Places the cursor on the first data cell when the grid has any.
        If Me.C1FlexGridDetail.Rows.Count > 1 And Me.C1FlexGridDetail.Cols.Count > 1 Then
            Me.C1FlexGridDetail.Row = 1
            Me.C1FlexGridDetail.Col = 1
        End If

    End Sub

    Private Sub BaumansichtToolStripMenuItem_Click(sender As Object, e As EventArgs) _
    Handles BaumansichtToolStripMenuItem.Click
        ' The view switch happens only on a real change, so the grid is not rebuilt without need.
        If GridAnsichtTree = False Then
            ' Dieser Wert wird auch im KoKostenGrpHead Speichern von Details
            '   auf den Kopfsatz mitgespeichert. Diesen veraltet anlassen....
            GridAnsichtTree = True
            GroupBoxBearbeiteDetails_VisibleChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub ListenansichtToolStripMenuItem_Click(sender As Object, e As EventArgs) _
    Handles ListenansichtToolStripMenuItem.Click
        If GridAnsichtTree = True Then
            ' Dieser Wert wird auch im KoKostenGrpHead Speichern von Details
            '   auf den Kopfsatz mitgespeichert. Diesen veraltet anlassen....
            GridAnsichtTree = False
            GroupBoxBearbeiteDetails_VisibleChanged(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' BeforeEdit saved the cell's previous value in the grid Tag, and nothing happens unless the
    ''' value changed. flexDetailAfterEdit decides whether to cancel; a cancel restores the old
    ''' value. The same value is then written into the other rows recorded in merkSelectedRows.
    ''' </summary>
    Private Sub C1FlexGridDetail_AfterEdit(sender As Object, e As RowColEventArgs) Handles C1FlexGridDetail.AfterEdit
        Dim editRow As Integer = e.Row
        Dim editCol As Integer = e.Col
        Dim newValue As Object = Nothing

        ' ################################ INTERESSANT
        newValue = Me.C1FlexGridDetail.Rows(e.Row).Item(e.Col).ToString

        If (Me.C1FlexGridDetail.Tag Is Nothing) OrElse newValue.ToString <> Me.C1FlexGridDetail.Tag.ToString Then
            ' Bearbeitung des Values schon fertig

            e.Cancel = flexDetailAfterEdit(editRow, editCol)
            ' The previous value from Tag is put back, which undoes a rejected number.
            If e.Cancel Then
                Me.C1FlexGridDetail(editRow, editCol) = Me.C1FlexGridDetail.Tag
            End If

            ' Edit events are detached while other rows are written in code, so those writes don't
            ' re-enter this handler or overwrite Tag.
            RemoveHandler Me.C1FlexGridDetail.AfterEdit, AddressOf C1FlexGridDetail_AfterEdit
            RemoveHandler Me.C1FlexGridDetail.BeforeEdit, AddressOf C1FlexGridDetail_BeforeEdit

            If merkSelectedRows.Length > 0 Then
                For Each rc As Integer In merkSelectedRows
                    ' Each extra row runs the same update logic. flexDetailAfterEdit still
                    ' compares against Tag, which holds the previous value of the cell the user
                    ' edited.
                    Me.C1FlexGridDetail.Rows(rc).Item(editCol) = newValue.ToString
                    flexDetailAfterEdit(rc, editCol)
                Next
                Array.Resize(merkSelectedRows, 0)
            End If

            AddHandler Me.C1FlexGridDetail.BeforeEdit, AddressOf C1FlexGridDetail_BeforeEdit
            AddHandler Me.C1FlexGridDetail.AfterEdit, AddressOf C1FlexGridDetail_AfterEdit

        End If


    End Sub

    ''' <summary>
    ''' Returns True to cancel the edit. First, a blank VAT cell gets the configured rate once the
    ''' row has a number or a description. Then, if the value changed, a first number on a blank row
    ''' creates a detail marked "I", a changed number is checked for duplicates, and other columns
    ''' copy all three cells into the linked detail, marked "I" or "U".
    ''' </summary>
    Private Function flexDetailAfterEdit(parEditRow As Integer, parEditCol As Integer) As Boolean
        Dim cancel As Boolean = False

        With Me.C1FlexGridDetail
            Dim newValue As String = ""
            If Not (.Tag Is Nothing) Then
                newValue = .Tag.ToString
            End If
            ' Static: the setting is read only once per form instance, and "19" is used when it is
            ' missing. If parsing fails, TryParse leaves mwstSatz at 0, not 19. The message
            ' appears only when bIstEntwicklungNET() is True.
            Static mwstIniWert As String = CalleTra_Eintrag("Allg-Opts", "MWST", "19")
            Dim mwstSatz As Double = 19
            If Not Double.TryParse(mwstIniWert, mwstSatz) AndAlso bIstEntwicklungNET() Then
                MsgBox("Kein gültiger Mehrwertsteuersatz in AldeTra.ini gespeichert", MsgBoxStyle.OkOnly)
            End If
            ' #######################################################################
            ' Die DINNummer ist bei jeder Kostenpositionszeile schon evtl. vom Anwender eingegeben worden
            ' Sie existiert als Property der cKoKostenGrpDetail() Objekte der KoKostenGrpHead.KoKostenGrpDetailCol
            ' Bei Treeanzeige: Wird auch als Text eines TreeNodes in KoKostenGrpHead.TvDetailTree angezeigt und
            '   kann vom Anwender nicht editiert werden.
            ' Die Zeile ist von der Row dann bekannt, da am UserData-Property die ID des DetailObjekts als
            ' String gespeichert wird.
            Dim colMWSt As Integer = .Cols("MWSt").Index
            ' The VAT default is applied only when another column was edited. For example, typing
            ' 310 into Nr. on a blank row writes the rate 19 into MwSt; the new-row branch below
            ' then formats it as 19.00.
            If (parEditCol <> colMWSt) Then
                ' Nur wenn nicht MWSt geändert, nicht MWSt überschreiben
                If (.Item(parEditRow, colMWSt) Is Nothing) OrElse (.Item(parEditRow, colMWSt).ToString.Trim = "") Then
                    ' MWSt leer,
                    '   Prüfen ob in der selben Col,Row DINNummer schon was steht
                    Dim dinNrRowOKtoSave As Boolean = False
                    If (.Item(parEditRow, .Cols("DINNummer").Index) Is Nothing) Then
                        ' DINNummer nicht eingegeben
                    Else
                        If (.Item(parEditRow, .Cols("DINNummer").Index).ToString.Trim = "") Then
                            ' DINNUmmer nicht eingegeben
                        Else
                            ' ok, MWSt soll so sein wie eingestellt
                            dinNrRowOKtoSave = True
                        End If
                    End If
                    If (Not dinNrRowOKtoSave) Then
                        If (.Item(parEditRow, .Cols("Bezeichnung").Index) Is Nothing) Then
                        Else
                            If (.Item(parEditRow, .Cols("Bezeichnung").Index).ToString.Trim = "") Then
                            Else
                                .Item(parEditRow, colMWSt) = mwstSatz.ToString
                            End If
                        End If
                    Else
                        .Item(parEditRow, colMWSt) = mwstSatz.ToString
                    End If
                End If
            End If

            ' Effekte nur, wenn wirklich geändert
            If (newValue <> .Item(parEditRow, parEditCol).ToString) Then
                If (parEditCol = .Cols("DINNummer").Index) Then
                    ' An empty previous number means the row had no detail yet, so this edit
                    ' creates one.
                    If newValue = "" Then

                        ' Neue Row !
                        Dim myKoKostenGrpDetail As New cKoKostenGrpDetail
                        myKoKostenGrpDetail.DINNummer = .Item(parEditRow, .Cols("DINNummer").Index).ToString
                        If (Not .Item(parEditRow, .Cols("Bezeichnung").Index) Is Nothing) Then
                            myKoKostenGrpDetail.Bezeichnung = .Item(parEditRow, .Cols("Bezeichnung").Index).ToString
                        Else
                            myKoKostenGrpDetail.Bezeichnung = ""
                        End If
                        ' A VAT value that isn't numeric is cleared, and a cleared cell stores 0
                        ' in the detail.
                        If (.Item(parEditRow, .Cols("MWSt").Index) Is Nothing) Then
                            .Item(parEditRow, .Cols("MWSt").Index) = ""
                        Else
                            If (Not IsNumeric(.Item(parEditRow, .Cols("MWSt").Index).ToString)) Then
                                .Item(parEditRow, .Cols("MWSt").Index) = ""
                            Else
                                .Item(parEditRow, .Cols("MWSt").Index) = CDbl(.Item(parEditRow, .Cols("MWSt").Index).ToString).ToString(MYNumberFormatPRZ)
                            End If
                        End If
                        If (.Item(parEditRow, .Cols("MWSt").Index).ToString = "") Then
                            myKoKostenGrpDetail.MWSt = 0
                        Else
                            myKoKostenGrpDetail.MWSt = CDbl(.Item(parEditRow, .Cols("MWSt").Index).ToString)
                        End If
                        myKoKostenGrpDetail.HeadID = KoKostenGrpHead.ID
                        myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "I"
                        ' A result of 0 means the detail was accepted into the head's collection.
                        ' The row is then linked to it through UserData "D" plus its ID. Any other
                        ' result is treated as a duplicate number and cancels the edit.
                        If Me.KoKostenGrpHead.InsertDetailInCollection(myKoKostenGrpDetail) = 0 Then
                            .SetCellStyle(parEditRow, .Cols("FIXEDCOL").Index, .Styles("InsertedRow"))

                            .Rows(parEditRow).UserData = "D" & myKoKostenGrpDetail.ID
                        Else
                            MsgBox(Trt("Nummer schon vorhanden!"), MsgBoxStyle.Information, Trt("Kostengruppen bearbeiten"))
                            cancel = True
                        End If
                    Else
                        ' Prüfen ob DINNUmmer oder im HEAD oder in einem Detail eine zweite Zeile gleicher Nummer hat
                        Dim DINNummer As String = .Item(parEditRow, .Cols("DINNummer").Index).ToString
                        If (DINNummer = "") Then
                            MsgBox(Trt("Nummer muß einen Wert haben!"), MsgBoxStyle.Information, Trt("Kostengruppen bearbeiten"))
                            cancel = True
                        Else
                            For Each myKoKostenGrpDetail As cKoKostenGrpDetail In Me.KoKostenGrpHead.KoKostenGrpDetailCol
                                If (DINNummer = myKoKostenGrpDetail.DINNummer) Then
                                    MsgBox(Trt("Nummer schon vorhanden!"), MsgBoxStyle.Information, Trt("Kostengruppen bearbeiten"))
                                    cancel = True
                                    Exit For
                                End If
                            Next
                            ' Bisher ist alles OK: Prüfung DINNummer einzigartig ist o.k.
                            If Not cancel Then
                                ' Alte Row Ändern
                                Dim myKoKostenGrpDetail As cKoKostenGrpDetail = Me.KoKostenGrpHead.KoKostenGrpDetailCol(.Rows(parEditRow).UserData.ToString)
                                myKoKostenGrpDetail.DINNummer = .Item(parEditRow, .Cols("DINNummer").Index).ToString
                                ' A detail without a database ID stays "I" so that the save
                                ' inserts it; a stored detail becomes "U".
                                If (myKoKostenGrpDetail.ID <= 0) Then
                                    myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "I"
                                    .SetCellStyle(parEditRow, .Cols("FIXEDCOL").Index, .Styles("InsertedRow"))
                                Else
                                    myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "U"
                                    .SetCellStyle(parEditRow, .Cols("FIXEDCOL").Index, .Styles("UpdatedRow"))
                                End If
                            End If

                        End If
                    End If
                Else
                    ' A row without a key (no number entered yet) ignores edits to other columns,
                    ' apart from the VAT default above.
                    If (.Rows(parEditRow).UserData Is Nothing) OrElse (.Rows(parEditRow).UserData.ToString = "") Then
                    Else
                        Dim myKoKostenGrpDetail As cKoKostenGrpDetail = Me.KoKostenGrpHead.KoKostenGrpDetailCol(.Rows(parEditRow).UserData.ToString)
                        myKoKostenGrpDetail.DINNummer = .Item(parEditRow, .Cols("DINNummer").Index).ToString
                        ' In system groups the description is cut to 60 characters in the grid;
                        ' the detail always keeps at most 255. For example, an 80-character text
                        ' becomes 60 in a system group and stays 80 in a customer group.
                        If (Len(.Item(parEditRow, .Cols("Bezeichnung").Index).ToString) > 60 And _
                        (Not Me.KoKostenGrpHead.VonKunde)) Then
                            .Item(parEditRow, .Cols("Bezeichnung").Index) = Strings.Left(.Item(parEditRow, .Cols("Bezeichnung").Index).ToString, 60)
                        End If
                        myKoKostenGrpDetail.Bezeichnung = Strings.Left(.Item(parEditRow, .Cols("Bezeichnung").Index).ToString, 255)

                        If (Not IsNumeric(.Item(parEditRow, .Cols("MWSt").Index).ToString)) Then
                            .Item(parEditRow, .Cols("MWSt").Index) = ""
                        Else
                            .Item(parEditRow, .Cols("MWSt").Index) = CDbl(.Item(parEditRow, .Cols("MWSt").Index).ToString).ToString(MYNumberFormatPRZ)
                        End If
                        If (.Item(parEditRow, .Cols("MWSt").Index).ToString = "") Then
                            myKoKostenGrpDetail.MWSt = 0
                        Else
                            myKoKostenGrpDetail.MWSt = CDbl(.Item(parEditRow, .Cols("MWSt").Index).ToString)
                        End If
                        If (myKoKostenGrpDetail.ID <= 0) Then
                            myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "I"
                            .SetCellStyle(parEditRow, .Cols("FIXEDCOL").Index, .Styles("InsertedRow"))
                        Else
                            myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "U"
                            .SetCellStyle(parEditRow, .Cols("FIXEDCOL").Index, .Styles("UpdatedRow"))
                        End If
                    End If

                End If
            End If

        End With
        Return cancel
    End Function

    ''' <summary>
    ''' Bound to BeforeRowColChange, so it runs before the cursor moves and passes on the arrow
    ''' image.
    ''' </summary>
    Private Sub C1FlexGridDetail_AfterRowColChange(sender As Object, e As RangeEventArgs) Handles C1FlexGridDetail.BeforeRowColChange
        AfterRowColChangeNet(sender, e, Me.ImageFlexArrow)
    End Sub
    ''' <summary>
    ''' Saves the cell's value in Tag for AfterEdit. Cancels editing on cells shown in the locked
    ''' color. Records the other visible selected rows whose cell in this column has no style of its
    ''' own, so that AfterEdit can fill them too.
    ''' </summary>
    Private Sub C1FlexGridDetail_BeforeEdit(sender As Object, e As RowColEventArgs) Handles C1FlexGridDetail.BeforeEdit
        With Me.C1FlexGridDetail
            .Tag = .Item(e.Row, e.Col)
            ' Selected Rows merken in einem Array
            Dim myCellStyle As CellStyle = .GetCellStyleDisplay(e.Row, e.Col)
            If (Not (myCellStyle Is Nothing)) Then
                If (myCellStyle.BackColor = sperrFarbeFlex) Then
                    e.Cancel = True
                End If

                Array.Resize(merkSelectedRows, 0)

                With Me.C1FlexGridDetail
                    Dim firstRowSelected As Integer = .Row
                    Dim lastRowSelected As Integer = .Row
                    If (.Selection.IsValid) Then
                        ' Selection ends may come in either order. For example, dragging from row
                        ' 5 up to row 2 gives r1 = 5 and r2 = 2, so rows 2 to 5 are scanned; the
                        ' cursor row itself is excluded.
                        firstRowSelected = Math.Min(.Selection.r1, .Selection.r2)
                        lastRowSelected = Math.Max(.Selection.r1, .Selection.r2)
                    End If

                    Dim merkCount As Integer = 0
                    For i As Integer = firstRowSelected To lastRowSelected
                        If (i <> .Row AndAlso Not (.Rows(i).Visible = False)) Then
                            If (.GetCellStyle(i, .Col) Is Nothing) Then
                                Array.Resize(merkSelectedRows, merkCount + 1)
                                merkSelectedRows(merkCount) = i
                                merkCount += 1
                            End If
                        End If
                    Next
                End With
            End If
        End With
    End Sub

    Private Sub TSMI_X_Click(sender As Object, e As EventArgs)
        ' The menu item's Tag holds a level, and the grid outline is shown collapsed to that
        ' level.
        Me.C1FlexGridDetail.Tree.Show(CType(sender, ToolStripMenuItem).Tag)
    End Sub

    ''' <summary>
    ''' Outside design mode, On Error Resume Next makes failing statements continue with the next
    ''' line. With a separator the head's tree is rebuilt before saving. The form closes only when
    ''' the hierarchy check succeeds.
    ''' </summary>
    Private Sub btnFertigstellen_Click(sender As Object, e As EventArgs) Handles btnFertigstellen.Click
        If (IsDesignNET() = False) Then
            On Error Resume Next
        End If

        Me.Cursor = Cursors.WaitCursor

        If Me.KoKostenGrpHead.Separator <> "" Then
            Me.KoKostenGrpHead.fillTree()
        End If

        Dim mySpeichernOK As Boolean = SaveKoKostenGrpHeadCollection()

        Me.Cursor = Cursors.Default

        If (mySpeichernOK) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Saves without closing. The result of the hierarchy check is not used here, but its messages
    ''' still appear.
    ''' </summary>
    Private Sub btnUebernehmen_Click(sender As Object, e As EventArgs) Handles btnUebernehmen.Click
        If (IsDesignNET() = False) Then
            On Error Resume Next
        End If

        Me.Cursor = Cursors.WaitCursor
        SaveKoKostenGrpHeadCollection()

        ' Vorbeugung IDs stimmen für undo DB-Changes
        Me.KoKostenGrpHead.Laden()
        initC1FlexGridDetail(GridAnsichtTree)
        fillC1FlexGridDetail(GridAnsichtTree)
        FlexNetSpaltenOptimierenAuchVergroessern(Me.C1FlexGridDetail, 0)

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes every marked detail. Unstored details are inserted for "I" or "U"; a "D" on an
    ''' unstored detail needs no action. Stored details are updated for "I" or "U" and deleted for
    ''' "D". Then Stufe is cleared on this head's detail with the highest number, the head is
    ''' reloaded, and its tree is walked from the root to store levels and parents.
    ''' </summary>
    Private Function SaveKoKostenGrpHeadCollection() As Boolean
        For Each myKoKostenGrpDetail As cKoKostenGrpDetail In Me.KoKostenGrpHead.KoKostenGrpDetailCol
            ' An ID of 0 or less means not stored; it is normalized to 0 before Speichern.
            If (myKoKostenGrpDetail.ID <= 0) Then
                myKoKostenGrpDetail.ID = 0
                Select Case myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ
                    Case "I", "U"
                        myKoKostenGrpDetail.Speichern()
                    Case "D"
                    Case Else
                End Select
            Else
                ' #################### Relativ egal dann, ob I,U oder leer
                Select Case myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ
                    Case "I", "U"
                        myKoKostenGrpDetail.Speichern()
                    Case "D"
                        myKoKostenGrpDetail.Loeschen()
                    Case Else
                End Select
            End If
        Next
        Dim mySQLStr As String
        ' HeadID is the head's numeric ID concatenated into the SQL text. The subquery limits the
        ' highest-number search to this head.
        mySQLStr = "UPDATE KostenGrpDetail " & _
            "SET Stufe = NULL " & _
            "WHERE HeadID = " & Me.KoKostenGrpHead.ID & " " & _
            "AND DINNummer = (SELECT MAX(DINNummer) " & _
                            "FROM KostenGrpDetail " & _
                            "WHERE HeadID = " & Me.KoKostenGrpHead.ID & ")"
        BPDBEngine.SetUpNonSELECT(Me.KoKostenGrpHead.FullDatabaseName, mySQLStr)

        ' The reload rebuilds the tree from the saved rows, so node names match the detail keys
        ' used in the walk.
        Me.KoKostenGrpHead.Laden()

        ' must nacheinander durchlaufen werden.
        Return SaveKoKostenGrpHeadTvDetailTree(Me.KoKostenGrpHead.TvDetailTree.Nodes(0))
    End Function

    ''' <summary>
    ''' This walks the tree depth first from the given node and saves level and parent for each
    ''' child. It shows a message for every hierarchy error in the subtree and returns False if there
    ''' was one.
    ''' </summary>
    Private Function SaveKoKostenGrpHeadTvDetailTree(parParentTreeNode As TreeNode) As Boolean
        Dim myKoKostenGrpDetail_ParentDINNummer As String
        Dim myCurrLevel As Int16
        Dim myRetValOK As Boolean = True

        myKoKostenGrpDetail_ParentDINNummer = ""
        ' Children sit one level below the node: the root is at level 0, so its children get level
        ' 1.
        myCurrLevel = (parParentTreeNode.Level + 1)

        Dim err_HierarchieStufeNummer As Boolean
        ' Die TreeNode-Collection von KoKostenGrpHead zum Speichern ist schon aktuell
        '   (kann von der KoKostenGrpCol abweichen)
        Dim myKoKostenGrpDetail As cKoKostenGrpDetail
        ' #########################################################
        ' Als ROOT die 1. Ebene abarbeiten,
        '   da Teilspeichern (einzelne Items) nicht sinnvoll ist
        ' #########################################################
        If parParentTreeNode.Name <> "MYROOT" Then
            ' The parent number comes from the parent node's detail, found by node name. Children
            ' of "MYROOT" keep an empty parent number.
            myKoKostenGrpDetail_ParentDINNummer = CType(Me.KoKostenGrpHead.KoKostenGrpDetailCol(parParentTreeNode.Name), cKoKostenGrpDetail).DINNummer
        End If
        For Each myCurrNode As TreeNode In parParentTreeNode.Nodes
            Dim myKoKostenGrpDetailName As String = myCurrNode.Name

            ' Node names equal the keys of the head's detail collection.
            myKoKostenGrpDetail = Me.KoKostenGrpHead.KoKostenGrpDetailCol(myKoKostenGrpDetailName)
            err_HierarchieStufeNummer = False
            ' With a separator, a detail whose level is 0 gets its level and parent from its
            ' number. For example, with "." the number 3.1.2 splits into three parts, giving level
            ' 3 and parent 3.1; a number without the separator gives level 1 and an empty parent.
            If (myKoKostenGrpDetail.Stufe = 0) And (Not (Me.KoKostenGrpHead.Separator = "")) Then
                Dim list As New List(Of String)(myKoKostenGrpDetail.DINNummer.Split(CChar(Me.KoKostenGrpHead.Separator)))
                Dim intStufe As Int16 = list.Count
                list.RemoveAt(list.Count - 1)
                Dim myStrParent As String = String.Join(Me.KoKostenGrpHead.Separator, list)

                myKoKostenGrpDetail.Stufe = intStufe
                myKoKostenGrpDetail.ParentDINNummer = myStrParent


            End If
            ' Without a separator, the tree position defines level and parent, and a detail is
            ' stored only when these differ. With a separator, every detail is stored.
            If ((myKoKostenGrpDetail.Stufe <> myCurrLevel) Or (myKoKostenGrpDetail.ParentDINNummer <> myKoKostenGrpDetail_ParentDINNummer)) _
            And (Me.KoKostenGrpHead.Separator = "") Then
                myKoKostenGrpDetail.Stufe = myCurrLevel
                myKoKostenGrpDetail.ParentDINNummer = myKoKostenGrpDetail_ParentDINNummer
                myKoKostenGrpDetail.Speichern()
            ElseIf (Me.KoKostenGrpHead.Separator <> "") Then
                myKoKostenGrpDetail.Speichern()
            End If
            ' Children are stored before this detail is checked, and an error anywhere below makes
            ' the whole result False.
            If Not SaveKoKostenGrpHeadTvDetailTree(myCurrNode) Then myRetValOK = False
            ' Prüfungen der Korrekt gespeicherten Hierarchie
            ' müssen bei rekursivem Aufbau am Ende der aktuellen Rekursion gemacht werden
            ' ( z.B. 3.1.2 muß als Eltern 3.1 haben )
            If myKoKostenGrpDetail.ParentDINNummer <> "" Or _
            (myKoKostenGrpDetail.ParentDINNummer = "" And myKoKostenGrpDetail.Stufe > 1) Then
                ' The check covers details with a parent number or a level above 1. It fails when
                ' such a detail has no tree parent, or sits directly under the root while above
                ' level 1, or when its tree parent's number differs from its stored parent. For
                ' example, 3.1.2 under node 3.1 passes, but under 3.2 it fails.
                If (myCurrNode.Parent Is Nothing) Then
                    err_HierarchieStufeNummer = True
                Else
                    Dim parParentName As String = myCurrNode.Parent.Name
                    If parParentName = "MYROOT" And myKoKostenGrpDetail.Stufe > 1 Then
                        err_HierarchieStufeNummer = True
                    Else
                        ' ##################################################################################
                        ' Für jedes KoKostenGrpDetail kann! die Stufe > 1 eine Parent.DINNummer haben.
                        Dim myParentDetail As cKoKostenGrpDetail = Me.KoKostenGrpHead.KoKostenGrpDetailCol(parParentName)
                        If myParentDetail.DINNummer Is Nothing OrElse myParentDetail.DINNummer <> myKoKostenGrpDetail.ParentDINNummer Then
                            err_HierarchieStufeNummer = True
                        End If
                    End If
                End If
                ' One message is shown per faulty detail, so a broken subtree can show several
                ' boxes. False keeps the form open in btnFertigstellen_Click.
                If err_HierarchieStufeNummer Then
                    MsgBox(Trt("Die Hierarchie der Nummern ist fehlerhaft!"), _
                    MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, _
                    Trt("Fehler") & " " & Trt("bei") & " " & Trt("Nr.") & ": '" & myKoKostenGrpDetail.DINNummer & "'")
                    myRetValOK = False
                End If
            End If

        Next
        Return myRetValOK
    End Function

    Private Sub NeueZeileVorAktuellerZeileEinfügenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NeueZeileVorAktuellerZeileEinfuegenToolStripMenuItem.Click
        Dim myCurrRow As Integer = Me.C1FlexGridDetail.Row
        ' Row 0 is the header. With no data row under the cursor, a single row is appended
        ' instead.
        If myCurrRow <= 0 Then
            '' Wenn keine Cursorposition im Grid, dann ans Ende
            InsertRowsAtTheEnd(1)
        Else
            '' Ansonsten bei erster Selektion 1 dann davor einfügen
            Me.C1FlexGridDetail.Focus()
            Dim tempRow As Row = Me.C1FlexGridDetail.AddItem("", myCurrRow)
            ' UserData "" marks a row with no detail yet. flexDetailAfterEdit links it on the
            ' first number entered.
            tempRow.UserData = ""
            Me.C1FlexGridDetail.Row = tempRow.Index
            Me.C1FlexGridDetail.Col = Me.C1FlexGridDetail.Cols("DINNummer").Index
            ' Falls Zeile in einem gespeicherten Element die neu eingefügt wird, nur momentan, da edit changed.
            ' Style noch nicht zuordnen
        End If
    End Sub
    Private Sub NeueZeileNachAktuellerZeileEinfügenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NeueZeileNachAktuellerZeileEinfuegenToolStripMenuItem.Click
        Dim myCurrRow As Integer = Me.C1FlexGridDetail.Row
        If myCurrRow <= 0 Then
            '' Wenn keine Cursorposition im Grid, dann ans Ende
            InsertRowsAtTheEnd(1)
        Else
            Me.C1FlexGridDetail.Focus()
            ' Inserting at myCurrRow + 1 puts the new row directly below the cursor row.
            Dim tempRow As Row = Me.C1FlexGridDetail.AddItem("", myCurrRow + 1)
            tempRow.UserData = ""
            Me.C1FlexGridDetail.Row = tempRow.Index
            Me.C1FlexGridDetail.Col = Me.C1FlexGridDetail.Cols("DINNummer").Index
            ' Falls Zeile in einem gespeicherten Element die neu eingefügt wird, nur momentan, da edit changed.
            ' Style noch nicht zuordnen
        End If
    End Sub
    ''' <summary>
    ''' Appends blank rows marked with UserData "". The cursor jumps to the first new row only when
    ''' at least two rows were added. For example, 10 rows plus 50 gives 10 &lt; 59, so row 10 is
    ''' selected and the view scrolls to row 9. Adding 1 row gives 10 &lt; 10, which is false, so
    ''' the cursor stays.
    ''' </summary>
    Private Sub InsertRowsAtTheEnd(parAnzRows As Integer)
        Dim preCount As Integer = Me.C1FlexGridDetail.Rows.Count

        For i As Integer = 1 To parAnzRows
            Dim tempRow As Row = Me.C1FlexGridDetail.AddItem("")
            tempRow.UserData = ""
        Next
        Me.C1FlexGridDetail.Focus()
        ' Wenn der Focus auf diese Zeile gelegt werden kann,
        ' Auf 3. Spalte
        If (preCount < Me.C1FlexGridDetail.Rows.Count - 1) And (preCount > 0) Then
            Me.C1FlexGridDetail.Row = preCount
            Me.C1FlexGridDetail.Col = Me.C1FlexGridDetail.Cols("DINNummer").Index
            If (preCount > 2) Then
                Me.C1FlexGridDetail.TopRow = preCount - 1
            End If
        End If
    End Sub
    Private Sub btnCancel3_Click(sender As Object, e As EventArgs) Handles btnCancel3.Click
        ' Same prompt as in btnZurueck2_Click: the combined style gives Yes, No and Cancel, and
        ' Yes writes the marked details.
        If (Not Me.AllChangesOnDetailsSaved) Then
            Select Case MsgBox(Trt("Sie haben Änderungen an den Kostengruppen durchgeführt. Jetzt speichern?") _
                   , MsgBoxStyle.OkCancel Or _
                      MsgBoxStyle.AbortRetryIgnore Or _
                      MsgBoxStyle.Question, _
                      Trt("Kostengruppen speichern"))

                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Abort
                    ' No Code. Rückgabewert nötig wegen "retryButton"
                    Exit Sub
                Case MsgBoxResult.Yes
                    Me.SaveDetailsToDB()
            End Select
        End If
    End Sub
    Private Sub MarkForDeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MarkForDeleteToolStripMenuItem.Click
        MarkSelectedRowsForDelete()
    End Sub
    ''' <summary>
    ''' Selected rows linked to a detail are marked "D" and colored. Selected rows that are
    ''' unlinked, or whose key is not in the collection, exist only in the grid and are removed.
    ''' With no selection, the cursor row is handled the same way.
    ''' </summary>
    Private Sub MarkSelectedRowsForDelete()
        ' Grundsatz: Name des Detailelements ist gleich Name des TreeNodes im FLEX
        ' Damit kann bei mouse_up ein click ausgelöst werden, denn die DINNummer und die Zugehörigkeit
        ' zum Detailelement ist klar und die Row kann markiert werden.

        Dim noEntriesseSelected As Boolean = False
        Dim noRowSelected As String = ""
        For Each myGrFlRow As Row In Me.C1FlexGridDetail.Rows
            If (myGrFlRow.Selected) Then
                noEntriesseSelected = True
                ' Rows added by this form carry UserData "", so ToString works for them.
                Dim myFlRowUserData As String = myGrFlRow.UserData.ToString
                If (myFlRowUserData <> "") Then
                    Try
                        Dim myKoKostenGrpDetail As cKoKostenGrpDetail = Me.KoKostenGrpHead.KoKostenGrpDetailCol.Item(myFlRowUserData)
                        Me.C1FlexGridDetail.SetCellStyle(myGrFlRow.Index, Me.C1FlexGridDetail.Cols("FIXEDCOL").Index, Me.C1FlexGridDetail.Styles("DeletedRow"))
                        myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "D"
                    Catch ex As Exception
                        ' Nicht vorhanden
                        noRowSelected &= myGrFlRow.Index & ","
                    End Try
                Else
                    noRowSelected &= myGrFlRow.Index & ","
                End If

            End If
        Next
        If noRowSelected.EndsWith(",") Then
            ' Letztes , abschneiden
            noRowSelected = noRowSelected.Substring(0, noRowSelected.Length - 1)
            ' Wenn leze Row gelöscht werden soll, die nicht DB-gespeichert dann lösch-markieren
            Dim i As Integer = 0
            Dim tempA() As String = noRowSelected.Split(",")
            Dim tempArr(tempA.Length - 1) As Integer
            For Each tempStr As String In tempA
                tempArr(i) = Integer.Parse(tempStr)
                i += 1
            Next
            ' Rows are removed from the highest index down. For example, with 4 and 7, removing 7
            ' first keeps row 4 where it is; removing 4 first would shift row 7 to 6.
            Array.Sort(tempArr)
            For i = tempArr.GetUpperBound(0) To tempArr.GetLowerBound(0) Step -1
                Me.C1FlexGridDetail.RemoveItem(tempArr(i))
            Next

        End If

        If (Not noEntriesseSelected) Then
            Dim myGRFlRow As Row = Me.C1FlexGridDetail.Rows(Me.C1FlexGridDetail.Row())
            Dim myFlRowUserData As String = myGRFlRow.UserData.ToString
            If (myFlRowUserData <> "") Then
                Dim myKoKostenGrpDetail As cKoKostenGrpDetail = Me.KoKostenGrpHead.KoKostenGrpDetailCol.Item(myFlRowUserData)
                Me.C1FlexGridDetail.SetCellStyle(myGRFlRow.Index, Me.C1FlexGridDetail.Cols("FIXEDCOL").Index, Me.C1FlexGridDetail.Styles("DeletedRow"))
                myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "D"
            Else
                Me.C1FlexGridDetail.RemoveItem(myGRFlRow.Index)
            End If
        End If
    End Sub
    Private Sub MarkForNOTDeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MarkForNOTDeleteToolStripMenuItem.Click
        MarkSelectedRowsAsNOTDelete()
    End Sub
    ''' <summary>
    ''' Reverses a delete mark: an unstored detail goes back to "I" (green), and a stored one loses
    ''' its mark and gets the plain fixed style. With no selection, the cursor row is used.
    ''' </summary>
    Private Sub MarkSelectedRowsAsNOTDelete()
        ' Grundsatz: Name des Detailelements ist gleich Name des TreeNodes im FLEX
        Dim noEntrieseSelected As Boolean = False
        For Each myGrFlRow As Row In Me.C1FlexGridDetail.Rows
            If (myGrFlRow.Selected) Then
                noEntrieseSelected = True
                Dim myFlRowUserData As String = myGrFlRow.UserData.ToString
                If (myFlRowUserData <> "") Then
                    ' Wenn Zeile aus der DB kommt:
                    '   gefärbte Zeile, deren Detail-Objekt Löschmarkiert ist, wird wieder entfärbt
                    Dim myKoKostenGrpDetail As cKoKostenGrpDetail = Me.KoKostenGrpHead.KoKostenGrpDetailCol.Item(myFlRowUserData)
                    If myKoKostenGrpDetail.ID <= 0 Then
                        Me.C1FlexGridDetail.SetCellStyle(myGrFlRow.Index, Me.C1FlexGridDetail.Cols("FIXEDCOL").Index, Me.C1FlexGridDetail.Styles("InsertedRow"))
                        myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "I"
                    Else
                        ' The fixed style resets the marker cell to its uncolored look.
                        Me.C1FlexGridDetail.SetCellStyle(myGrFlRow.Index, Me.C1FlexGridDetail.Cols("FIXEDCOL").Index, Me.C1FlexGridDetail.Styles.Fixed)
                        myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = ""
                    End If
                End If
            End If
        Next
        If Not (noEntrieseSelected) Then
            ' Wenn alle Datenzeilen deselektiert sind und der Cursor in einer Zeile ist, wird diese Zeile
            '   auf selektiert gesetzt
            Dim myGRFlRow As Row = Me.C1FlexGridDetail.Rows(Me.C1FlexGridDetail.Row())
            Dim myFlRowUserData As String = myGRFlRow.UserData.ToString
            If (myFlRowUserData <> "") Then
                ' Wenn Zeile aus der DB kommt:
                '   gefärbte Zeile, deren Detail-Objekt Löschmarkiert ist, wird wieder entfärbt
                Dim myKoKostenGrpDetail As cKoKostenGrpDetail = Me.KoKostenGrpHead.KoKostenGrpDetailCol.Item(myFlRowUserData)
                If myKoKostenGrpDetail.ID <= 0 Then
                    Me.C1FlexGridDetail.SetCellStyle(myGRFlRow.Index, Me.C1FlexGridDetail.Cols("FIXEDCOL").Index, Me.C1FlexGridDetail.Styles("InsertedRow"))
                    myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = "I"
                Else
                    Me.C1FlexGridDetail.SetCellStyle(myGRFlRow.Index, Me.C1FlexGridDetail.Cols("FIXEDCOL").Index, Me.C1FlexGridDetail.Styles.Fixed)
                    myKoKostenGrpDetail.GeloeschtEingefuegtGeaendertKZ = ""
                End If
            End If
        End If
    End Sub

    Private Sub LeerzeilenAmEndeAnfuegenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LeerzeilenAmEndeAnfuegenToolStripMenuItem.Click
        InsertRowsAtTheEnd(50)
    End Sub

    Private Sub TSBAnsichtBaumListe_Click(sender As Object, e As EventArgs) Handles TSBAnsichtBaumListe.Click
        ' The toolbar button's checked state picks the tree view; the grid is rebuilt only when
        ' the view actually changes.
        If TSBAnsichtBaumListe.Checked Then
            If GridAnsichtTree = False Then
                GridAnsichtTree = True
                GroupBoxBearbeiteDetails_VisibleChanged(Nothing, Nothing)
            End If
        ElseIf GridAnsichtTree = True Then
            GridAnsichtTree = False
            GroupBoxBearbeiteDetails_VisibleChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub fill_imlFlex()
        ' Load reads the arrow image by its key, so these keys have to stay as they are.
        Me.imlFlex.Images.Clear()
        Me.imlFlex.Images.Add("flex_arrow", My.Resources.flex_arrow)
        Me.imlFlex.Images.Add("flex_dinnr", My.Resources.flex_dinnr)
        Me.imlFlex.Images.Add("flex_lb", My.Resources.flex_lb)
    End Sub

    ''' <summary>
    ''' Shows exactly one step box. Steps 2 and 3 reuse the position of step 1, and step 2 also
    ''' takes its size. The form is then resized around the visible box.
    ''' </summary>
    Private Sub MakeVisibleGroupBox(par1_2_3 As Integer)
        Select Case par1_2_3
            Case 1
                GroupBoxGrunddaten.Visible = True
                GroupBoxKopierQuelle.Visible = False
                GroupBoxBearbeiteDetails.Visible = False
            Case 2
                GroupBoxGrunddaten.Visible = False
                GroupBoxKopierQuelle.Visible = True
                GroupBoxKopierQuelle.Top = GroupBoxGrunddaten.Top
                GroupBoxKopierQuelle.Left = GroupBoxGrunddaten.Left
                GroupBoxKopierQuelle.Width = GroupBoxGrunddaten.Width
                GroupBoxKopierQuelle.Height = GroupBoxGrunddaten.Height
                GroupBoxBearbeiteDetails.Visible = False
            Case 3
                GroupBoxGrunddaten.Visible = False
                GroupBoxKopierQuelle.Visible = False
                GroupBoxBearbeiteDetails.Visible = True
                GroupBoxBearbeiteDetails.Top = GroupBoxGrunddaten.Top
                GroupBoxBearbeiteDetails.Left = GroupBoxGrunddaten.Left
        End Select
        ' Changing visibility doesn't raise Resize, so the form is fitted by a direct call.
        frmMain_Resize(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Turns grid drawing off while rows are added. The Tag type of the root node is used to read
    ''' every node's properties, so all tags are expected to have that type.
    ''' </summary>
    Private Sub fillFlexByTreeAllgemein(parFlex As C1.Win.C1FlexGrid.C1FlexGrid, parTree As TreeView, _
    parBisLevel As Integer)
        parFlex.Redraw = False

        If parTree.Nodes.Count > 0 Then
            Dim myType As Type = parTree.Nodes(0).Tag.GetType
            fillFlexByTreeNodeAllgemeinRekursiv(parFlex, parTree.Nodes(0), myType, parBisLevel)
        End If
        parFlex.Redraw = True
    End Sub
    ''' <summary>
    ''' Adds the node as a grid node row, then its children, depth first, so each child follows its
    ''' parent. UserData holds the node name, which is the detail key used by the edit and mark
    ''' methods.
    ''' </summary>
    Private Sub fillFlexByTreeNodeAllgemeinRekursiv(parFlex As C1.Win.C1FlexGrid.C1FlexGrid, _
    parNode As TreeNode, parType As Type, parBisLevel As Integer)
        If (parNode.Level <= parBisLevel) Then
            With parFlex
                Dim myNodeTag = parNode.Tag
                Application.DoEvents()
                ' Füllen Node als Row  ##########################################################################
                .Rows.Count += 1

                With .Rows(.Rows.Count - 1)
                    .IsNode = True
                    .UserData() = parNode.Name
                    .Node.Level = parNode.Level
                End With

                Dim intCol As Integer
                Dim myColName As String
                Dim myPropertyInfo As System.Reflection.PropertyInfo
                Dim myValue As Object

                ' Each column is filled from the property with the same name. Columns without such
                ' a property, and Nothing values, leave the cell empty.
                For intCol = 0 To .Cols.Count - 1
                    myColName = .Cols(intCol).Name
                    myPropertyInfo = parType.GetProperty(myColName)
                    If (Not myPropertyInfo Is Nothing) Then
                        myValue = myPropertyInfo.GetValue(myNodeTag, Nothing)
                        If (Not myValue Is Nothing) Then
                            .Item(.Rows.Count - 1, intCol) = myValue.ToString
                        End If
                    End If
                Next
                For Each tn As TreeNode In parNode.Nodes
                    ' RECURSION !!!
                    fillFlexByTreeNodeAllgemeinRekursiv(parFlex, tn, parType, parBisLevel)
                Next
            End With
        End If

    End Sub
    ''' <summary>
    ''' List-view fill: one row per object, linked by UserData "D" plus the object's ID, with cells
    ''' filled by property name as in the tree fill. An empty collection adds nothing.
    ''' </summary>
    Private Sub fillFlexByCollAllgemein(parFlex As C1.Win.C1FlexGrid.C1FlexGrid, parCollection As Microsoft.VisualBasic.Collection)
        If (parCollection.Count >= 1) Then

            With parFlex
                .Redraw = False

                For Each obj As Object In parCollection
                    Application.DoEvents()
                    .Rows.Count += 1
                    Dim thiisTypeLookAtWithReflection As Type = obj.GetType
                    Dim myRow As Row = .Rows(.Rows.Count - 1)

                    Dim myPropertyInfoNodeID As System.Reflection.PropertyInfo
                    myPropertyInfoNodeID = thiisTypeLookAtWithReflection.GetProperty("ID")
                    If (Not myPropertyInfoNodeID Is Nothing) Then
                        Dim myValue As Object = myPropertyInfoNodeID.GetValue(obj, Nothing)
                        If myValue IsNot Nothing Then
                            myRow.UserData() = "D" & myValue.ToString
                        End If
                    End If

                    Dim intCol As Integer
                    Dim myColName As String
                    Dim myPropertyInfo As System.Reflection.PropertyInfo
                    Dim myValue2 As Object
                    For intCol = 0 To .Cols.Count - 1
                        myColName = .Cols(intCol).Name
                        myPropertyInfo = thiisTypeLookAtWithReflection.GetProperty(myColName)
                        If (Not myPropertyInfo Is Nothing) Then
                            myValue2 = myPropertyInfo.GetValue(obj, Nothing)
                            If (Not myValue2 Is Nothing) Then
                                .Item(.Rows.Count - 1, intCol) = myValue2.ToString
                            End If
                        End If
                    Next
                Next

                .Redraw = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' The handler is detached because setting ClientSize raises Resize again. For example, a 400 x
    ''' 300 box with margins of 12 gives a 424 x 324 client area. Steps 1 and 2 re-attach the
    ''' handler, so user resizes snap back.
    ''' </summary>
    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        RemoveHandler Me.Resize, AddressOf frmMain_Resize
        ' Höhe ist äußerer Rand+3Features

        If WhatPanelIsVisible = 1 Then
            Dim newClientSize As New Size
            newClientSize = New Size(Me.GroupBoxGrunddaten.Width + leftMargin + rightMargin, _
                                     Me.GroupBoxGrunddaten.Height + topMargin + topMargin)
            Me.ClientSize = newClientSize
            AddHandler Me.Resize, AddressOf frmMain_Resize
        ElseIf WhatPanelIsVisible = 2 Then
            Dim newClientSize As New Size
            newClientSize = New Size(Me.GroupBoxKopierQuelle.Width + leftMargin + rightMargin, _
                                     Me.GroupBoxKopierQuelle.Height + topMargin + topMargin)
            Me.ClientSize = newClientSize
            AddHandler Me.Resize, AddressOf frmMain_Resize
        ElseIf WhatPanelIsVisible = 3 Then
            ' The box is pinned to top-left while the form is sized around it, then anchored on
            ' all sides so that it follows later user resizes in step 3.
            Me.GroupBoxBearbeiteDetails.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            Dim newClientSize As New Size
            newClientSize = New Size(Me.GroupBoxBearbeiteDetails.Width + leftMargin + rightMargin, _
                                     Me.GroupBoxBearbeiteDetails.Height + topMargin + topMargin)
            Me.ClientSize = newClientSize
            Me.GroupBoxBearbeiteDetails.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        End If
    End Sub

    ''' <summary>
    ''' A left click inside the fixed first column switches to whole-row selection, for marking
    ''' rows; a click elsewhere selects cell ranges.
    ''' </summary>
    Private Sub C1FlexGridDetail_BeforeMouseDown(sender As Object, e As BeforeMouseDownEventArgs) Handles C1FlexGridDetail.BeforeMouseDown
        With Me.C1FlexGridDetail
            If e.Button = MouseButtons.Left Then
                If e.X > 0 And e.Y > 0 Then
                    Dim myRect As Rectangle
                    myRect = .GetCellRect(0, 0)
                    If e.X < myRect.X + myRect.Width Then
                        .SelectionMode = SelectionModeEnum.ListBox
                    Else
                        .SelectionMode = SelectionModeEnum.CellRange
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub C1FlexGridDetail_KeyDownEdit(sender As Object, e As KeyEditEventArgs) _
    Handles C1FlexGridDetail.KeyDownEdit
        With Me.C1FlexGridDetail
            ' Enter moves one column right, or to column 1 of the next row after the last column.
            ' The last cell of the grid keeps the grid's own behavior.
            If Not ((e.Row = .Rows.Count - 1) And (e.Col = .Cols.Count - 1)) Then
                If e.KeyCode = Keys.Enter Then
                    If e.Col < .Cols.Count - 1 Then
                        .Col = e.Col + 1
                    Else
                        .Col = 1
                        .Row = e.Row + 1
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub TSBZeileReinVor_Click(sender As Object, e As EventArgs) Handles TSBZeileReinVor.Click
        NeueZeileVorAktuellerZeileEinfügenToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    Private Sub TSBZeileReinNach_Click(sender As Object, e As EventArgs) Handles TSBZeileReinNach.Click
        NeueZeileNachAktuellerZeileEinfügenToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    Private Sub TSBZeileReinAmEnde_Click(sender As Object, e As EventArgs) Handles TSBZeileReinAmEnde.Click
        InsertRowsAtTheEnd(50)
    End Sub

    ''' <summary>
    ''' Created on first use. If Show throws, for example because the window was disposed after the
    ''' user closed it, a new instance is created and the handler runs again.
    ''' </summary>
    Private Sub TSBLegende_Click(sender As Object, e As EventArgs) Handles TSBLegende.Click
        If (locFrmLegende Is Nothing) Then
            locFrmLegende = New frmLegende
        End If
        Try
            locFrmLegende.Show()
        Catch ex As Exception
            locFrmLegende = Nothing
            TSBLegende_Click(sender, e)
        End Try

    End Sub

    ''' <summary>
    ''' Fits the form once it is shown and its layout is final.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        frmMain_Resize(sender, e)
    End Sub
    Private Sub C1FlexGridDetail_Click(sender As Object, e As EventArgs) Handles C1FlexGridDetail.Click

    End Sub
    Private Sub GroupBoxKopierQuelle_Enter(sender As Object, e As EventArgs) Handles GroupBoxKopierQuelle.Enter

    End Sub
End Class
