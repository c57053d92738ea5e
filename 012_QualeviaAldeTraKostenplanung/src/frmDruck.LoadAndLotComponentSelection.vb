' Fills and manages a form of output options for the current project's cost estimate, and lets the
' user narrow the output to chosen lots, components and cost groups. On load it sets checkboxes,
' level spinners, currency and two list-layout boxes from values returned by Bechwin_Eintrag, then
' hides the level controls for element-based estimates. The three selection buttons gather
' matching detail objects into a Collection keyed "I" & ID and show them in frmAuswahl. They write
' the chosen IDs to a text box Tag and readable numbers to its Text, where "ALLE" means no
' restriction. Lot and component choices depend on each other through txtLose and txtBTs, and the
' two layout buttons start desgen32.exe for the ID held in the matching Tag.
Partial Public Class frmDruck
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing is filled in unless TransForm returns True. bForm stays Nothing unless a current
    ''' project with a current estimate exists, and the element-based check at the end depends on
    ''' that.
    ''' </summary>
    Private Sub frmDruck_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim bForm As cKoBKBNet = Nothing
        If TransForm(Me, Nothing) Then
            txtUeberschrift.Text = Ueberschrift
            chkMitNullzeilen.Checked = Bechwin_Eintrag(GlobalAppName, "FRMDruckUnterdrueckeNullzeilen", "FALSE")
            chkMitElementeinhalt.Checked = Bechwin_Eintrag(GlobalAppName, "FRMDruckUnterdrueckeElementeinhalt", "FALSE")
            chkOhnePositionen.Checked = Bechwin_Eintrag(GlobalAppName, "FRMDruckOhnePositionen", "FALSE")
            chkMitMassenberechnung.Checked = Bechwin_Eintrag(GlobalAppName, "FRMDruckMitMassenberechnung", "FALSE")
            chkMitLangtext.Checked = Bechwin_Eintrag(GlobalAppName, "FRMDruckMitLangtext", "FALSE")
            ' A stored level of 0 (also the default) is raised to 1, so the upper level spinner
            ' never starts at 0.
            nupBisKoGrpStufe.Value = Bechwin_Eintrag(GlobalAppName, "FRMDruckBisKoGrpStufe", "0")
            If nupBisKoGrpStufe.Value = 0 Then
                nupBisKoGrpStufe.Value = 1
            End If
            nupSumBisKoGrpStufe.Value = Bechwin_Eintrag(GlobalAppName, "FRMDruckSumBisKoGrpStufe", "0")
            chkMitBemerkung.Checked = Bechwin_Eintrag(GlobalAppName, "FRMDruckMitBemerkung", "FALSE")

            If Not KoProjektAktuell Is Nothing Then
                If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    bForm = KoProjektAktuell.KoBKBNetAktuell
                    ' Level settings can also be stored per NachLBoderDIN value, for example key
                    ' "FRMDruckBisKoGrpStufe" & strKennung. They replace the general values only
                    ' when both keys are non-empty. If just one is set, both spinners keep the
                    ' general values.
                    Dim strKennung As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
                    Dim strDis As String = Bechwin_Eintrag(GlobalAppName, "FRMDruckBisKoGrpStufe" & strKennung, "")
                    Dim strDissum As String = Bechwin_Eintrag(GlobalAppName, "FRMDruckSumBisKoGrpStufe" & strKennung, "")
                    If strDis <> "" And strDissum <> "" Then
                        nupBisKoGrpStufe.Value = strDis
                        nupSumBisKoGrpStufe.Value = strDissum
                    End If
                End If
            End If
            ' Currency priority runs from a non-empty Waehrung, to the stored FRMDruckWaehrungStr,
            ' to GLOBAL/StandardWaehrung, and finally to "EUR".
            Dim strW As String = Bechwin_Eintrag(GlobalAppName, "FRMDruckWaehrungStr", "")
            If strW <> "" Then
                txtWaehrung.Text = strW
            Else
                txtWaehrung.Text = Bechwin_Eintrag("GLOBAL", "StandardWaehrung", "EUR")
            End If

            If Waehrung <> "" Then
                txtWaehrung.Text = Waehrung
            End If

            ' ID 0 means no header layout was found. The header box then ends with empty Text and
            ' a Nothing Tag, which btnDruckKopf_Click passes on as no "-l" argument.
            Dim ID As Integer = 0

            Dim Section As String = "Allg-Opts"
            Dim x As String = Bechwin_Eintrag(Section, "Druckkopf", "")

            Dim KList As New cKoListHeader
            KList.ListTyp = "KopfZeilen"
            KList.Laden()
            Dim strName As String = ""

            ' The name match ignores case and surrounding blanks, so a stored " kopf1" finds a
            ' list named "KOPF1". The list's own spelling is shown and its Id goes into the Tag.
            If KList.KoListNamenCol.Count > 0 Then
                If x.Trim <> "" Then
                    For Each K As cKoListNamen In KList.KoListNamenCol
                        If K.ListName.Trim.ToUpper = x.Trim.ToUpper Then
                            strName = K.ListName
                            ID = K.Id
                            Exit For
                        End If
                    Next
                End If
            End If

            ' Repeats the lookup with the same section and key when the first pass found no ID.
            If ID = 0 Then
                Section = "Allg-Opts"
                x = Bechwin_Eintrag(Section, "Druckkopf", "")

                If KList.KoListNamenCol.Count > 0 Then
                    If x.Trim <> "" Then
                        For Each K As cKoListNamen In KList.KoListNamenCol
                            If K.ListName.Trim.ToUpper = x.Trim.ToUpper Then
                                strName = K.ListName
                                ID = K.Id
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            If ID = 0 Then
                txtDruckKopf.Text = ""
                txtDruckKopf.Tag = Nothing
            Else
                txtDruckKopf.Text = strName
                txtDruckKopf.Tag = ID
            End If

            ' Picks the estimate layout whose name matches the stored FRMDruckListNamenStr,
            ' ignoring case and blanks.
            x = Bechwin_Eintrag(GlobalAppName, "FRMDruckListNamenStr", "")

            KList = New cKoListHeader
            KList.ListTyp = "Kostenschaetzung"
            KList.Laden()
            ID = 0
            strName = ""
            If KList.KoListNamenCol.Count > 0 Then
                For Each K As cKoListNamen In KList.KoListNamenCol
                    If K.ListName.Trim.ToUpper = x.Trim.ToUpper Then
                        ID = K.Id
                        strName = K.ListName
                        txtDruckListe.Text = strName
                        Exit For
                    End If
                Next
                ' With no name match, the first list in the collection is used instead. An empty
                ' collection leaves ID at 0 and clears the box.
                If ID = 0 Then
                    For Each K As cKoListNamen In KList.KoListNamenCol
                        ID = K.Id
                        strName = K.ListName
                        Exit For
                    Next
                End If
            End If
            If ID = 0 Then
                txtDruckListe.Text = ""
                txtDruckListe.Tag = Nothing
            Else
                txtDruckListe.Text = strName
                txtDruckListe.Tag = ID
            End If

            ' For estimates by elements, both level spinners and their labels are hidden, cost
            ' group selection is disabled, and "ohne Positionen" is forced off and locked.
            If Not bForm Is Nothing Then
                If bForm.IsSchaetzungNachELEMENTE Then
                    lblBisKostengruppenstufe.Visible = False
                    nupBisKoGrpStufe.Visible = False
                    lblSummenBisKoGrpStufe.Visible = False
                    nupSumBisKoGrpStufe.Visible = False
                    btnKGAuswahl.Enabled = False
                    chkOhnePositionen.Checked = False
                    chkOhnePositionen.Enabled = False
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Groups a net amount and a tax amount as Decimal with a tax rate as Double.
    ''' </summary>
    Private Class clsMWSTWerte
        Public Property GPNetto As Decimal
        Public Property MWSTBetrag As Decimal
        Public Property MWSTSatz As Double
    End Class

    Private Sub btnLOSAuswahl_Click(sender As Object, e As EventArgs) Handles btnLOSAuswahl.Click
        ' Only details with a positive ID and Kennung "LOSNR" are offered. The "I" prefix makes
        ' each key a string, so Collection never reads it as a position index.
        Dim coll As New Collection
        coll.Clear()
        For Each K As cKoBKBNetDetail In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Values
            If K.ID > 0 Then
                If K.Kennung = "LOSNR" Then
                    coll.Add(K, "I" & K.ID, Nothing, Nothing)
                End If
            End If
        Next

        ' With no lots, no dialog opens and both boxes stay unchanged.
        If coll.Count > 0 Then
            Dim dlg As New frmAuswahl
            dlg.typeOfObjects = GetType(cKoBKBNetDetail)    ' gewünschte Klasse !!!!
            dlg.CollOfSingleDBObjects = coll ' Collection mit Klassen Objekten
            dlg.bWithMultilineSelect = True

            dlg.Text = Trt("Lose auswählen")
            dlg.ShowDialog()
            ' The Tag takes RetIDs even when RetID is 0, and the Text then shows ALLE. For a
            ' selection the IDs are split on commas and each is looked up as "I" & ID to show its
            ' Nr.
            txtLose.Tag = dlg.RetIDs
            If dlg.RetID > 0 Then
                txtLose.Text = ""
                Dim strArr As String() = txtLose.Tag.ToString.Split(","c)
                For Each L As String In strArr
                    txtLose.Text &= CType(coll("I" & L), cKoBKBNetDetail).Nr & ", "
                Next
            Else
                txtLose.Text = Trt("ALLE")
            End If
            ' Trims and drops the trailing separator: "1, 2, " becomes "1, 2," and then "1, 2".
            txtLose.Text = txtLose.Text.Trim
            If txtLose.Text.EndsWith(",") Then
                txtLose.Text = txtLose.Text.Substring(0, txtLose.Text.Length - 1)
            End If
            ' Components were filtered by the previous lot choice, so a new lot choice resets them
            ' to ALLE with an empty Tag.
            txtBTs.Text = Trt("ALLE")
            txtBTs.Tag = ""
        End If
    End Sub

    Private Sub btnBTAuswahl_Click(sender As Object, e As EventArgs) Handles btnBTAuswahl.Click
        Dim coll As New Collection
        coll.Clear()
        For Each K As cKoBKBNetDetail In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Values
            If K.ID > 0 Then
                If K.Kennung = "BAUNR" Then
                    Dim bOK As Boolean = False
                    ' With ALLE lots every "BAUNR" detail is offered. Otherwise a component is
                    ' kept only when its path contains a shown lot number.
                    If txtLose.Text = Trt("ALLE") Then
                        bOK = True
                    Else
                        ' The ";" appended to the path lets the last path segment match too, and
                        ' it keeps lot "1" from matching "LOSNR__12". For txtLose "1, 12" the
                        ' tests are "LOSNR__1;" and "LOSNR__12;".
                        Dim strPfad As String = K.Pfad & ";"
                        Dim strArr As String() = txtLose.Text.Split(","c)
                        For Each L As String In strArr
                            If strPfad.Contains("LOSNR__" & L.Trim & ";") Then
                                bOK = True
                                Exit For
                            End If
                        Next
                    End If
                    If bOK Then
                        coll.Add(K, "I" & K.ID, Nothing, Nothing)
                    End If
                End If
            End If
        Next

        If coll.Count > 0 Then
            Dim dlg As New frmAuswahl
            dlg.typeOfObjects = GetType(cKoBKBNetDetail)
            dlg.CollOfSingleDBObjects = coll
            dlg.bWithMultilineSelect = True

            dlg.Text = Trt("Bauteile auswählen")
            dlg.ShowDialog()
            txtBTs.Tag = dlg.RetIDs
            If dlg.RetID > 0 Then
                txtBTs.Text = ""
                Dim strArr As String() = txtBTs.Tag.ToString.Split(","c)
                Dim colLose As New Collection
                For Each L As String In strArr
                    Dim bt As cKoBKBNetDetail = CType(coll("I" & L), cKoBKBNetDetail)

                    ' With ALLE lots, the parent lot of each chosen component is collected once
                    ' per ID. The lot box is later rebuilt from these parents.
                    If txtLose.Text = Trt("ALLE") Then
                        Dim los As cKoBKBNetDetail = bt.KoBKBNetParent.GetParent(bt)
                        If los.Kennung = "LOSNR" Then
                            If colLose.Contains("I" & los.ID) = False Then
                                colLose.Add(los, "I" & los.ID, Nothing, Nothing)
                            End If
                        End If
                    End If

                    ' Takes the lot number from the path for the component label. For example,
                    ' path "P;LOSNR__3;BAUNR__2" plus ";" gives "3;BAUNR__2;" after the 7
                    ' characters of "LOSNR__", then "3", shown as "3.Nr". Paths without a lot give
                    ' ".Nr".
                    Dim LosName As String = ""
                    LosName = bt.Pfad & ";"
                    If LosName.Contains("LOSNR__") Then
                        Dim pos As Integer = LosName.IndexOf("LOSNR__")
                        LosName = LosName.Substring(pos + 7)
                        pos = LosName.IndexOf(";"c)
                        LosName = LosName.Substring(0, pos)
                    Else
                        LosName = ""
                    End If
                    txtBTs.Text &= LosName & "." & CType(coll("I" & L), cKoBKBNetDetail).Nr & ", "
                Next
                ' Rebuilds txtLose Text as numbers and its Tag as IDs. A Tag of "3,5," becomes
                ' "3,5", matching the comma-separated form RetIDs uses.
                If colLose.Count > 0 Then
                    txtLose.Text = ""
                    txtLose.Tag = ""
                    For Each los As cKoBKBNetDetail In colLose
                        txtLose.Text &= los.Nr & ", "
                        txtLose.Tag = txtLose.Tag.ToString & los.ID.ToString & ","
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
            txtBTs.Text = txtBTs.Text.Trim
            If txtBTs.Text.EndsWith(",") Then
                txtBTs.Text = txtBTs.Text.Substring(0, txtBTs.Text.Length - 1)
            End If
        End If
    End Sub


    ''' <summary>
    ''' A layout ID in the Tag is passed as "-l &lt;ID&gt;". An empty or Nothing Tag starts the
    ''' program without arguments. The started process is not waited for, and Using only releases
    ''' the Process object, even when Start returns Nothing.
    ''' </summary>
    Private Sub btnDruckKopf_Click(sender As Object, e As EventArgs) Handles btnDruckKopf.Click
        Dim str As String = ""
        If Not txtDruckKopf.Tag Is Nothing Then
            If txtDruckKopf.Tag.ToString <> "" Then
                str = "-l " & txtDruckKopf.Tag.ToString
            End If
        End If
        Dim processInfo = New ProcessStartInfo(WinPfad("PROGRAMM", False) & "desgen32.exe", str)
        processInfo.UseShellExecute = True
        Using desgen As Process = Process.Start(processInfo)
        End Using
    End Sub

    ''' <summary>
    ''' Same launch as the header button, but it uses the estimate layout ID from txtDruckListe.
    ''' </summary>
    Private Sub btnDruckListe_Click(sender As Object, e As EventArgs) Handles btnDruckListe.Click
        Dim str As String = ""
        If Not txtDruckListe.Tag Is Nothing Then
            If txtDruckListe.Tag.ToString <> "" Then
                str = "-l " & txtDruckListe.Tag.ToString
            End If
        End If
        Dim processInfo = New ProcessStartInfo(WinPfad("PROGRAMM", False) & "desgen32.exe", str)
        processInfo.UseShellExecute = True
        Using desgen As Process = Process.Start(processInfo)
        End Using
    End Sub


    Private Sub btnKGAuswahl_Click(sender As Object, e As EventArgs) Handles btnKGAuswahl.Click

        Dim coll As New Collection
        ' The cost group header is loaded only once, by the current NachLBoderDIN name, and then
        ' cached in privateKoKostenGrpHead. If loading yields no positive ID, the handler exits
        ' silently and later clicks try again.
        Dim KoGrpHead As cKoKostenGrpHead = privateKoKostenGrpHead
        If KoGrpHead Is Nothing Then
            KoGrpHead = New cKoKostenGrpHead
            KoGrpHead.Name = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
            KoGrpHead.Laden()
            If KoGrpHead.ID <= 0 Then
                Exit Sub
            Else
                privateKoKostenGrpHead = KoGrpHead
            End If
        End If
        coll.Clear()
        ' A cost group is offered only when some detail with a positive ID has Nr equal to its
        ' DINNummer. This makes one full pass over the details for each cost group.
        For Each K As cKoKostenGrpDetail In KoGrpHead.KoKostenGrpDetailCol

            Dim bNZ As Boolean = False

            For Each B As cKoBKBNetDetail In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Values
                If B.ID > 0 Then
                    ' And binds tighter than Or, so every "DINNR" detail counts, while "FRENR"
                    ' details count only when FRENRTyp is not "POSITION".
                    If B.Kennung = "DINNR" Or B.Kennung = "FRENR" And B.FRENRTyp <> "POSITION" Then
                        If K.DINNummer = B.Nr Then
                            bNZ = True
                            Exit For
                        End If
                    End If
                End If
            Next

            If bNZ Then
                coll.Add(K, "I" & K.ID, Nothing, Nothing)
            End If
        Next

        If coll.Count > 0 Then
            Dim dlg As New frmAuswahl
            dlg.typeOfObjects = GetType(cKoKostenGrpDetail)
            dlg.CollOfSingleDBObjects = coll
            dlg.bWithMultilineSelect = True
            dlg.Text = Trt("KGs/LBs auswählen")
            dlg.ShowDialog()
            ' The shown text lists DINNummer values instead of IDs and uses the same trimming.
            ' ALLE is shown when nothing was returned.
            txtKGsLBs.Tag = dlg.RetIDs
            If dlg.RetID > 0 Then
                txtKGsLBs.Text = ""
                Dim strArr As String() = txtKGsLBs.Tag.ToString.Split(","c)
                For Each L As String In strArr
                    txtKGsLBs.Text &= CType(coll("I" & L), cKoKostenGrpDetail).DINNummer & ", "
                Next
            Else
                txtKGsLBs.Text = Trt("ALLE")
            End If
            txtKGsLBs.Text = txtKGsLBs.Text.Trim
            If txtKGsLBs.Text.EndsWith(",") Then
                txtKGsLBs.Text = txtKGsLBs.Text.Substring(0, txtKGsLBs.Text.Length - 1)
            End If
        End If


    End Sub


End Class
