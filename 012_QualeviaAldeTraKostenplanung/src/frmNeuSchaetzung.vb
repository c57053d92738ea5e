''' <summary>
''' Dialog that collects the settings for a new estimate: currency, VAT rate, gross or net, estimate
''' phase, and the number and name of the first lot and building part. The caller sets InProNr
''' before showing it. On load the form pre-fills that project's VAT rate and, if TransForm returns
''' True, fills the phase combo. The public fields are set only after OK passes its checks, and only
''' then does bOK become True. Cancel or closing the window leaves bOK False.
''' </summary>
Public Class frmNeuSchaetzung
    Public bOK As Boolean = False
    Public InProNr As String
    Public Bezeichnung As String
    Public BruttoFlag As Boolean
    Public Waehrung As String
    Public MWStLosBauFre As Double
    Public SchaetzungAKTIVsetzen As Boolean
    Public Los1Nr As String
    Public Los1Bez As String
    Public BT1Nr As String
    Public BT1Bez As String
    Public Phase As Integer
    ''' <summary>
    ''' Runs parallel to the combo items: item n holds the phase number of combo entry n-1. Item 1
    ''' is 0 for the "---" placeholder.
    ''' </summary>
    Private collOfPhasenOfcobSchaetzungsphase As New Collection

    Private Sub btnWaehrung_Click(sender As Object, e As EventArgs) Handles btnWaehrung.Click
        Dim KoWaehrungNew As cBaseWaehrung = New cKoWaehrung
        Dim LRetCol As Collection
        Dim s1 As String = ""
        Dim s2 As String = "Waehrung"
        Dim collOfWaehrung As New Collection
        Dim ID As Integer
        ' Loads every currency record. Only IDs above 0 are kept, under the key "I" & ID, so the
        ' RetID picked in the selection dialog can look up its record directly.
        LRetCol = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(KoWaehrungNew.FullDatabaseName, GetType(cKoWaehrung), s1, s2, Nothing, Nothing)
        collOfWaehrung.Clear()
        For Each KoWaehr As cKoWaehrung In LRetCol
            ID = KoWaehr.ID
            If ID > 0 Then
                collOfWaehrung.Add(KoWaehr, "I" & ID)
            End If
        Next
        If collOfWaehrung.Count > 0 Then
            Dim fAusw As New frmAuswahl
            fAusw.typeOfObjects = GetType(cKoWaehrung)
            fAusw.CollOfSingleDBObjects = collOfWaehrung
            fAusw.ShowDialog()
            ' Tag takes RetID even when nothing was chosen, but the text is replaced only for a
            ' positive ID.
            txtWaehrung.Tag = fAusw.RetID
            If fAusw.RetID > 0 Then
                txtWaehrung.Text = ((CType(collOfWaehrung("I" & fAusw.RetID), cKoWaehrung)).Waehrung)
            End If
        End If
    End Sub

    Private Sub btnAbbruch_Click(sender As Object, e As EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If txtWaehrung.Text = "" Then
            MsgBox(Trt("Bitte Währung eingeben."), vbInformation, Trt("Währung fehlt"))
            txtWaehrung.Focus()
            Exit Sub
        End If
        If Not IsNumeric(txtMWSt.Text) Then
            MsgBox(Trt("Bitte gültigen MWSt-Satz eingeben."), vbInformation, Trt("Ungültiges MWSt-Format"))
            txtMWSt.Focus()
            Exit Sub
        End If
        ' The rate must lie between 0 and 100 inclusive. For example, "19" is accepted and "120"
        ' is rejected with a message, leaving the dialog open.
        MWStLosBauFre = Double.Parse(txtMWSt.Text)
        If MWStLosBauFre < 0 Or MWStLosBauFre > 100 Then
            MsgBox(Trt("Bitte gültigen MWSt-Satz eingeben."), vbInformation, Trt("Ungültiger MWSt-Wert"))
            txtMWSt.Focus()
            Exit Sub
        End If
        Bezeichnung = txtBezeichnung.Text
        Waehrung = txtWaehrung.Text
        BruttoFlag = rbBrutto.Checked
        SchaetzungAKTIVsetzen = chkSchaetzungAKTIVsetzen.Checked
        ' SelectedIndex is zero-based and Collection is one-based, hence the +1. Choosing "---"
        ' (index 0) reads item 1, which gives Phase 0.
        Phase = CInt(collOfPhasenOfcobSchaetzungsphase.Item(cobSchaetzungsphase.SelectedIndex + 1))
        Los1Nr = txtLosNr.Text
        Los1Bez = txtLosBez.Text
        BT1Nr = txtBTNr.Text
        BT1Bez = txtBTBez.Text
        bOK = True
        Me.Close()
    End Sub

    Private Function GetMWStAllgemein() As String
        Return Bechwin_Eintrag("Allg-Opts", "MWST", "19")
    End Function

    Private Sub frmNeuSchaetzung_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The project's rate is offered; the user may type another one.
        Dim MWSt As String = GetMWSTSatz(InProNr).ToString
        ' A non-numeric rate is ignored, so the text box keeps its previous content.
        If IsNumeric(MWSt) Then
            txtMWSt.Text = MWSt
        End If
        If TransForm(Me, Nothing) Then
            fill_cobSchaetzungsphase()
        End If
    End Sub

    Private Sub fill_cobSchaetzungsphase()
        ' Outside the development environment, errors while filling are skipped so the dialog
        ' still opens. In development they are raised.
        If Not bIstEntwicklungNET() Then
            On Error Resume Next
        End If
        cobSchaetzungsphase.Items.Clear()
        cobSchaetzungsphase.Items.Add(String.Concat("---"))
        collOfPhasenOfcobSchaetzungsphase.Clear()
        collOfPhasenOfcobSchaetzungsphase.Add(0)

        Dim LRetCol As Collection
        Dim s1 As String = ""
        Dim s2 As String = "Phase"
        Dim cKPLPhase As New cBaseKPLPhase
        Dim PhasenNr As Integer
        Dim PhasenbezKunde As String
        Dim PhasenbezStandard As String
        Dim PhasenbezAnzeige As String
        Dim FullDatabaseName As String
        FullDatabaseName = cKPLPhase.FullDatabaseName
        LRetCol = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(FullDatabaseName, GetType(cBaseKPLPhase), s1, s2, Nothing, Nothing)
        For Each KPLPhase As cBaseKPLPhase In LRetCol
            PhasenNr = KPLPhase.Phase
            PhasenbezKunde = KPLPhase.PhasenameKunde
            PhasenbezAnzeige = KPLPhase.PhasenameKunde
            PhasenbezStandard = KPLPhase.PhasenameStandard
            ' The name is translated only when the customer name equals the standard name.
            ' Customer-specific names are shown untranslated before SetLPH2KPLPhasenBez adjusts
            ' them by phase number.
            If PhasenbezStandard = PhasenbezKunde Then
                PhasenbezAnzeige = Trt(PhasenbezKunde)
            End If
            PhasenbezAnzeige = SetLPH2KPLPhasenBez(PhasenbezAnzeige, KPLPhase.Phase)
            ' Each entry reads like "Name (Phase3)", with no space before the number.
            cobSchaetzungsphase.Items.Add(String.Concat(PhasenbezAnzeige, " (Phase", CStr(PhasenNr), ")"))
            collOfPhasenOfcobSchaetzungsphase.Add(KPLPhase.Phase)
        Next
        ' Preselects "---", so Phase stays 0 unless the user chooses a phase.
        cobSchaetzungsphase.SelectedIndex = 0

    End Sub

    Private Sub txtLosNr_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLosNr.KeyPress
        ' Only letters, digits and control keys such as Backspace pass. Any other key is replaced
        ' by ChrW(0), which discards it.
        If Not (Char.IsLetterOrDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.KeyChar = ChrW(0)
        End If
    End Sub

    Private Sub txtBTNr_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBTNr.KeyPress
        ' Same filter as the lot number.
        If Not (Char.IsLetterOrDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.KeyChar = ChrW(0)
        End If
    End Sub
End Class
