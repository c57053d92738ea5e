''' <summary>
''' A dialog that collects the settings for changing estimate prices. These cover the scope (the
''' whole estimate or only marked rows), how new prices are found (a price column from the master
''' LB, another price column, a price index or a percentage surcharge/discount), rounding, and text
''' to put into the remark. On load the last choices are restored from the ini section
''' "KOSTENPLANUNG/frmPreisAendern". On OK the input is validated, written back and OkPressed is set
''' before the form closes, leaving the public properties readable afterwards. The radio-button
''' handlers run setControlsDisEnabled so that only the inputs for the chosen price source are
''' enabled.
''' </summary>
Public Class frmPreiseAendern

    ''' <summary>
    ''' Becomes True only in btnOk_Click after validation and saving; Cancel or closing the window
    ''' leaves it False.
    ''' </summary>
    Public OkPressed As Boolean = False
    ''' <summary>
    ''' Backing value for PrzSatzZuAb, refreshed from txtPrzSatz whenever its text is numeric and
    ''' again when OK is pressed.
    ''' </summary>
    Private mvarPrzSatzZuAb As Double = 0
    ''' <summary>
    ''' btnPreisspalte_Click replaces this with the first detail whose TextQuelle starts with "LB:"
    ''' when it is unset or not from an LB.
    ''' </summary>
    Private mvarFirstBKBNetDetail As cKoBKBNetDetail = Nothing

    ''' <summary>
    ''' Optional für VBA die erste selektierte cKoBKBNetDetail-Klasse setzen
    ''' </summary>
    Public WriteOnly Property INFirstSelectedDetail() As cKoBKBNetDetail
        Set(ByVal value As cKoBKBNetDetail)
            mvarFirstBKBNetDetail = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the four price-source radio buttons to codes 0 to 3, returning 0 when none is checked;
    ''' the setter turns any unknown code into 3, so a stored 7 selects radProzentual and reads back
    ''' as 3.
    ''' </summary>
    Public Property PreisGewinnung() As Integer
        Get
            If radPreisspalteAusStammLB.Checked Then
                Return 0
            ElseIf radPreisspalteAndere.Checked Then
                Return 1
            ElseIf radPreisindex.Checked Then
                Return 2
            ElseIf radProzentual.Checked Then
                Return 3
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            Select Case value
                Case 0
                    radPreisspalteAusStammLB.Checked = True
                Case 1
                    radPreisspalteAndere.Checked = True
                Case 2
                    radPreisindex.Checked = True
                Case 3
                    radProzentual.Checked = True
                Case Else
                    radProzentual.Checked = True
            End Select
        End Set
    End Property

    Public Property Preisspalte() As Short
        Get
            ' RP-909: Fehler bei der Umwandlung der Eingabe abfangen
            Dim intPreisspalte As Short = 1
            ' Any text that is not a valid Short, such as "abc" or "40000", reads as column 1.
            If Short.TryParse(txtPreisspalte.Text, intPreisspalte) = True Then
                Return intPreisspalte
            Else
                Return 1
            End If
        End Get
        Set(ByVal value As Short)
            txtPreisspalte.Text = value.ToString()
        End Set
    End Property

    Public Property Bezugsdatum() As String
        Get
            Return txtBezugsdatum.Text
        End Get
        Set(ByVal value As String)
            txtBezugsdatum.Text = value
            ' Mirrors the date into the master-date box so the price-column modes and the index
            ' mode show the same date; the getter reads only txtBezugsdatum.
            txtBezugsdatumStamm.Text = txtBezugsdatum.Text
        End Set
    End Property
    Public Property GesamteSchaetzung() As Boolean
        Get
            Return rabGesamteSchaetzung.Checked
        End Get
        Set(ByVal value As Boolean)
            ' False checks rabMarkierteZeilen, so one of the two scope buttons is always left
            ' selected.
            If value Then
                rabGesamteSchaetzung.Checked = True
            Else
                rabMarkierteZeilen.Checked = True
            End If
        End Set
    End Property

    Public Property IndexpreisAusStamm() As Boolean
        Get
            Return CBool(chkIndexpreisAusStamm.Checked)
        End Get
        Set(ByVal value As Boolean)
            chkIndexpreisAusStamm.Checked = value
        End Set
    End Property

    Public Property PreisRundung() As Boolean
        Get
            Return CBool(chkPreisrundung.Checked)
        End Get
        Set(ByVal value As Boolean)
            chkPreisrundung.Checked = value
        End Set
    End Property

    Public Property PreisRundungValue() As Integer
        Get
            ' Returns -1 when nothing is selected; Load always resets this to the first entry.
            Return cboPreisrundung.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            cboPreisrundung.SelectedIndex = value

        End Set
    End Property

    Public Property PrzSatzZuAb() As Double
        Get
            Return mvarPrzSatzZuAb
        End Get
        Set(ByVal Value As Double)
            If Value = 0 Then
                grbAngepassteKGsLBs.Enabled = True
            Else
                grbAngepassteKGsLBs.Enabled = True
            End If
            ' The setter also leaves grbAngepassteKGsLBs enabled for zero and non-zero rates.
            mvarPrzSatzZuAb = Value
        End Set
    End Property
    Public Property TextInBemerkungSpeichern() As Boolean
        Get
            Return chkTextUebernehmen.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' Keeps the remark panel's enabled state in step with the checkbox; setting Checked to
            ' its current value raises no CheckedChanged, so the round trip through
            ' chkTextUebernehmen_CheckedChanged ends here.
            If Value Then
                pnlTextBemerkung.Enabled = True
                chkTextUebernehmen.Checked = True
            Else
                pnlTextBemerkung.Enabled = False
                chkTextUebernehmen.Checked = False
            End If
        End Set
    End Property
    Public Property Bemerkung() As String
        Get
            Return txtBemerkung.Text
        End Get
        Set(ByVal value As String)
            txtBemerkung.Text = value
        End Set
    End Property

    ''' <summary>
    ''' TextBemerkungWo:
    ''' 1: vorhandene Bemerkung löschen
    ''' 2: vorhandener Bemerkung voranstellen
    ''' 3: vorhandener Bemerkung anhängen
    ''' </summary>
    Public Property TextBemerkungWo() As Byte
        Get
            If rabBemerkungLoeschen.Checked Then
                Return 1
            ElseIf rabVorBemerkung.Checked Then
                Return 2
            ElseIf rabNachBemerkung.Checked Then
                Return 3
            Else
                ' With no remark option checked the getter returns 2, matching the setter's Case
                ' Else default.
                Return 2
            End If
        End Get
        Set(ByVal Value As Byte)
            Select Case Value
                Case 1
                    'vorhandene Bemerkung löschen
                    rabBemerkungLoeschen.Checked = True
                Case 2
                    'vorhandener Bemerkung voranstellen
                    rabVorBemerkung.Checked = True
                Case 3
                    'vorhandener Bemerkung anhängen
                    rabNachBemerkung.Checked = True
                Case Else
                    'vorhandener Bemerkung voranstellen
                    rabVorBemerkung.Checked = True
            End Select
        End Set
    End Property

    Private Sub frmPreiseAendern_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Saves the window position on every close, including the window's close box.
        Call SaveWindowPosKPL(Me)
    End Sub

    Private Sub frmOptionen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' All setup below runs only when TransForm returns True; otherwise controls keep their
        ' designer values.
        If TransForm(Me, Nothing) Then

            Call LoadWindowPosKPL(Me)

            'Hole die optionen aus der Ini-Datei
            If Not Boolean.TryParse(Bechwin_Eintrag("KOSTENPLANUNG/frmPreisAendern", "GesamteSchaetzung", True), GesamteSchaetzung) Then
                ' Passing a property ByRef makes VB copy the TryParse result back through the
                ' setter, so a failed parse first assigns False and this line then restores True.
                GesamteSchaetzung = True
            End If

            If Not Double.TryParse(Bechwin_Eintrag("KOSTENPLANUNG/frmPreisAendern", "PrzSatzZuAb", CObj(0#)), PrzSatzZuAb) Then
                PrzSatzZuAb = 0
            End If
            ' Formats with two decimals in the current culture, e.g. 5 shows as 5,00 under German
            ' settings; the assignment raises TextChanged, which parses the value back into
            ' PrzSatzZuAb.
            txtPrzSatz.Text = PrzSatzZuAb.ToString("#0.00")


            'Hole Optionen 'BB/PreisÄndern', 'TextInBemerkungSpeichern', From Bechwin.ini
            If Not Boolean.TryParse(Bechwin_Eintrag("KOSTENPLANUNG/frmPreisAendern", "TextInBemerkungSpeichern", CObj(False)), TextInBemerkungSpeichern) Then
                ' Going through the property also disables the remark panel.
                TextInBemerkungSpeichern = False
            End If

            'Hole Optionen 'BB/PreisÄndern', 'TextBemerkungWo', From Bechwin.ini
            If Not Byte.TryParse(Bechwin_Eintrag("KOSTENPLANUNG/frmPreisAendern", "TextBemerkungWo", CObj(2)), TextBemerkungWo) Then
                TextBemerkungWo = 2
            End If


            'Hole Optionen 'BB/PreisÄndern', ...., From Bechwin.ini

            If Not Short.TryParse(Bechwin_Eintrag("KOSTENPLANUNG/frmPreisAendern", "Preisspalte", CObj(2)), Preisspalte) Then
                ' A stored value that is not a valid Short falls back to column 1, like the
                ' Preisspalte getter.
                Preisspalte = 1
            End If

            ' The setter fills both date boxes from the single stored value.
            Bezugsdatum = Bechwin_Eintrag("KOSTENPLANUNG/frmPreisAendern", "Bezugsdatum", "")

            If Not Integer.TryParse(Bechwin_Eintrag("KOSTENPLANUNG/frmPreisAendern", "PreisGewinnung", CObj(3)), PreisGewinnung) Then
                ' An unreadable stored source falls back to percentage mode.
                PreisGewinnung = 3
            End If

            ' The rounding choice is not restored from the ini file and always starts at the first
            ' entry.
            PreisRundungValue = 0

            ' Called directly so the panel state matches the restored checkbox even when loading
            ' raised no CheckedChanged.
            chkTextUebernehmen_CheckedChanged(Nothing, Nothing)

        End If


    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        'RP-7853: Auch Prozentualen Abschlag / Zuschlag validieren
        If radProzentual.Checked = True Then
            ' Pasted text bypasses the KeyPress filter, so the rate is checked again here before
            ' anything is saved.
            If Not IsNumeric(txtPrzSatz.Text) Then
                MsgBox(Trt("Falsche Prozenteingabe!"), MsgBoxStyle.Information, Trt(GlobalAppName) & " -> " & Trt("Schätzwerte ändern"))
                txtPrzSatz.Focus()
                Exit Sub
            Else
                ' The parsed rate is copied back through the PrzSatzZuAb setter, overriding
                ' whatever TextChanged stored last.
                Double.TryParse(txtPrzSatz.Text, PrzSatzZuAb)
            End If
        End If

        ' Index mode needs a grundindex date on the current BKB; DBNull or 12/30/1899 counts as
        ' unset and keeps the dialog open.
        If radPreisindex.Checked Then
            'Grundindex-Bezugsdatum prüfen
            If IsDBNull(KoProjektAktuell.KoBKBNetAktuell.IndexDatum) OrElse KoProjektAktuell.KoBKBNetAktuell.IndexDatum = #12/30/1899# Then
                MsgBox(Trt("Vergeben Sie zunächst ein Grundindex-Bezugsdatum über den Menüpunkt 'Option'"), _
                        MsgBoxStyle.SystemModal, _
                        Trt("Grundindex-Bezugsdatum fehlt"))
                Exit Sub
            End If
        End If

        If txtBemerkung.Text.Trim = "" Then
            ' An empty remark switches off remark saving, which also disables the panel, and that
            ' off state is what gets persisted.
            TextInBemerkungSpeichern = False
        End If
        'Speichere die Optionen in die Ini-Datei
        Bechwin_Schreiben("KOSTENPLANUNG/frmPreisAendern", "GesamteSchaetzung", CObj(IIf(GesamteSchaetzung, True, False).ToString))


        ' Saved even when percentage mode is not chosen, so the last rate typed is offered next
        ' time.
        Bechwin_Schreiben("KOSTENPLANUNG/frmPreisAendern", "PrzSatzZuAb", CObj(PrzSatzZuAb))

        'Speichere Optionen 'BB/PreisÄndern', 'TextInBemerkungSpeichern', Into Bechwin.ini
        Bechwin_Schreiben("KOSTENPLANUNG/frmPreisAendern", "TextInBemerkungSpeichern", CObj(IIf(TextInBemerkungSpeichern, True, False).ToString))

        'Speichere Optionen 'BB/PreisÄndern', 'TextBemerkungWo', Into Bechwin.ini
        Bechwin_Schreiben("KOSTENPLANUNG/frmPreisAendern", "TextBemerkungWo", CObj(TextBemerkungWo))

        'Speichere Optionen 'BB/PreisÄndern', 'Preisspalte', Into Bechwin.ini

        Bechwin_Schreiben("KOSTENPLANUNG/frmPreisAendern", "Preisspalte", Preisspalte.ToString())
        Bechwin_Schreiben("KOSTENPLANUNG/frmPreisAendern", "Bezugsdatum", Bezugsdatum)

        Bechwin_Schreiben("KOSTENPLANUNG/frmPreisAendern", "PreisGewinnung", CObj(PreisGewinnung))

        ' Reached only after both validations pass.
        OkPressed = True

        Call SaveWindowPosKPL(Me)

        ' FormClosing saves the window position again as the form closes.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Cancel writes nothing to the ini file and leaves OkPressed False.
    ''' </summary>
    Private Sub btnAbbruch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click

        Call SaveWindowPosKPL(Me)

        Me.Close()

    End Sub

    Private Sub rabGesamteSchaetzung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rabGesamteSchaetzung.CheckedChanged
        ' When this button is unchecked the setter checks rabMarkierteZeilen; when checked it
        ' re-sets the same value.
        GesamteSchaetzung = CBool(rabGesamteSchaetzung.Checked)
    End Sub

    Private Sub txtPrzSatz_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrzSatz.GotFocus

        ' Selects the whole rate so typing replaces it.
        txtPrzSatz.SelectAll()

    End Sub

    Private Sub txtPrzSatz_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrzSatz.KeyPress
        ' Only digits, signs, comma and point get through; every other typed character is replaced
        ' by ChrW(0) and not inserted.
        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = "-" Or e.KeyChar = "+" Or e.KeyChar = "," Or e.KeyChar = ".") Then
            e.KeyChar = ChrW(0)
        End If

    End Sub

    Private Sub txtPrzSatz_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrzSatz.TextChanged
        ' Partial input such as "-" or an empty box leaves the previous rate unchanged.
        If IsNumeric(txtPrzSatz.Text) Then
            PrzSatzZuAb = Double.Parse(txtPrzSatz.Text)
        End If
    End Sub

    Private Sub chkTextUebernehmen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTextUebernehmen.CheckedChanged
        ' Routes the checkbox through the property setter so the remark panel follows it.
        TextInBemerkungSpeichern = chkTextUebernehmen.Checked
    End Sub
    ''' <summary>
    ''' One handler for all four price-source buttons; it runs both for the button being unchecked
    ''' and for the one being checked.
    ''' </summary>
    Private Sub radPreisZEUGS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPreisspalteAusStammLB.CheckedChanged, radProzentual.CheckedChanged, radPreisindex.CheckedChanged, radPreisspalteAndere.CheckedChanged
        setControlsDisEnabled()
    End Sub

    Private Sub setControlsDisEnabled()

        'Indexpreis aus Stamm: eigenes Bezugsdatum, Preisindexbezugsdatum
        If radPreisspalteAusStammLB.Checked = True OrElse radPreisspalteAndere.Checked = True Then
            chkIndexpreisAusStamm.Enabled = True
            txtBezugsdatumStamm.Enabled = False
            btnBezugsdatumStamm.Enabled = True
        Else
            ' Clearing the check in the other modes makes IndexpreisAusStamm read False whenever
            ' it cannot apply.
            chkIndexpreisAusStamm.Checked = False
            chkIndexpreisAusStamm.Enabled = False
            txtBezugsdatumStamm.Enabled = False
            btnBezugsdatumStamm.Enabled = False
        End If

        'radPreisspalteAndere: eigene Preisspalte, Preisindexbezugsatum
        If radPreisspalteAndere.Checked = True Then
            ' A custom column can be typed or picked only in the "other price column" mode.
            txtPreisspalte.Enabled = True
            btnPreisspalte.Enabled = True
        Else
            txtPreisspalte.Enabled = False
            btnPreisspalte.Enabled = False
        End If


        'PreisindexBezugsdatum
        If radPreisindex.Checked = True Then
            ' In index mode the date comes only from btnBezugsdatum.
            txtBezugsdatum.Enabled = False
            btnBezugsdatum.Enabled = True
        Else
            txtBezugsdatum.Enabled = False
            btnBezugsdatum.Enabled = False
        End If

        If radProzentual.Checked = True Then
            ' The rate box is editable only in percentage mode.
            txtPrzSatz.Enabled = True
        Else
            txtPrzSatz.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Finds the LB database behind the estimate and opens PreisWahl for it, starting from the
    ''' current column.
    ''' </summary>
    Private Sub btnPreisspalte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreisspalte.Click

        'holt nötige preisinfos aus LB-Datenbank der ersten LB
        If mvarFirstBKBNetDetail Is Nothing OrElse
            mvarFirstBKBNetDetail.TextQuelle Is Nothing OrElse
            mvarFirstBKBNetDetail.TextQuelle.StartsWith("LB:") = False Then

            mvarFirstBKBNetDetail = Nothing

            ' Takes the first detail from an LB in the order KoBKBNetDetailCol.Values yields; if
            ' none exists, nothing opens.
            For Each objBKBNetDetailTemp As cKoBKBNetDetail In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Values
                If objBKBNetDetailTemp.TextQuelle IsNot Nothing AndAlso objBKBNetDetailTemp.TextQuelle.StartsWith("LB:") Then
                    mvarFirstBKBNetDetail = objBKBNetDetailTemp
                    Exit For
                End If
            Next objBKBNetDetailTemp

        End If

        If Not mvarFirstBKBNetDetail Is Nothing Then

            ' Strips the prefix, so "LB:Stamm" gives the database name "Stamm".
            Dim strDBName As String = mvarFirstBKBNetDetail.TextQuelle.Substring("LB:".Length)
            Dim intSpalte As Short = Preisspalte
            Dim newPreisspalteReturn As Boolean = False

            PreisWahl(True, strDBName, 0, 0.0, New Date, True, False, intSpalte, newPreisspalteReturn)

            ' Preisspalte changes only when PreisWahl reports a new column.
            If newPreisspalteReturn Then
                Preisspalte = intSpalte
            End If

        End If

    End Sub

    Private Sub btnBezugsdatum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBezugsdatum.Click

        Dim bezugsdatumString As String = Bezugsdatum

        If bezugsdatumString = "" Then
            ' Without a stored date, the dialog starts from the quarter of today, a slash and the
            ' current year.
            bezugsdatumString = DateToQuarter(Date.Now).ToString & "/" & Date.Now.Year.ToString
        End If

        bezugsdatumString = getIndexPreisBezugsdatum(Me, bezugsdatumString)

        ' A blank result keeps the current date.
        If bezugsdatumString.Trim <> "" Then
            Bezugsdatum = bezugsdatumString.Trim
        End If

    End Sub

    Private Sub mnuGrundindexBezugsdatum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGrundindexBezugsdatum.Click

        Dim Bkb As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell

        Dim indexBezugsdatum As Date = Nothing
        Dim bezugsdatumString As String = ""

        'existierendes Bezugsdatum soll der Default der Eingabemaske sein
        If getGrundIndexBezugsdatum(indexBezugsdatum) Then
            If bezugsdatumString = "" Then
                bezugsdatumString = DateToQuarter(indexBezugsdatum).ToString & "/" & indexBezugsdatum.Year.ToString
            End If
        End If

        'neues Bezugsdatum abfragen

        bezugsdatumString = getIndexPreisBezugsdatum(Me, bezugsdatumString)

        If bezugsdatumString.Trim <> "" Then

            'BezugsdatumString in ein Ausgabedatum umrechnen
            indexBezugsdatum = QuarterToDate2(bezugsdatumString.Trim, "")

            ' The date is stored on the current BKB and saved at once, which is what the
            ' index-mode check in btnOk_Click reads.
            Bkb.IndexDatum = indexBezugsdatum
            Bkb.Speichern()

        End If

    End Sub

    ''' <summary>
    ''' Returns False only when both IndexDatum and Erstellungsdatum are unset; otherwise it may
    ''' copy the creation date into IndexDatum and save the BKB.
    ''' </summary>
    Private Function getGrundIndexBezugsdatum(ByRef parOUTIndexBezugsdatum As Date) As Boolean

        getGrundIndexBezugsdatum = True

        Dim Bkb As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell

        If IsDBNull(Bkb.IndexDatum) OrElse Bkb.IndexDatum = #12/30/1899# Then
            'ggf. Erstellungsdatum des BKB als Globalwert eintragen
            If Not IsDBNull(Bkb.Erstellungsdatum) AndAlso _
               Bkb.Erstellungsdatum <> #12/30/1899# Then
                Bkb.IndexDatum = Bkb.Erstellungsdatum
                Bkb.Speichern()
            Else
                getGrundIndexBezugsdatum = False
            End If
        End If

        ' Written even on False, when it carries the unset IndexDatum.
        parOUTIndexBezugsdatum = Bkb.IndexDatum

    End Function

    ''' <summary>
    ''' Rebuilds the menu caption each time the menu opens, so it shows the current grundindex date.
    ''' </summary>
    Private Sub mnuOptionen_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptionen.DropDownOpening

        Dim Bkb As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell

        Dim indexBezugsdatum As Date = Nothing
        ' Called for its side effect of filling IndexDatum from the creation date; the return
        ' value is ignored.
        getGrundIndexBezugsdatum(indexBezugsdatum)

        Dim alsString As String = DateToQuarter(Bkb.IndexDatum).ToString & "/" & Bkb.IndexDatum.Year.ToString

        mnuGrundindexBezugsdatum.Text = Trt("Grundindex-Bezugsdatum") & "     " & alsString

    End Sub

    Private Sub btnBezugsdatumStamm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBezugsdatumStamm.Click
        ' Shares the same date dialog because the Bezugsdatum setter fills both date boxes.
        btnBezugsdatum_Click(Nothing, Nothing)
    End Sub
End Class
