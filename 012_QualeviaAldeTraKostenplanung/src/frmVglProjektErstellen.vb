' Collects the settings for creating a comparison project in a modal dialog: a project number, a
' cost calculation code, a cost group kind, a reference quantity abbreviation and its value. The
' caller presets the public fields, and Load uses them to preselect the controls. The OK button
' validates the inputs and writes them back into the same fields before closing. The caller should
' read the fields only when OkPressed is True, because a failed OK attempt may already have
' overwritten some of them.
Imports Qualevia.Allgemein.DB

Public Class frmVglProjektErstellen
    ''' <summary>
    ''' Set to True only after every check in btnOk_Click passes, so Abbruch or closing the window
    ''' leaves it False.
    ''' </summary>
    Public OkPressed As Boolean = False
    Public ProNr As String = ""
    ''' <summary>
    ''' Holds one of the codes LV, LA, RP or KA, each tied to one radio button; any other preset
    ''' value preselects LV.
    ''' </summary>
    Public KostenberechnungsArt As String = ""
    Public KostengruppenArt As String = ""
    Public Kenngroesse As String = ""
    Public KenngroessenWert As Double = 0

    Private Sub frmVglProjektErstellen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The controls are prefilled only when TransForm returns True.
        If TransForm(Me, Nothing) Then
            Dim KundenVorgabe As String = ""
            Dim bpProjekt As New cBaseProjekt
            bpProjekt.ProNr = ProNr
            bpProjekt.Laden()
            ' An ID above zero means the preset number matched a project, so the project group is
            ' locked; otherwise the user must pick one with btnPRJAuswahl.
            If bpProjekt.ID > 0 Then
                txtProNr.Text = bpProjekt.ProNr
                txtProBez.Text = bpProjekt.ProBez
                txtProBez.Tag = bpProjekt.ID
                KundenVorgabe = bpProjekt.KGFrei_Name1
                grbProjekt.Enabled = False
            Else
                txtProNr.Text = ""
                txtProBez.Text = ""
                txtProBez.Tag = 0
                grbProjekt.Enabled = True
            End If
            Select Case KostenberechnungsArt
                Case "LV"
                    rabMitLVMenge.Checked = True
                Case "LA"
                    rabMitAuftragsMenge.Checked = True
                Case "RP"
                    rabMitVerbauterMenge.Checked = True
                Case "KA"
                    rabMitAktuellemKostenstand.Checked = True
                Case Else
                    rabMitLVMenge.Checked = True
            End Select
            ' Lists the heads with VonKunde false plus the head named by the project's
            ' KGFrei_Name1, sorted by VonKunde, Name; single quotes are doubled so the name stays
            ' inside the SQL literal.
            Dim bpKGArt As Microsoft.VisualBasic.Collection = BPDBEngine.GetObjectResultColl(New cBaseKostenGrpHead().FullDatabaseName, GetType(cBaseKostenGrpHead), "VonKunde = FALSE OR Name = '" & Replace(KundenVorgabe, "'", "''") & "'", "VonKunde, Name", Nothing, Nothing)
            Dim IndexKGArt As Integer = 0
            For Each bpKostenGrpHead As cBaseKostenGrpHead In bpKGArt
                cobKGArt.Items.Add(cKoKostenGrpHead.GetAnzeigeNameFromName(bpKostenGrpHead.Name))
                ' When no head matches the preset name, the first entry stays selected.
                If KostengruppenArt = bpKostenGrpHead.Name Then IndexKGArt = cobKGArt.Items.Count - 1
            Next
            ' Setting SelectedIndex raises cobKGArt_SelectedIndexChanged, which fills the
            ' description box.
            cobKGArt.SelectedIndex = IndexKGArt
            Dim bpKenngr As Microsoft.VisualBasic.Collection = BPDBEngine.GetObjectResultColl(New cBaseKoKenngroessen().FullDatabaseName, GetType(cBaseKoKenngroessen), "", "SortIndex", Nothing, Nothing)
            IndexKGArt = 0
            For Each bpKenngroessen As cBaseKoKenngroessen In bpKenngr
                cobBezugsgroesse.Items.Add(bpKenngroessen.Kuerzel)
                If Kenngroesse = bpKenngroessen.Kuerzel Then IndexKGArt = cobBezugsgroesse.Items.Count - 1
            Next
            ' This raises cobBezugsgroesse_SelectedIndexChanged, which shows the matching
            ' dimension.
            cobBezugsgroesse.SelectedIndex = IndexKGArt
        End If
    End Sub

    Private Sub btnPRJAuswahl_Click(sender As Object, e As EventArgs) Handles btnPRJAuswahl.Click
        ' When the selection returns Nothing, the current project stays unchanged.
        Dim bpProjekt As cBaseProjekt = projektAuswahlSingleGlobal(True, 0)
        If bpProjekt IsNot Nothing Then
            txtProNr.Text = bpProjekt.ProNr
            txtProBez.Text = bpProjekt.ProBez
            txtProBez.Tag = bpProjekt.ID
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ProNr = txtProNr.Text
        If ProNr = "" Then
            MsgBox(Trt("Projekt fehlt !!!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Vergleichsprojekt erstellen"))
            txtProNr.Focus()
            Exit Sub
        End If
        ' The last checked button wins; if none is checked, the field keeps its earlier value.
        If rabMitLVMenge.Checked = True Then
            KostenberechnungsArt = "LV"
        End If
        If rabMitAuftragsMenge.Checked = True Then
            KostenberechnungsArt = "LA"
        End If
        If rabMitVerbauterMenge.Checked = True Then
            KostenberechnungsArt = "RP"
        End If
        If rabMitAktuellemKostenstand.Checked = True Then
            KostenberechnungsArt = "KA"
        End If
        ' Only shows a message and then continues with LV instead of aborting.
        If KostenberechnungsArt = "" Then
            MsgBox(Trt("Kostenberchnungsart fehlt !!!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Vergleichsprojekt erstellen"))
            KostenberechnungsArt = "LV"
        End If
        ' The combo shows display names, so the text is mapped back to the stored name.
        KostengruppenArt = cKoKostenGrpHead.GetNameFromAnzeigeName(cobKGArt.Text)
        If KostengruppenArt = "" Then
            MsgBox(Trt("Sortierung fehlt !!!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Vergleichsprojekt erstellen"))
            cobKGArt.Focus()
            Exit Sub
        End If
        Kenngroesse = cobBezugsgroesse.Text
        If Kenngroesse = "" Then
            MsgBox(Trt("Bezugsgröße fehlt !!!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Vergleichsprojekt erstellen"))
            cobBezugsgroesse.Focus()
            Exit Sub
        End If
        ' On a parse failure TryParse sets the value to 0, so non-numeric input fails the check
        ' below; parsing uses the current culture, so under German settings "12,5" gives 12.5.
        Double.TryParse(txtBezugsgroesseWert.Text, KenngroessenWert)
        If KenngroessenWert <= 0 Then
            MsgBox(Trt("Bezugsgrößenwert ungültig !!!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Vergleichsprojekt erstellen"))
            txtBezugsgroesseWert.Focus()
            Exit Sub
        End If
        OkPressed = True
        Me.Close()
    End Sub

    Private Sub btnAbbruch_Click(sender As Object, e As EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub

    Private Sub cobKGArt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobKGArt.SelectedIndexChanged
        Dim bpKostenGrpHead As New cBaseKostenGrpHead
        bpKostenGrpHead.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(cobKGArt.Text)
        bpKostenGrpHead.Laden()
        ' When no head is found, the description box keeps its previous text.
        If bpKostenGrpHead.ID > 0 Then
            txtKGArtBez.Text = bpKostenGrpHead.Bezeichnung
        End If
    End Sub

    Private Sub cobBezugsgroesse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobBezugsgroesse.SelectedIndexChanged
        Dim bpKenngroessen As New cBaseKoKenngroessen
        bpKenngroessen.Kuerzel = cobBezugsgroesse.Text
        bpKenngroessen.Laden()
        ' When no entry is found, lblDimension keeps its previous text.
        If bpKenngroessen.ID > 0 Then
            lblDimension.Text = bpKenngroessen.Dimension
        End If
    End Sub
End Class
