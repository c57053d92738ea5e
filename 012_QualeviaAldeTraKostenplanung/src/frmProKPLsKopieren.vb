' Collects the parameters for copying cost estimates from a source project to a target project in
' a modal dialog. The caller assigns ProQuell, which fills the source fields and builds the
' estimate-type list according to the global mode flags. The user then types or picks a target
' project number. On OK the input is validated, the target number, description and chosen estimate
' type are stored, and bOK is set before closing, so the caller should read ProZielNr, ProZielBez
' and QuellSchaetzungsArt only when bOK is True.
Imports Qualevia.Allgemein.DB

Public Class frmProKPLsKopieren

    ''' <summary>
    ''' Stays False unless btnOk_Click passes validation, so Cancel or the window's close button
    ''' leave it False.
    ''' </summary>
    Private _bOK As Boolean = False
    Private _ProQuell As cKoProjekt = Nothing
    Private _QuellSchaetzungsArt As String = ""
    Private _ProZielNr As String = ""
    Private _ProZielBez As String = ""

    Public ReadOnly Property bOK As Boolean
        Get
            bOK = _bOK
        End Get
    End Property

    Public Property ProQuell As cKoProjekt
        Get
            ProQuell = _ProQuell
        End Get
        Set(value As cKoProjekt)
            _ProQuell = value
            txtQuellProNr.Text = _ProQuell.ProNr
            txtQuellProBez.Text = _ProQuell.ProBez
            ' Estimates are loaded only when the collection is empty, so an already loaded project
            ' is not reloaded; a project with no estimates calls Laden again on every assignment.
            If _ProQuell.KoBKBNetCol.Count <= 0 Then
                _ProQuell.Laden()
            End If
            ' The combo is cleared once, then each mode block below adds its own entries; the
            ' flags are checked independently, so more than one block could add items.
            cboQuellSchaetzArt.Items.Clear()
            If GlobalIsKostenplanungOnly Then
                'Schätzungsarten in ComboBox
                cboQuellSchaetzArt.Items.Add(Trt("--- ALLE ---"))
                For Each iKoBKBNet As cKoBKBNet In _ProQuell.KoBKBNetCol
                    'hier gibt es vorerst keine ELE_KPL mehr
                    If Not iKoBKBNet.IsSchaetzungNachELEMENTE Then
                        Dim s As String = cKoKostenGrpHead.GetAnzeigeNameFromName(iKoBKBNet.NachLBoderDIN)
                        If Not cboQuellSchaetzArt.Items.Contains(s) Then
                            cboQuellSchaetzArt.Items.Add(s)
                        End If
                    End If
                Next
                ' Index 0 is the "--- ALLE ---" entry added just above.
                cboQuellSchaetzArt.SelectedIndex = 0
            End If
            If GlobalIsElementeOnly Then
                ' This mode lists only the element display name with no ALLE entry, so index 0
                ' selects it.
                Dim s As String = cKoKostenGrpHead.GetAnzeigeNameFromName(cKoKostenGrpHead.NachElemente)
                If Not cboQuellSchaetzArt.Items.Contains(s) Then
                    cboQuellSchaetzArt.Items.Add(s)
                End If
                cboQuellSchaetzArt.SelectedIndex = 0
            End If
            If GlobalIsELE_KPL_Combi Then
                'Schätzungsarten in ComboBox
                cboQuellSchaetzArt.Items.Add(Trt("--- ALLE ---"))
                ' Unlike the Kostenplanung-only block, element-based estimates are included here.
                For Each iKoBKBNet As cKoBKBNet In _ProQuell.KoBKBNetCol
                    Dim s As String = cKoKostenGrpHead.GetAnzeigeNameFromName(iKoBKBNet.NachLBoderDIN)
                    If Not cboQuellSchaetzArt.Items.Contains(s) Then
                        cboQuellSchaetzArt.Items.Add(s)
                    End If
                Next
                cboQuellSchaetzArt.SelectedIndex = 0
            End If

        End Set
    End Property

    Public Property QuellSchaetzungsArt As String
        Set(value As String)
            _QuellSchaetzungsArt = value
        End Set
        Get
            QuellSchaetzungsArt = _QuellSchaetzungsArt
        End Get
    End Property

    Public Property ProZielNr As String
        Set(value As String)
            _ProZielNr = value
        End Set
        Get
            ProZielNr = _ProZielNr
        End Get
    End Property

    Public Property ProZielBez As String
        Set(value As String)
            _ProZielBez = value
        End Set
        Get
            ProZielBez = _ProZielBez
        End Get
    End Property

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' An empty or blank number shows a message and returns without closing, leaving bOK False.
        If txtZielProNr.Text.Trim = "" Then
            MsgBox(Trt("Ziel-Projektnummer fehlt"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Schätzungen kopieren"))
            txtZielProNr.Focus()
            Return
        Else
            ' Re-checks the whole text because pasted text does not pass through the KeyPress
            ' filter.
            If checkIfProNrOK(txtZielProNr.Text.Trim) = False Then
                MsgBox(Trt("Die Projektnummer enthält ungültige Zeichen!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Schätzungen kopieren"))
                txtZielProNr.Focus()
                Exit Sub
            End If
        End If
        _ProZielNr = txtZielProNr.Text.Trim.Replace(" ", "")   'Remove Any Leerzeichen
        _ProZielBez = txtZielProBez.Text.Trim
        'QuelArt nach Kostenplanung mit Massenkopie
        'z.B. --- ALLE ---
        _QuellSchaetzungsArt = ""
        ' Any entry starting with "---" (the ALLE choice) leaves _QuellSchaetzungsArt as an empty
        ' string; otherwise the display name is stored.
        If Not cboQuellSchaetzArt.Text.StartsWith("---") Then
            _QuellSchaetzungsArt = cboQuellSchaetzArt.Text
        End If
        _bOK = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the project query, shows the rows in frmAuswahl and returns the chosen project loaded
    ''' via Laden, or Nothing when the query finds no rows or RetID is not positive. parAlle True
    ''' lists every project; False lists only projects with at least one BKBNet row, where DISTINCT
    ''' removes duplicates caused by the join.
    ''' </summary>
    Private Function Projektauswahl(parAlle As Boolean, parIDToPositionTo As Integer) As cBaseProjekt
        Dim ProObj As cBaseProjekt = Nothing
        Projektauswahl = ProObj
        Dim lID As Integer = 0
        Dim CollOfHashtable As List(Of Hashtable)
        Dim SelProObj As New cBaseProjekt
        Dim strSQL As String = ""
        If parAlle Then
            '26.05.2022  Alle Projekte anzeigen, die Laut Berechtigung dahin kopiert werden dürfen.
            strSQL = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez FROM [Projekt] ORDER BY [Projekt].[ProNr]"
        Else
            strSQL = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez FROM [Projekt] INNER JOIN [BKBNet] ON [BKBNet].[ProjektID] = [Projekt].[ID] ORDER BY [Projekt].[ProNr]"
        End If
        CollOfHashtable = BPDBEngine.SetUpSELECT(SelProObj.FullDatabaseName, strSQL)
        If CollOfHashtable.Count > 0 Then
            Dim frmObj As New frmAuswahl
            frmObj.typeOfObjects = SelProObj.GetType()
            frmObj.bWithMultilineSelect = False
            frmObj.CollOfHashtable = CollOfHashtable
            '27.05.2022   OriginalProjekt muss von Anfang an angezeigt werden
            frmObj.lIDToPositionTo = parIDToPositionTo 'ok wenn 0
            frmObj.ShowDialog()
            lID = frmObj.RetID
            frmObj.Dispose()
            If lID > 0 Then
                ProObj = New cBaseProjekt
                ProObj.ID = lID
                ProObj.Laden()
            End If
        End If
        Projektauswahl = ProObj
    End Function

    Private Sub btnZielProAuswahl_Click(sender As Object, e As EventArgs) Handles btnZielProAuswahl.Click
        ' Passes the source ID so the list opens on the source project.
        Dim ZielProObj As cBaseProjekt = Projektauswahl(True, _ProQuell.ID)
        If Not ZielProObj Is Nothing Then
            ' Picking the source project itself is ignored, leaving the target fields unchanged.
            If ZielProObj.ID <> _ProQuell.ID Then
                txtZielProNr.Text = ZielProObj.ProNr
                txtZielProBez.Text = ZielProObj.ProBez
            End If
        End If
    End Sub

    Private Sub btnAbbruch_Click(sender As Object, e As EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub

    Private Sub frmProKPLsKopieren_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TransForm(Me, Nothing)
    End Sub

    Private Sub frmProKPLsKopieren_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        txtZielProNr.Focus()
    End Sub

    Private Sub txtZielProNr_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtZielProNr.KeyPress
        ' Letters, digits, '-', '_' and control keys such as Backspace pass; any other key is
        ' replaced by ChrW(0), which suppresses it.
        If Not Char.IsLetterOrDigit(e.KeyChar) AndAlso e.KeyChar <> "-"c AndAlso e.KeyChar <> "_"c AndAlso Not Char.IsControl(e.KeyChar) Then
            e.KeyChar = ChrW(0)
        End If
    End Sub

    ''' <summary>
    ''' Applies the same character rule as the key filter and also rejects a double underscore.
    ''' Examples: "A-1_2" passes, "A 1" fails on the space, "A__1" fails on "__".
    ''' </summary>
    Private Function checkIfProNrOK(parProNr As String) As Boolean
        checkIfProNrOK = True
        'Keine Leerzeichen, keine " etc 
        For Each c As Char In parProNr
            If Not Char.IsLetterOrDigit(c) AndAlso c <> "-"c AndAlso c <> "_"c AndAlso Not Char.IsControl(c) Then
                checkIfProNrOK = False
                Exit For
            End If
        Next
        If checkIfProNrOK Then
            If parProNr.Contains("__") Then
                checkIfProNrOK = False
            End If
        End If
    End Function
End Class
