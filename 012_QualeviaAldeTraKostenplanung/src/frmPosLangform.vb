''' <summary>
''' Edits a single cost-estimate position (cKoBKBNetDetail) in a form: NewFill copies the position
''' into the text boxes and the long-text editor Axbp_HE1, and ControlsToKlasse writes the edited
''' values back. The private _Mode field is "NEW" when no position is passed and "UPDATE" otherwise,
''' and it decides which toolbar buttons are shown and how saving ends. The locComeFromNewFill flag
''' stops the change handlers from setting mvarSomethingChanged while NewFill loads values, so only
''' user edits count as changes. A position whose TextQuelle is "STLB-BAU" or "STLB" is protected:
''' editing its short or long text prompts to cut that link, and extended editing is handed to the
''' caller through events. Saving in NEW mode closes the form, and WhatBtnPressed tells the caller
''' which button was used; saving in UPDATE mode raises SaveButtonClickedModeUpdate, and a close
''' flag in that event tells the caller whether to close the form.
''' </summary>
Public Class frmPosLangform
    ''' <summary>
    ''' The position being edited; Nothing until NewFill receives one, or until TSBOk_Click creates
    ''' a new instance in NEW mode.
    ''' </summary>
    Private mvarBKBNetDetail As cKoBKBNetDetail = Nothing
    ''' <summary>
    ''' Set by TSBOk_Click to the same object that ControlsToKlasse has just filled, so the caller
    ''' reads the saved values here.
    ''' </summary>
    Public BKBNetDetailOut As cKoBKBNetDetail
    ''' <summary>
    ''' Result code: 1 TSBOkNew, 2 TSBOkCloseNew, 4 TSBOkUpd, 5 TSBOkCloseUpd, and 3 for closing
    ''' without saving or when validation stops the save.
    ''' </summary>
    Private mvarWhatBtnPressed As Integer = 3
    Private mvarSomethingChanged As Boolean = False

    ''' <summary>
    ''' True only while NewFill runs, so the TextChanged, Change and Saved handlers ignore the
    ''' values that NewFill itself loads.
    ''' </summary>
    Private locComeFromNewFill As Boolean = False

    Private Const FensterUntererRand As Integer = 45
    Private Const FensterSeitenRand As Integer = 20
    Private Const GroupBoxTexteUntererRand As Integer = 13
    Private Const GroupBoxTexteSeitenRand As Integer = 13

    Sub New(parBKBNetDetail As cKoBKBNetDetail)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        NewFill(parBKBNetDetail)

    End Sub

    Public Event RABIBeforeNewFill(sender As Object, parOldKoBKBNetDetail As cKoBKBNetDetail, parNewKoBKBNetDetail As cKoBKBNetDetail)
    ''' <summary>
    ''' Can be called again on an open form to switch it to another position. The flag is set first
    ''' so that filling the controls is not counted as a user edit, and it is cleared again at the
    ''' end of the method.
    ''' </summary>
    Public Sub NewFill(parBKBNetDetail As cKoBKBNetDetail)

        locComeFromNewFill = True

        ' Raised before the field is replaced, so handlers receive the previous position (Nothing
        ' on the first fill) together with the new one.
        RaiseEvent RABIBeforeNewFill(Me, mvarBKBNetDetail, parBKBNetDetail)

        mvarBKBNetDetail = parBKBNetDetail

        'Mode muss vor Text auswerten erfolgen
        _Mode = "NEW"

        ' The group title and both STLB buttons are reset first, so a refill from an STLB position
        ' to a plain one leaves no STLB state behind.
        GroupBoxTexte.Text = Trt("Texte")

        btnSTLBBau.Visible = False
        btnSTLB.Visible = False
        _freieKGName = ""
        ' The free cost-group name comes first from the current global project; the position's own
        ' parent project, checked below, replaces it when it has a name.
        If Not modGlobal.KoProjektAktuell Is Nothing Then
            If Not modGlobal.KoProjektAktuell.KGFrei_Name1 Is Nothing Then
                _freieKGName = modGlobal.KoProjektAktuell.KGFrei_Name1
            End If
        End If
        If Not mvarBKBNetDetail Is Nothing Then
            'gibt es eine KostenGruppenFrei?
            'from Parent of BKBNetDetail PROJEKT read Name of KGFREI
            If Not mvarBKBNetDetail.KoBKBNetParent Is Nothing Then
                If Not mvarBKBNetDetail.KoBKBNetParent.KoProjektParent Is Nothing Then
                    If Not mvarBKBNetDetail.KoBKBNetParent.KoProjektParent.KGFrei_Name1 Is Nothing Then
                        _freieKGName = mvarBKBNetDetail.KoBKBNetParent.KoProjektParent.KGFrei_Name1
                    End If
                End If
            End If

            ' Any non-null position switches the form to UPDATE; _Mode stays "NEW" only when
            ' Nothing was passed.
            _Mode = "UPDATE"

            Dim colTextQuellen As Collection = mvarBKBNetDetail.GetCollectionOfTextQuellen

            txtLBQuelle.Text = ""
            If mvarBKBNetDetail.TextQuelle IsNot Nothing Then
                If mvarBKBNetDetail.TextQuelle = "STLB-BAU" Then
                    GroupBoxTexte.Text = Trt("Texte") & " STLB-Bau"

                    btnSTLBBau.Visible = True
                    ' Types are matched by name, and only the first cTextQuelleSTLBBau in the
                    ' collection is shown, as catalog name plus month/year.
                    For Each locTQ In colTextQuellen
                        If locTQ.GetType().Name = GetType(cTextQuelleSTLBBau).Name Then
                            Dim locTQSTLBBau As cTextQuelleSTLBBau = locTQ
                            txtLBQuelle.Text = locTQSTLBBau.STLBKatalogName & " " & locTQSTLBBau.STLBMonth & "/" & locTQSTLBBau.STLBYear
                            Exit For
                        End If
                    Next
                End If

                If mvarBKBNetDetail.TextQuelle = "STLB" Then
                    GroupBoxTexte.Text = Trt("Texte") & " STLB"

                    ' The STLB button takes over the STLB-Bau button's place, so the visible
                    ' button always appears in the same spot.
                    btnSTLB.Location = btnSTLBBau.Location

                    btnSTLB.Visible = True
                    For Each locTQ In colTextQuellen
                        If locTQ.GetType().Name = GetType(cTextQuelleSTL).Name Then
                            Dim locTQStlb As cTextQuelleSTL = locTQ
                            txtLBQuelle.Text = locTQStlb.TextQuelle & " / " & locTQStlb.StlbNr
                            Exit For
                        End If
                    Next
                End If
            End If

            txtPosNr.Text = mvarBKBNetDetail.Nr
            txtKurztext.Text = mvarBKBNetDetail.Bezeichnung

            ' The editor is reset, given a fixed width and a collapsed selection at position 0
            ' before the stored long-text bytes are loaded; without a Langtext the editor stays
            ' empty.
            Axbp_HE1.InitNewDoc()
            Axbp_HE1.nHeBreite = 10000
            Axbp_HE1.SelText = ""
            Axbp_HE1.SelLength = 1
            Axbp_HE1.SelStart = 0
            If Not parBKBNetDetail.Langtext Is Nothing Then
                Axbp_HE1.MemToDoc((mvarBKBNetDetail.Langtext))
            End If
            txtDimension.Text = mvarBKBNetDetail.Dimension
            txtMenge.Text = mvarBKBNetDetail.Menge.ToString
            txtPreis.Text = mvarBKBNetDetail.EP.ToString
            txtLBNr.Text = mvarBKBNetDetail.LBNr
            txtDIN81.Text = mvarBKBNetDetail.DIN81Nr
            txtDIN93.Text = mvarBKBNetDetail.DIN93Nr
            txtDIN06.Text = mvarBKBNetDetail.DIN06Nr
            txtDIN18.Text = mvarBKBNetDetail.DIN18Nr
            txtAKSNr.Text = mvarBKBNetDetail.AKSNr
            txtDINFreiNr.Text = mvarBKBNetDetail.DINFreiNr

            'Schlüss automatisch einfügen
            'TextQuelleLB/colLBZuweisungen anschauen ob vorhanden und ggf. automatisch einfügen:
            txtStammtextSchluessel.Text = ""
            txtStammtextSelektionsNummer.Text = ""
            ' Runs after the STLB checks, so if an LB text source is present, its database name
            ' overwrites any STLB text already written to txtLBQuelle.
            For Each locTQ In colTextQuellen
                If locTQ.GetType().Name = GetType(cTextQuelleLB).Name Then
                    Dim locTQLb As cTextQuelleLB = locTQ
                    txtStammtextSchluessel.Text = locTQLb.StammtextKey
                    txtStammtextSelektionsNummer.Text = locTQLb.StammtextSelection.ToString
                    txtLBQuelle.Text = locTQLb.LBDBNameOhneExt
                    Exit For
                End If
            Next
        End If
        ' The free cost-group field and its button are enabled only when a head with this name
        ' loads with ID > 0; an empty name or an unknown head disables all three controls.
        If _freieKGName.Length > 0 Then
            Dim objKoKostgrpHead As New cBaseKostenGrpHead
            objKoKostgrpHead.Name = _freieKGName
            objKoKostgrpHead.Laden()
            If objKoKostgrpHead.ID > 0 Then
                lblDINFreiNr.Enabled = True
                txtDINFreiNr.Enabled = True
                btnDINFreiNr.Enabled = True
            Else
                lblDINFreiNr.Enabled = False
                txtDINFreiNr.Enabled = False
                btnDINFreiNr.Enabled = False
            End If
        Else
            lblDINFreiNr.Enabled = False
            txtDINFreiNr.Enabled = False
            btnDINFreiNr.Enabled = False
        End If
        ' In NEW mode the update and navigation controls are hidden, and the editor is cleared
        ' again.
        If _Mode = "NEW" Then
            Me.Text = Trt("Langform") & " " & Trt("Position neu")
            TSBOkUpd.Visible = False
            TSBOkCloseUpd.Visible = False
            TSBOkCloseNew.Visible = True
            TSBOkNew.Visible = True
            TSBClose.Visible = True
            LBAktDetailAnzeige.Text = ""
            LBAktDetailAnzeige.Visible = False
            TSLGeheZuPosition.Visible = False
            TSBMovePrev.Visible = False
            TSBMoveNext.Visible = False
            LBGeheZuPosition.Visible = False
            LBMovePrev.Visible = False
            LBMoveNext.Visible = False
            Axbp_HE1.InitNewDoc()
        Else
            ' In UPDATE mode the title shows the position number and short text, and the status
            ' bar lists the project, lot and building part read from Pfad.
            Me.Text = Trt("Langform") & " " & Trt("Position bearbeiten") & " " & mvarBKBNetDetail.Nr & " " & mvarBKBNetDetail.Bezeichnung

            Dim locPfad As String = mvarBKBNetDetail.Pfad
            ' Adding a trailing ";" makes sure that each IndexOf(";", start) below finds an end
            ' marker even for the last segment.
            If Not locPfad.EndsWith(";") Then locPfad = locPfad & ";"
            Dim locProjekt As String = ""

            If locPfad.Contains("PRONR__") Then
                Dim locPosPROJNR As Integer = locPfad.IndexOf("PRONR__") + "PRONR__".Length
                ' This is a length, not an end index. Example: "PRONR__123;LOSNR__A" becomes
                ' "PRONR__123;LOSNR__A;", the start is 0+7=7, the next ";" is at 10, so the length
                ' is 3 and the project is "123".
                Dim locPosEndeProjNr As Integer = locPfad.IndexOf(";", locPosPROJNR) - locPosPROJNR
                Dim locProjNr As String = locPfad.Substring(locPosPROJNR, locPosEndeProjNr)
                locProjekt = locProjekt & Trt("Projekt: ") & locProjNr & "; "
            End If

            ' Uses the same start-plus-length method for the lot; each of the three segments is
            ' optional and is added only when its key is in the path.
            If locPfad.Contains("LOSNR__") Then
                Dim locPosLOSNRName As Integer = locPfad.IndexOf("LOSNR__") + "LOSNR__".Length
                Dim locPosEndeLOSName As Integer = locPfad.IndexOf(";", locPosLOSNRName) - locPosLOSNRName
                Dim locLOSNRName As String = locPfad.Substring(locPosLOSNRName, locPosEndeLOSName)
                locProjekt = locProjekt & Trt("Los: ") & locLOSNRName & "; "
            End If

            If locPfad.Contains("BAUNR__") Then
                Dim locPosBAUNRName As Integer = locPfad.IndexOf("BAUNR__") + "BAUNR__".Length
                Dim locPosEndeBAUName As Integer = locPfad.IndexOf(";", locPosBAUNRName) - locPosBAUNRName
                Dim locBAUNRName As String = locPfad.Substring(locPosBAUNRName, locPosEndeBAUName)
                locProjekt = locProjekt & Trt("Bauteil: ") & locBAUNRName & "; "
            End If
            LBAktDetailAnzeige.Text = locProjekt
            LBAktDetailAnzeige.Visible = True

            ' In UPDATE mode only the update buttons are shown, and the status-bar navigation
            ' labels replace the toolbar move buttons, which stay hidden.
            TSBOkUpd.Visible = True
            TSBOkCloseUpd.Visible = True
            TSBOkCloseNew.Visible = False
            TSBOkNew.Visible = False
            TSBClose.Visible = True
            TSLGeheZuPosition.Visible = False
            TSBMovePrev.Visible = False
            TSBMoveNext.Visible = False
            LBGeheZuPosition.Visible = True
            LBMovePrev.Visible = True
            LBMoveNext.Visible = True
        End If

        locComeFromNewFill = False

    End Sub
    ''' <summary>
    ''' Copies the control values into the given position; it does not save it. The caller must make
    ''' sure txtMenge and txtPreis hold numbers, because Double.Parse and Decimal.Parse throw on
    ''' other text; TSBOk_Click sets both to "0" first.
    ''' </summary>
    Public Sub ControlsToKlasse(parKoBKBNetDetail As cKoBKBNetDetail)
        parKoBKBNetDetail.Nr = txtPosNr.Text
        parKoBKBNetDetail.Bezeichnung = txtKurztext.Text

        ' For STLB and STLB-Bau positions the long text is left unchanged, so an STLB position
        ' never gets the editor's copy of its text back.
        If parKoBKBNetDetail.TextQuelle <> "STLB-BAU" AndAlso parKoBKBNetDetail.TextQuelle <> "STLB" Then
            'hier darf der Langtext bei Pos aus STLB oder STLB-Bau nicht geschrieben werden, da dieser ja in der STLB/STLBBau bleibt
            Dim tmpLangtext As Array = Nothing
            Axbp_HE1.DocToMem(tmpLangtext)
            parKoBKBNetDetail.Langtext = tmpLangtext
        End If

        parKoBKBNetDetail.Dimension = txtDimension.Text
        ' NumberStyles.Any with the current culture accepts signs, thousands separators and
        ' currency symbols.
        parKoBKBNetDetail.Menge = Double.Parse(txtMenge.Text, Globalization.NumberStyles.Any)
        parKoBKBNetDetail.EP = Decimal.Parse(txtPreis.Text, Globalization.NumberStyles.Any)
        parKoBKBNetDetail.LBNr = txtLBNr.Text
        parKoBKBNetDetail.DIN81Nr = txtDIN81.Text
        parKoBKBNetDetail.DIN93Nr = txtDIN93.Text
        parKoBKBNetDetail.DIN06Nr = txtDIN06.Text
        parKoBKBNetDetail.DIN18Nr = txtDIN18.Text
        parKoBKBNetDetail.AKSNr = txtAKSNr.Text
        parKoBKBNetDetail.DINFreiNr = txtDINFreiNr.Text
    End Sub
    Public ReadOnly Property WhatBtnPressed As Integer
        Get
            WhatBtnPressed = mvarWhatBtnPressed
        End Get
    End Property
    ''' <summary>
    ''' Set by the change handlers, cleared by a NEW-mode save, and read by FormClosing to decide
    ''' whether to ask before discarding.
    ''' </summary>
    Public Property SomethingChanged As Boolean
        Get
            SomethingChanged = mvarSomethingChanged
        End Get
        Set(ByVal value As Boolean)
            mvarSomethingChanged = value
        End Set
    End Property
    Private _Mode As String = "NEW"
    Public ReadOnly Property Mode As String
        Get
            Mode = _Mode
        End Get
    End Property

    Private Sub btnDimension_Click(sender As Object, e As EventArgs) Handles btnDimension.Click
        ' Each picker writes its result only when a choice is returned, so cancelling a dialog
        ' leaves the field as it was.
        Dim dimAuswahl As cKoDimensionen = modKoFunc.dimensionAuswahlGlobal()
        If Not dimAuswahl Is Nothing Then
            txtDimension.Text = dimAuswahl.Dimension
        End If
    End Sub

    Private Sub btnLBNr_Click(sender As Object, e As EventArgs) Handles btnLBNr.Click
        ' The first argument picks the cost-group catalog ("LB", "DIN81", "DIN93", "DIN06",
        ' "DIN18", "AKS"); the handlers below differ only in this key, the dialog title and the
        ' target text box.
        Dim leistungsbereich As cKoKostenGrpDetail = modKoFunc.kostengruppenAuswahlWahl("LB", Trt("Leistungsbereich Auswahl"), 0)
        If Not leistungsbereich Is Nothing Then
            txtLBNr.Text = leistungsbereich.DINNummer
        End If
    End Sub
    Private Sub btnDIN81_Click(sender As Object, e As EventArgs) Handles btnDIN81.Click
        Dim din81bereich As cKoKostenGrpDetail = modKoFunc.kostengruppenAuswahlWahl("DIN81", Trt("DIN 276:1981 Auswahl"), 0)
        If Not din81bereich Is Nothing Then
            txtDIN81.Text = din81bereich.DINNummer
        End If
    End Sub
    Private Sub btnDIN93_Click(sender As Object, e As EventArgs) Handles btnDIN93.Click
        Dim din93bereich As cKoKostenGrpDetail = modKoFunc.kostengruppenAuswahlWahl("DIN93", Trt("DIN 276:1993 Auswahl"), 0)
        If Not din93bereich Is Nothing Then
            txtDIN93.Text = din93bereich.DINNummer
        End If
    End Sub
    Private Sub btnDIN06_Click(sender As Object, e As EventArgs) Handles btnDIN06.Click
        Dim din06bereich As cKoKostenGrpDetail = modKoFunc.kostengruppenAuswahlWahl("DIN06", Trt("DIN 276:2008 Auswahl"), 0)
        If Not din06bereich Is Nothing Then
            txtDIN06.Text = din06bereich.DINNummer
        End If
    End Sub
    Private Sub btnDIN18_Click(sender As Object, e As EventArgs) Handles btnDIN18.Click
        Dim din18bereich As cKoKostenGrpDetail = modKoFunc.kostengruppenAuswahlWahl("DIN18", Trt("DIN 276:2018 Auswahl"), 0)
        If Not din18bereich Is Nothing Then
            txtDIN18.Text = din18bereich.DINNummer
        End If
    End Sub
    Private Sub btnAKSNr_Click(sender As Object, e As EventArgs) Handles btnAKSNr.Click
        Dim aksBereich As cKoKostenGrpDetail = modKoFunc.kostengruppenAuswahlWahl("AKS", Trt("AKS Auswahl"), 0)
        If Not aksBereich Is Nothing Then
            txtAKSNr.Text = aksBereich.DINNummer
        End If
    End Sub

    ''' <summary>
    ''' Used only in UPDATE mode; parCloseForm is True for TSBOkCloseUpd, so the subscriber decides
    ''' whether to close the form after saving.
    ''' </summary>
    Public Event SaveButtonClickedModeUpdate(sender As Object, parBKBNetDetailPositionToUpd As cKoBKBNetDetail, parCloseForm As Boolean)

    ''' <summary>
    ''' Shared by all four OK buttons. An empty short text aborts with focus on that field and
    ''' leaves the result code at 3.
    ''' </summary>
    Private Sub TSBOk_Click(sender As Object, e As EventArgs) Handles TSBOkNew.Click, TSBOkCloseNew.Click, TSBOkUpd.Click, TSBOkCloseUpd.Click
        mvarWhatBtnPressed = 3
        If txtKurztext.Text = "" Then
            txtKurztext.Focus()
            Exit Sub
        End If
        ' Empty or non-numeric quantity and price become "0", so the parse in ControlsToKlasse
        ' succeeds.
        If txtMenge.Text.Trim = "" Or Not IsNumeric(txtMenge.Text) Then txtMenge.Text = "0"
        If txtPreis.Text.Trim = "" Or Not IsNumeric(txtPreis.Text) Then txtPreis.Text = "0"
        ' The button is told apart by its control name in upper case; LB-navigation and
        ' FormClosing pass the ToolStripButton itself as sender, so these names always match.
        Select Case CType(sender, ToolStripButton).Name.ToUpper
            Case "TSBOkCloseNew".ToUpper
                mvarWhatBtnPressed = 2
            Case "TSBOkNew".ToUpper
                mvarWhatBtnPressed = 1
            Case "TSBOkUpd".ToUpper
                mvarWhatBtnPressed = 4
            Case "TSBOkCloseUpd".ToUpper
                mvarWhatBtnPressed = 5
        End Select
        ' In NEW mode there is no position yet, so a new one is created here and filled.
        If mvarBKBNetDetail Is Nothing Then
            mvarBKBNetDetail = New cKoBKBNetDetail
        End If
        ControlsToKlasse(mvarBKBNetDetail)
        BKBNetDetailOut = mvarBKBNetDetail
        ' Codes 1 and 2 are the NEW-mode buttons: the editor is cleared and the change flag is
        ' reset before Close, so FormClosing does not ask about discarding.
        If mvarWhatBtnPressed >= 1 And mvarWhatBtnPressed <= 3 Then

            'Muss in Parent erfolgen, da sonst der Text noch am BKBNetDetail hängt
            Axbp_HE1.InitNewDoc()

            mvarSomethingChanged = False

            Me.Close()

            ' Loads a two-byte empty buffer back into the editor after the close request.
            Axbp_HE1.MemToDoc(New Byte() {0, 0})

        Else
            ' Codes 4 and 5 leave the form open here and pass the filled position to the
            ' subscriber.
            Dim tmpCloseForm As Boolean = False
            If mvarWhatBtnPressed = 5 Then tmpCloseForm = True
            RaiseEvent SaveButtonClickedModeUpdate(Me, BKBNetDetailOut, tmpCloseForm)
        End If
    End Sub
    ''' <summary>
    ''' Cuts the link to STLB/STLB-Bau: TextQuelle is emptied and the position is saved at once
    ''' through Speichern, apart from the OK buttons, then the STLB parts of the UI are reset.
    ''' </summary>
    Private Sub trenneDetailVonSTLBBauBzwSTLB()
        mvarBKBNetDetail.TextQuelle = ""
        mvarBKBNetDetail.Speichern()
        GroupBoxTexte.Text = Trt("Texte")
        btnSTLBBau.Visible = False
        btnSTLB.Visible = False

        txtLBQuelle.Text = ""
    End Sub
    ''' <summary>
    ''' For an STLB-linked position any key in the short-text box prompts first. On Yes the link is
    ''' cut and the key goes through; on No the key is dropped and the stored short text is put
    ''' back.
    ''' </summary>
    Private Sub txtKurztext_KeyDown(sender As System.Object, e As KeyEventArgs) Handles txtKurztext.KeyDown
        If Not mvarBKBNetDetail Is Nothing Then
            If mvarBKBNetDetail.TextQuelle = "STLB-BAU" OrElse mvarBKBNetDetail.TextQuelle = "STLB" Then
                Dim ok As Boolean = False
                Dim locStlb As String = "STLB-Bau"
                If mvarBKBNetDetail.TextQuelle = "STLB" Then locStlb = "STLB"
                Dim PromptRes As MsgBoxResult = MsgBox(Trt("Dies ist eine mit " & locStlb & " erstellte Position.") & vbCrLf &
                         Trt("Verbindung zu " & locStlb & " löschen?"),
                         MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt(locStlb & " Texte direkt ändern"))

                If PromptRes = MsgBoxResult.Yes Then ok = True
                If ok Then
                    trenneDetailVonSTLBBauBzwSTLB()
                Else
                    e.SuppressKeyPress = True
                    ' The TextChanged handler is detached while the text is restored, so restoring
                    ' the text does not set the change flag.
                    RemoveHandler txtKurztext.TextChanged, AddressOf txtTextBoxes_TextChanged
                    txtKurztext.Text = mvarBKBNetDetail.Bezeichnung
                    AddHandler txtKurztext.TextChanged, AddressOf txtTextBoxes_TextChanged
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' One handler for all data text boxes; it marks the form dirty only for changes made after
    ''' NewFill.
    ''' </summary>
    Private Sub txtTextBoxes_TextChanged(sender As Object, e As EventArgs) Handles txtKurztext.TextChanged, txtPosNr.TextChanged, txtDimension.TextChanged,
                                                                               txtMenge.TextChanged, txtPreis.TextChanged, txtLBNr.TextChanged,
                                                                               txtDIN81.TextChanged, txtDIN93.TextChanged, txtDIN06.TextChanged, txtDIN18.TextChanged,
                                                                               txtAKSNr.TextChanged, txtDINFreiNr.TextChanged

        If Not locComeFromNewFill Then
            mvarSomethingChanged = True
        End If
    End Sub
    ''' <summary>
    ''' The change flag is set before the STLB prompt, so it stays True even when the user declines
    ''' and the text is restored.
    ''' </summary>
    Private Sub Axbp_HE1_Change(sender As Object, e As EventArgs) Handles Axbp_HE1.Change
        If Not locComeFromNewFill Then
            mvarSomethingChanged = True
            If Not mvarBKBNetDetail Is Nothing Then
                If mvarBKBNetDetail.TextQuelle = "STLB-BAU" OrElse mvarBKBNetDetail.TextQuelle = "STLB" Then
                    Dim ok As Boolean = False
                    Dim locStlb As String = "STLB-Bau"
                    If mvarBKBNetDetail.TextQuelle = "STLB" Then locStlb = "STLB"
                    Dim PromptRes As MsgBoxResult = MsgBox(Trt("Dies ist eine mit " & locStlb & " erstellte Position.") & vbCrLf &
                             Trt("Verbindung zu " & locStlb & " löschen?"),
                             MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt(locStlb & " Texte direkt ändern"))

                    If PromptRes = MsgBoxResult.Yes Then ok = True
                    If ok Then
                        trenneDetailVonSTLBBauBzwSTLB()
                    Else
                        ' The handler is detached while the stored long text is loaded again, so
                        ' the reload does not fire Change and prompt again.
                        RemoveHandler Axbp_HE1.Change, AddressOf Axbp_HE1_Change
                        Axbp_HE1.MemToDoc((mvarBKBNetDetail.Langtext))
                        AddHandler Axbp_HE1.Change, AddressOf Axbp_HE1_Change
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closing without saving keeps result code 3; FormClosing can still ask about unsaved changes.
    ''' </summary>
    Private Sub TSBCloseApp_Click(sender As Object, e As EventArgs) Handles TSBClose.Click
        mvarWhatBtnPressed = 3
        Me.Close()
    End Sub

    Public Event RABIFormClosed(sender As Object)
    Private Sub frmPosLangform_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent RABIFormClosed(Me)
    End Sub
    ''' <summary>
    ''' Yes discards and closes. Cancel keeps the form open. No runs the matching save-and-close
    ''' button through TSBOk_Click and cancels this close request; in NEW mode that save clears the
    ''' flag and calls Close itself, and if the short text is empty the save stops and the form
    ''' stays open.
    ''' </summary>
    Private Sub frmPosLangform_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If mvarSomethingChanged Then
            Select Case MsgBox(Trt("Sollen die Änderungen tatsächlich verworfen werden?"),
                               MsgBoxStyle.YesNoCancel + MsgBoxStyle.SystemModal,
                               Trt("Änderungen Verwerfen"))
                Case MsgBoxResult.Yes
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
                Case MsgBoxResult.No
                    If _Mode = "NEW" Then
                        TSBOk_Click(TSBOkCloseNew, Nothing)
                    Else
                        TSBOk_Click(TSBOkCloseUpd, Nothing)
                    End If

                    e.Cancel = True
                    Exit Sub
            End Select
        End If

        ' The window position is stored only when the close goes ahead, so No and Cancel skip it.
        modKoFunc.SaveWindowPosKPL(Me)
    End Sub

    Private Sub frmPosLangform_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The window position and the debug check box are set up only when TransForm returns True.
        If TransForm(Me, Nothing) Then
            modKoFunc.LoadWindowPosKPL(Me)

            ' The text-source history check box is shown only in development or design
            ' environments.
            If bIstEntwicklungNET() OrElse modDebug.IsDesignNET() Then
                chkShowTextQuellenHistoryXML.Visible = True
            Else
                chkShowTextQuellenHistoryXML.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs each time the form is activated, so focus goes back to the unit field, also after
    ''' returning from the STLB editors.
    ''' </summary>
    Private Sub frmPosLangform_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        txtDimension.Focus()

    End Sub

    Private Sub frmPosLangform_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter is turned into Tab, so Enter moves to the next field.
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send(vbTab) 'sendet einen Tastendruck
        End If
    End Sub

    ''' <summary>
    ''' Name of the free cost-group catalog, set in NewFill and used as the catalog key and dialog
    ''' title in btnDINFreiNr_Click.
    ''' </summary>
    Private _freieKGName As String = ""
    Private Sub chkShowTextQuellenHistoryXML_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowTextQuellenHistoryXML.CheckedChanged
        ' The history text box is laid exactly over the editor's bounds and shown in its place;
        ' unchecking shows the editor again.
        If chkShowTextQuellenHistoryXML.Checked Then
            txtTextQuellenHistory.Visible = True
            Axbp_HE1.Visible = False
            txtTextQuellenHistory.Left = Axbp_HE1.Left
            txtTextQuellenHistory.Top = Axbp_HE1.Top
            txtTextQuellenHistory.Width = Axbp_HE1.Width
            txtTextQuellenHistory.Height = Axbp_HE1.Height
            If Not mvarBKBNetDetail Is Nothing Then txtTextQuellenHistory.Text = mvarBKBNetDetail.TextQuelleHistory Else txtTextQuellenHistory.Text = ""
        Else
            Axbp_HE1.Visible = True
            txtTextQuellenHistory.Visible = False
        End If
    End Sub

    Public Event MoveToPrevNextPositionInSchaetzung(sender As Object, parDirection As String)
    ''' <summary>
    ''' The direction comes from the button name: a name ending in "PREV" gives "PREVIOUS", anything
    ''' else gives "NEXT". The button, not the form, is passed as sender.
    ''' </summary>
    Private Sub TSBMovePrevNext_Click(sender As Object, e As EventArgs) Handles TSBMovePrev.Click, TSBMoveNext.Click
        Dim tspbtn As ToolStripButton = CType(sender, ToolStripButton)
        Dim locDirection As String = "NEXT"
        If tspbtn.Name.ToUpper.EndsWith("Prev".ToUpper) Then
            locDirection = "PREVIOUS"
        End If
        RaiseEvent MoveToPrevNextPositionInSchaetzung(sender, locDirection)
    End Sub

    Public Event EventDoSTLBBau(sender As Object, parBKBNetDetailToSTLBBau As cKoBKBNetDetail)
    Public Event EventDoSTLB(sender As Object, parBKBNetDetailToSTLB As cKoBKBNetDetail)
    ''' <summary>
    ''' For STLB-linked positions the editor's own extended editing is turned off (bAn = False); the
    ''' form is hidden rather than closed, and the position is handed to the subscriber for the
    ''' external editor.
    ''' </summary>
    Private Sub Axbp_HE1_ErweiterteBearbeitung(sender As Object, e As AxbpHE.__bp_HE_ErweiterteBearbeitungEvent) Handles Axbp_HE1.ErweiterteBearbeitung
        If Not mvarBKBNetDetail Is Nothing Then
            If mvarBKBNetDetail.TextQuelle = "STLB-BAU" Then
                e.bAn = False
                Me.Hide()
                RaiseEvent EventDoSTLBBau(sender, mvarBKBNetDetail)
            End If
            If mvarBKBNetDetail.TextQuelle = "STLB" Then
                e.bAn = False
                Me.Hide()
                RaiseEvent EventDoSTLB(sender, mvarBKBNetDetail)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A save from inside the editor also counts as a user change, except during NewFill.
    ''' </summary>
    Private Sub Axbp_HE1_Saved(sender As Object, e As AxbpHE.__bp_HE_SavedEvent) Handles Axbp_HE1.Saved
        If Not locComeFromNewFill Then
            mvarSomethingChanged = True
        End If
    End Sub

    ''' <summary>
    ''' The status-bar labels call the toolbar handler with the hidden toolbar buttons as sender, so
    ''' the direction is still read from the button name.
    ''' </summary>
    Private Sub LBMoveNext_Click(sender As Object, e As EventArgs) Handles LBMoveNext.Click
        TSBMovePrevNext_Click(TSBMoveNext, Nothing)
    End Sub
    Private Sub LBMovePrev_Click(sender As Object, e As EventArgs) Handles LBMovePrev.Click
        TSBMovePrevNext_Click(TSBMovePrev, Nothing)
    End Sub

    ''' <summary>
    ''' The detail label takes the strip width left after the navigation labels, with the strip
    ''' height as extra margin. Example: width 800, labels 100+30+30+10, height 22, giving 800-192 =
    ''' 608.
    ''' </summary>
    Private Sub StatusStrip1_Resize(sender As Object, e As EventArgs) Handles StatusStrip1.Resize
        LBAktDetailAnzeige.Width = StatusStrip1.Width - (LBGeheZuPosition.Width + LBMoveNext.Width + LBMovePrev.Width + LBSep1_Blanks.Width + StatusStrip1.Height)
    End Sub

    ''' <summary>
    ''' The button is made visible only by NewFill for an STLB-Bau position; the source is checked
    ''' again because the link may have been cut since then.
    ''' </summary>
    Private Sub btnSTLBBau_Click(sender As Object, e As EventArgs) Handles btnSTLBBau.Click
        If mvarBKBNetDetail.TextQuelle = "STLB-BAU" Then
            Me.Hide()
            RaiseEvent EventDoSTLBBau(sender, mvarBKBNetDetail)
        End If
    End Sub

    ''' <summary>
    ''' Sets the same width once when the form is first shown, because Resize may not have fired
    ''' with the final layout yet.
    ''' </summary>
    Private Sub frmPosLangform_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        LBAktDetailAnzeige.Width = StatusStrip1.Width - (LBGeheZuPosition.Width + LBMoveNext.Width + LBMovePrev.Width + LBSep1_Blanks.Width + StatusStrip1.Height)
    End Sub

    Private Sub btnDINFreiNr_Click(sender As Object, e As EventArgs) Handles btnDINFreiNr.Click
        ' Uses the free cost-group name both as catalog key and as dialog title prefix; the button
        ' is enabled only when NewFill found a head with this name.
        Dim locFreieKGName As String = _freieKGName
        Dim tmpKostgrpdet As cKoKostenGrpDetail = modKoFunc.kostengruppenAuswahlWahl(locFreieKGName, locFreieKGName & " " & Trt("Auswahl"), 0)
        If Not tmpKostgrpdet Is Nothing Then
            txtDINFreiNr.Text = tmpKostgrpdet.DINNummer
        End If
    End Sub

    ''' <summary>
    ''' Shown only for STLB positions; the source is checked again because the link may have been
    ''' cut by an edit prompt.
    ''' </summary>
    Private Sub btnSTLB_Click(sender As Object, e As EventArgs) Handles btnSTLB.Click
        If mvarBKBNetDetail.TextQuelle = "STLB" Then
            Me.Hide()
            RaiseEvent EventDoSTLB(sender, mvarBKBNetDetail)
        End If
    End Sub

    ''' <summary>
    ''' Builds the short text from the editor's short text, but refuses for STLB-linked positions,
    ''' whose short text may not be changed.
    ''' </summary>
    Private Sub btnKTausLT_Click(sender As Object, e As EventArgs) Handles btnKTausLT.Click
        Dim s As String = ""
        If Not mvarBKBNetDetail Is Nothing Then
            If Not mvarBKBNetDetail.TextQuelle Is Nothing Then
                If mvarBKBNetDetail.TextQuelle = "STLB" OrElse mvarBKBNetDetail.TextQuelle = "STLB-BAU" Then
                    MsgBox(Trt("Das Ändern des Kurztextes der STLB-Position ist nicht erlaubt!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Hinweis"))
                    Exit Sub
                End If
            End If
        End If
        s = Axbp_HE1.skurztext
        ' Cut to 80 characters first, then to the first line break. Example: "Mauerwerk" + CRLF +
        ' "Kalksandstein" gives "Mauerwerk", and the result is trimmed.
        If s.Length > 80 Then
            s = s.Substring(0, 80)
        End If
        If s.Contains(vbCrLf) Then
            Dim indCRLF As Integer = s.IndexOf(vbCrLf)
            s = s.Substring(0, indCRLF)
        End If
        txtKurztext.Text = s.Trim
    End Sub

End Class
