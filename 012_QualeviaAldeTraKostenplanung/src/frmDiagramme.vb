''' <summary>
''' Builds a chart of estimated amounts for the current estimate, grouped by Los, Bauteil, KG/LB at
''' a chosen DIN hierarchy level, or by position/element. Assigning SchaetzungAktuell raises a
''' private event whose handler resets every filter and enables only the groupings the estimate
''' supports; assigning Nothing closes a visible dialog. The Los, Bauteil and KG/LB buttons open
''' frmAuswahl to narrow a grouping and keep the choice in the text boxes, with IDs in Tag and
''' numbers in Text; a new Los choice clears the Bauteil choice. On OK the chosen grouping walks the
''' estimate's detail tree into an off-screen grid, and that grid is handed to a late-bound chart
''' object as its data before the dialog closes.
''' </summary>
Public Class frmDiagramme

    ''' <summary>
    ''' Backing field of SchaetzungAktuell. It is written through the property so that
    ''' SchaetzungAktuellChanged fires; every handler below reads the estimate from here.
    ''' </summary>
    Private mvarSchaetzungAktuell As cKoBKBNet = Nothing

    ''' <summary>
    ''' Grouping chosen in btnOk_Click from the checked radio button; the numeric values are only
    ''' used to pick the Select Case branch.
    ''' </summary>
    Private Enum What
        wLOS = 1
        wBT = 2
        wKG = 3
        wPOS = 4
    End Enum

    ''' <summary>
    ''' Raised only by the SchaetzungAktuell setter and handled by this form itself, so the reset
    ''' code runs whenever another estimate is assigned.
    ''' </summary>
    Private Event SchaetzungAktuellChanged()
    Public Property SchaetzungAktuell() As cKoBKBNet
        Get
            SchaetzungAktuell = mvarSchaetzungAktuell
        End Get
        Set(ByVal Value As cKoBKBNet)
            ' The event fires when going from Nothing to an estimate, or when the old estimate is
            ' not Equal to the new one. Nothing to Nothing and re-assigning an Equal estimate
            ' raise nothing.
            Dim hasChanged As Boolean = False

            If mvarSchaetzungAktuell Is Nothing AndAlso Value IsNot Nothing Then
                hasChanged = True
            End If
            If mvarSchaetzungAktuell IsNot Nothing AndAlso Not mvarSchaetzungAktuell.Equals(Value) Then
                hasChanged = True
            End If

            ' Stored before the event is raised, so the handler already sees the new value.
            mvarSchaetzungAktuell = Value
            If hasChanged Then
                RaiseEvent SchaetzungAktuellChanged()
            End If
        End Set
    End Property

    Private Sub frmDiagramme_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TransForm(Me, Nothing)
    End Sub

    Private Sub frmDiagramme_SchaetzungAktuellChanged() Handles Me.SchaetzungAktuellChanged
        ' An estimate set to Nothing closes a dialog that is showing; before the dialog is shown
        ' there is nothing to close, so the handler just returns.
        If mvarSchaetzungAktuell Is Nothing Then
            If Me.Visible Then
                Me.Close()
            End If
            Exit Sub
        End If

        ' Each new estimate starts with no Los or Bauteil restriction: the Text shows the "ALLE"
        ' value from Trt and the Tag ID list is empty. txtKGLB.Tag is not cleared here, but
        ' btnOk_Click reads the KG/LB filter from Text only.
        With mvarSchaetzungAktuell
            txtLos.Text = Trt("ALLE")
            txtLos.Tag = ""
            txtBT.Text = Trt("ALLE")
            txtBT.Tag = ""
            txtKGLB.Text = Trt("ALLE")
            txtPosEle.Text = Trt("ALLE")

            ' Set once the Los or Bauteil radio has been checked, so that the KG/LB and position
            ' radios are checked only as a fallback when neither coarser level exists.
            Dim mindestensEinRadioCheckedWerden As Boolean = False

            If .HasLos = True Then
                rabLos.Enabled = True
                rabLos.Checked = True
                mindestensEinRadioCheckedWerden = True
            Else
                rabLos.Checked = False
                rabLos.Enabled = False
                ' A button disabled here stays disabled, because setAuswahlBtnEnabled enables a
                ' coarser button only when its radio button is enabled.
                btnLos.Enabled = False
            End If

            If .HasBauteil = True Then
                rabBT.Enabled = True
                rabBT.Checked = True
                mindestensEinRadioCheckedWerden = True
            Else
                rabBT.Checked = False
                rabBT.Enabled = False
                btnBT.Enabled = False
            End If

            ' For an element-based estimate there is no KG/LB grouping: the combo is emptied, so
            ' SelectedIndex becomes -1, and the last radio button is relabelled as the element
            ' level.
            If .IsSchaetzungNachELEMENTE = True Then
                rabKGLB.Enabled = False
                txtKGLB.Enabled = False
                cboKGLB.Items.Clear()
                cboKGLB.Text = ""
                cboKGLB.Enabled = False
                btnKGLB.Enabled = False

                rabPosEle.Text = Trt("Elementebene")
                If mindestensEinRadioCheckedWerden = False Then
                    rabPosEle.Checked = True
                End If
            Else
                ' Copy of the flag that also turns true when the KG/LB radio is checked below, so
                ' the position radio is checked only when no other grouping was.
                Dim schonChecked As Boolean = mindestensEinRadioCheckedWerden
                fillComboBoxKGLB()
                ' An empty combo means GetMaxDINHierarchie returned less than 1, so there is no
                ' level to group by and KG/LB grouping, including the cumulation check box, is
                ' switched off.
                If cboKGLB.Items.Count = 0 Then
                    rabKGLB.Enabled = False
                    txtKGLB.Enabled = False
                    cboKGLB.Items.Clear()
                    cboKGLB.Text = ""
                    cboKGLB.Enabled = False
                    btnKGLB.Enabled = False
                    chkKumuliertUeberLoseBzwBTs.Enabled = False
                Else
                    rabKGLB.Enabled = True
                    txtKGLB.Enabled = True
                    cboKGLB.Enabled = True
                    chkKumuliertUeberLoseBzwBTs.Enabled = True
                    ' Selecting the first level raises SelectedIndexChanged, which resets txtKGLB
                    ' to the "ALLE" text.
                    cboKGLB.SelectedIndex = 0
                    If mindestensEinRadioCheckedWerden = False Then
                        rabKGLB.Checked = True
                        schonChecked = True
                    End If
                End If

                rabPosEle.Text = Trt("Positionsebene")
                If schonChecked = False Then
                    rabPosEle.Checked = True
                End If
            End If
            ' Brings the choice buttons in line once all Checked and Enabled states above are
            ' final.
            setAuswahlBtnEnabled()
        End With
    End Sub

    Private Sub fillComboBoxKGLB()
        With cboKGLB
            .Items.Clear()
            ' Entry i-1 stands for DIN hierarchy level i, which is why other code turns
            ' SelectedIndex + 1 into the level. With a maximum of 3 the combo reads "1.
            ' Hierarchie" to "3. Hierarchie", and index 1 means level 2.
            For i As Integer = 1 To mvarSchaetzungAktuell.GetMaxDINHierarchie
                Dim text As String
                text = i.ToString & ". Hierarchie"
                .Items.Add(text)
            Next
        End With
    End Sub

    Private Sub btnLos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLos.Click
        ' Lose are keyed "I" & ID so that each ID returned by the dialog can be looked up with the
        ' same prefix. Two details with the same ID would make Collection.Add throw.
        Dim colLos As New Collection

        colLos.Clear()
        For Each det As cKoBKBNetDetail In SchaetzungAktuell.KoBKBNetDetailCol.Values
            ' Details with an ID of 0 or below are not offered.
            If det.ID > 0 Then
                If det.Kennung = "LOSNR" Then
                    colLos.Add(det, "I" & det.ID)
                End If
            End If
        Next det

        ' When the estimate has no Los detail, no dialog opens and the current selection stays as
        ' it is.
        If colLos.Count > 0 Then
            Dim frm As New frmAuswahl
            frm.typeOfObjects = GetType(cKoBKBNetDetail)
            frm.CollOfSingleDBObjects = colLos
            frm.bWithMultilineSelect = True
            frm.Text = Trt("Lose auswählen")
            frm.ShowDialog()
            ' Tag takes the dialog's comma-separated RetIDs at once; RetID greater than 0 is what
            ' counts as a choice having been made.
            txtLos.Tag = frm.RetIDs
            If frm.RetID > 0 Then
                txtLos.Text = ""
                ' Each returned ID is turned back into its Los number, e.g. IDs "12,15" with
                ' numbers 1 and 2 give "1, 2, ".
                For Each cID As String In txtLos.Tag.ToString.Split(New Char() {CChar(",")})
                    txtLos.Text = txtLos.Text & DirectCast(colLos("I" & cID), cKoBKBNetDetail).Nr & ", "
                Next
            Else
                txtLos.Text = Trt("ALLE")
                txtLos.Tag = ""
            End If
            frm.Dispose()
            ' Trim and then drop the trailing comma: "1, 2, " becomes "1, 2,", then "1, 2".
            txtLos.Text = txtLos.Text.Trim
            If txtLos.Text.EndsWith(",") Then txtLos.Text = txtLos.Text.Substring(0, txtLos.Text.Length - 1)

            ' The Bauteil choice is cleared after any Los dialog, since earlier Bauteile may not
            ' belong to the new Lose.
            txtBT.Text = Trt("ALLE")
            txtBT.Tag = ""
        End If
    End Sub

    Private Sub btnBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBT.Click
        Dim colBT As New Collection

        colBT.Clear()
        For Each det As cKoBKBNetDetail In SchaetzungAktuell.KoBKBNetDetailCol.Values
            If det.ID > 0 Then
                If det.Kennung = "BAUNR" Then
                    Dim addIt As Boolean = False
                    ' Filter nach Los(-en)
                    If txtLos.Text = Trt("ALLE") Then
                        addIt = True
                    Else
                        ' The filter uses the Los numbers shown in txtLos.Text, not the IDs in
                        ' Tag. The ";" appended to the path makes the last segment end like the
                        ' others, and matching "LOSNR__<nr>;" as a whole segment stops Los 1 from
                        ' matching Los 12. Example: path "LOSNR__2;BAUNR__5" with txtLos "1, 2"
                        ' matches at "LOSNR__2;".
                        Dim curDetPfad As String = det.Pfad & ";"
                        For Each curLos As String In txtLos.Text.Split(","c)
                            If curDetPfad.Contains("LOSNR__" & curLos.Trim & ";") Then
                                addIt = True
                                Exit For
                            End If
                        Next curLos
                    End If
                    If addIt Then
                        colBT.Add(det, "I" & det.ID)
                    End If
                End If
            End If
        Next det

        ' No matching Bauteil means no dialog and no change to either selection.
        If colBT.Count > 0 Then
            Dim frm As New frmAuswahl
            frm.typeOfObjects = GetType(cKoBKBNetDetail)
            frm.CollOfSingleDBObjects = colBT
            frm.bWithMultilineSelect = True
            frm.Text = Trt("Bauteile auswählen")
            frm.ShowDialog()
            ' Same protocol as the Los dialog: comma-separated IDs in Tag, RetID greater than 0
            ' for a made choice.
            txtBT.Tag = frm.RetIDs
            If frm.RetID > 0 Then
                txtBT.Text = ""
                ' alle selektierten BTs durchgehen und
                ' * die zugehörigen Lose übernehmen, falls bisher alle Lose gewählt sind
                ' * die Losnr der Bauteilnr voranstellen
                Dim myLosIDTemp As New Collection
                For Each cDetID As String In txtBT.Tag.ToString.Split(New Char() {CChar(",")})
                    Dim det As cKoBKBNetDetail
                    ' The Bauteil detail is taken from colBT by the same "I" & ID key it was
                    ' stored under.
                    det = colBT("I" & cDetID)
                    Dim LosNr As String
                    ' Only when no Los is restricted are the parent Lose of the chosen Bauteile
                    ' collected, each Los once thanks to the keyed Contains check.
                    If txtLos.Text = Trt("ALLE") Then
                        Dim myLosDet As cKoBKBNetDetail = Nothing
                        myLosDet = det.KoBKBNetParent.GetParent(det)
                        If myLosDet.Kennung = "LOSNR" AndAlso Not myLosIDTemp.Contains("I" & myLosDet.ID) Then
                            myLosIDTemp.Add(myLosDet, "I" & myLosDet.ID)
                        End If
                    End If
                    LosNr = ""
                    ' Extracts the Los number from the path; the appended ";" ensures IndexOf
                    ' finds an end. Example: "LOSNR__2;BAUNR__5;" gives "2;BAUNR__5;" after the
                    ' prefix, then "2".
                    LosNr = det.Pfad & ";"
                    If LosNr.Contains("LOSNR__") Then
                        Dim idx As Integer
                        idx = LosNr.IndexOf("LOSNR__")
                        ' 7 is the length of "LOSNR__".
                        LosNr = LosNr.Substring(idx + 7)
                        idx = LosNr.IndexOf(";"c)
                        LosNr = LosNr.Substring(0, idx)
                    Else
                        LosNr = ""
                    End If
                    ' Bauteile under a Los are shown as "Los.Bauteil", e.g. "2.5"; without a Los
                    ' in the path only the Bauteil number appears.
                    If LosNr = "" Then
                        txtBT.Text = txtBT.Text & DirectCast(colBT("I" & cDetID), cKoBKBNetDetail).Nr & ", "
                    Else
                        txtBT.Text = txtBT.Text & LosNr & "." & DirectCast(colBT("I" & cDetID), cKoBKBNetDetail).Nr & ", "
                    End If
                Next
                ' The "ALLE" Los selection is replaced by the Lose of the chosen Bauteile, with
                ' Text and Tag built in the same order, e.g. Text "1, 2" and Tag "4,7" after the
                ' trailing separators are cut.
                If myLosIDTemp.Count > 0 Then
                    txtLos.Text = ""
                    txtLos.Tag = ""
                    For Each myLosDet As cKoBKBNetDetail In myLosIDTemp
                        txtLos.Text = txtLos.Text & myLosDet.Nr & ", "
                        txtLos.Tag = txtLos.Tag.ToString & myLosDet.ID.ToString & ","
                    Next
                    txtLos.Text = txtLos.Text.Trim
                    If txtLos.Text.EndsWith(",") Then txtLos.Text = txtLos.Text.Substring(0, txtLos.Text.Length - 1)
                    If txtLos.Tag.ToString.EndsWith(",") Then txtLos.Tag = txtLos.Tag.ToString.Substring(0, txtLos.Tag.ToString.Length - 1)
                End If
            Else
                txtBT.Text = Trt("ALLE")
            End If
            frm.Dispose()
            txtBT.Text = txtBT.Text.Trim
            If txtBT.Text.EndsWith(",") Then txtBT.Text = txtBT.Text.Substring(0, txtBT.Text.Length - 1)
        End If
    End Sub

    Private Sub btnKGLB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKGLB.Click

        Dim colKGLB As New Collection

        ' The KG/LB catalogue is loaded under the name held in NachLBoderDIN; an ID of 0 or below
        ' after Laden ends the click without a dialog.
        Dim colKGLBStrukElem As cKoKostenGrpHead = Nothing
        If colKGLBStrukElem Is Nothing Then
            colKGLBStrukElem = New cKoKostenGrpHead
            colKGLBStrukElem.Name = mvarSchaetzungAktuell.NachLBoderDIN
            colKGLBStrukElem.Laden()
            If colKGLBStrukElem.ID <= 0 Then Exit Sub
        End If
        ' Combo index 0 stands for hierarchy level 1.
        Dim neueHierstufe As Integer = cboKGLB.SelectedIndex + 1

        colKGLB.Clear()
        ' A catalogue entry is offered only when the estimate holds a DINNR detail with the same
        ' number at the chosen level. The inner loop runs over all details for each catalogue
        ' entry.
        For Each kglbElem As cKoKostenGrpDetail In colKGLBStrukElem.KoKostenGrpDetailCol
            Dim DINNRExistiertInAktuellerSchaetzung As Boolean = False
            For Each det As cKoBKBNetDetail In SchaetzungAktuell.KoBKBNetDetailCol.Values
                If det.ID > 0 Then
                    If det.Kennung = "DINNR" AndAlso kglbElem.DINNummer = det.Nr AndAlso det.DINNRHierarchie = neueHierstufe Then
                        DINNRExistiertInAktuellerSchaetzung = True
                        Exit For
                    End If
                End If
            Next det
            If DINNRExistiertInAktuellerSchaetzung Then
                colKGLB.Add(kglbElem, "I" & kglbElem.ID)
            End If
        Next

        If colKGLB.Count > 0 Then
            Dim frm As New frmAuswahl
            frm.typeOfObjects = GetType(cKoKostenGrpDetail)
            frm.CollOfSingleDBObjects = colKGLB
            frm.bWithMultilineSelect = True
            frm.Text = Trt("KGs/LBs auswählen")
            frm.ShowDialog()
            ' The Tag gets the catalogue IDs, but btnOk_Click filters on the DIN numbers written
            ' to Text below, so the Text format is what matters later.
            txtKGLB.Tag = frm.RetIDs
            If frm.RetID > 0 Then
                txtKGLB.Text = ""
                For Each cID As String In txtKGLB.Tag.ToString.Split(New Char() {CChar(",")})
                    Dim elem As cKoKostenGrpDetail
                    elem = DirectCast(colKGLB("I" & cID), cKoKostenGrpDetail)
                    ' Text becomes e.g. "300, 400"; btnOk_Click strips the spaces and matches
                    ' these numbers against the Nr of KG/LB nodes.
                    txtKGLB.Text = txtKGLB.Text & elem.DINNummer & ", "
                Next
            Else
                txtKGLB.Text = Trt("ALLE")
            End If
            frm.Dispose()
            txtKGLB.Text = txtKGLB.Text.Trim
            If txtKGLB.Text.EndsWith(",") Then txtKGLB.Text = txtKGLB.Text.Substring(0, txtKGLB.Text.Length - 1)
        End If
    End Sub

    Private Sub cboKGLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboKGLB.SelectedIndexChanged
        ' A KG/LB choice belongs to one hierarchy level, so switching levels drops it.
        txtKGLB.Text = Trt("ALLE")
    End Sub


    Private Sub rabXXX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rabLos.CheckedChanged, rabBT.CheckedChanged, rabKGLB.CheckedChanged, rabPosEle.CheckedChanged
        ' CheckedChanged fires both for the radio button that loses Checked and the one that gains
        ' it; running setAuswahlBtnEnabled twice gives the same result.
        setAuswahlBtnEnabled()
    End Sub

    ''' <summary>
    ''' The checked radio button enables its own choice button and those of coarser levels whose
    ''' radio is enabled, and disables the finer ones. Without a checked radio button nothing
    ''' changes.
    ''' </summary>
    Private Sub setAuswahlBtnEnabled()
        If rabLos.Checked Then
            btnLos.Enabled = True
            btnBT.Enabled = False
            btnKGLB.Enabled = False
            btnPosEle.Enabled = False
        End If

        If rabBT.Checked Then
            If rabLos.Enabled Then btnLos.Enabled = True
            btnBT.Enabled = True
            btnKGLB.Enabled = False
            btnPosEle.Enabled = False
        End If

        If rabKGLB.Checked Then
            If rabLos.Enabled Then btnLos.Enabled = True
            If rabBT.Enabled Then btnBT.Enabled = True
            btnKGLB.Enabled = True
            btnPosEle.Enabled = False
        End If

        If rabPosEle.Checked Then
            If rabLos.Enabled Then btnLos.Enabled = True
            If rabBT.Enabled Then btnBT.Enabled = True
            If rabKGLB.Enabled Then btnKGLB.Enabled = True
            ' btnPosEle is disabled only by the other branches of this method.
            btnPosEle.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Ends the dialog; the instance and its settings stay, as ShowDialog keeps a closed form.
    ''' </summary>
    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Defaults to the position grouping; each later check overrides the earlier ones, so the
        ' last checked radio in the order Los, BT, KG/LB, position decides.
        Dim auswahl As What = What.wPOS
        If rabLos.Checked Then
            auswahl = What.wLOS
        End If
        If rabBT.Checked Then
            auswahl = What.wBT
        End If
        If rabKGLB.Checked Then
            auswahl = What.wKG
        End If
        If rabPosEle.Checked Then
            auswahl = What.wPOS
        End If

        Dim bpChart As Object = Nothing
        Dim bpflex As AxVSFlex7DAO.AxVSFlexGrid = Nothing

        Try
            Dim myErg As String = ""
            ' The title names the project number and the estimate, as a "Kalkulation" for
            ' element-based estimates and otherwise with the display name of the catalogue given
            ' by NachLBoderDIN.
            Dim diagTitle As String = Trt("Projekt") & ": " & mvarSchaetzungAktuell.KoProjektParent.ProNr
            If mvarSchaetzungAktuell.IsSchaetzungNachELEMENTE Then
                diagTitle = diagTitle & "  /  " & Trt("Kalkulation") & ": " & mvarSchaetzungAktuell.Bezeichnung
            Else
                diagTitle = diagTitle & "  /  " & Trt("Schätzung") & " " & Trt("nach") & " '" & cKoKostenGrpHead.GetAnzeigeNameFromName(mvarSchaetzungAktuell.NachLBoderDIN) & "': " & mvarSchaetzungAktuell.Bezeichnung
            End If

            Dim achseX As String = ""
            Dim achseY As String = Trt("Betrag in") & " " & mvarSchaetzungAktuell.Waehrung.ToString

            ' The grid is created in code only as the data source for the chart, put on the form
            ' outside its visible area and taken off again in Finally.
            bpflex = New AxVSFlex7DAO.AxVSFlexGrid
            Me.Controls.Add(bpflex)
            bpflex.Width = 100
            bpflex.Height = 100
            bpflex.Top = -200
            bpflex.Left = -200
            ' Resetting to 0 rows and columns clears any content before the 1x3 layout: row 0 is
            ' the header, column 0 is fixed, column 1 holds the label and column 2 the value.
            bpflex.Rows = 0
            bpflex.Cols = 0
            bpflex.Rows = 1
            bpflex.Cols = 3
            bpflex.FixedRows = 1
            bpflex.FixedCols = 1
            bpflex.set_TextMatrix(bpflex.FixedRows - 1, bpflex.FixedCols, Trt("Bezeichnung"))
            bpflex.set_ColDataType(bpflex.FixedCols, VSFlex7DAO.DataTypeSettings.flexDTString)
            bpflex.set_TextMatrix(bpflex.FixedRows - 1, bpflex.FixedCols + 1, Trt("Schätzwert"))
            bpflex.set_ColDataType(bpflex.FixedCols + 1, VSFlex7DAO.DataTypeSettings.flexDTDecimal)

            ' Created by ProgID and held as Object, so every bpChart member below is bound at run
            ' time.
            bpChart = CreateObject("bp_Chart.bp_ChartCls")

            ' A Tag never set is Nothing; replacing it with an empty string keeps the ToString
            ' calls below from failing.
            If txtLos.Tag Is Nothing Then txtLos.Tag = ""
            If txtBT.Tag Is Nothing Then txtBT.Tag = ""
            Dim gesamtBetrag As Decimal = 0@
            Me.Cursor = Cursors.WaitCursor
            Select Case auswahl
                Case What.wLOS
                    achseX = Trt("Lose")

                    myErg = Trt("Lose") & ": "
                    Dim losIDs As String
                    ' Wrapping the ID list in commas lets each ID be matched as ",<id>,": Tag
                    ' "12,15" gives ",12,15,", which contains ",15," but not ",1,". An empty Tag
                    ' gives ",," and means no restriction.
                    losIDs = "," & txtLos.Tag.ToString & ","
                    If losIDs = ",," Then
                        losIDs = ""
                        myErg = myErg & Trt("alle") & "; "
                    Else
                        myErg = myErg & txtLos.Text & "; "
                    End If

                    With bpflex
                        ' Lose are the direct children of the tree's first root node; nodes whose
                        ' Tag is not a detail are skipped.
                        For Each tn As TreeNode In mvarSchaetzungAktuell.TvDetailTree.Nodes(0).Nodes
                            Dim det As cKoBKBNetDetail = DirectCast(tn.Tag, cKoBKBNetDetail)
                            If det IsNot Nothing Then
                                If det.DetailIsLOS Then
                                    If losIDs <> "" Then
                                        Dim tmp As String
                                        tmp = "," & det.ID.ToString & ","
                                        If Not losIDs.Contains(tmp) Then
                                            Continue For
                                        End If
                                    End If

                                    ' Each kept item adds one row at the end and writes into the
                                    ' new last row, Rows - 1.
                                    .Rows = .Rows + 1
                                    Dim losNr As String
                                    losNr = det.Bezeichnung & " (" & det.Nr & ")"
                                    .set_TextMatrix(.Rows - 1, bpflex.FixedCols, losNr)
                                    Dim losWert As Decimal = det.GPSchaetz
                                    ' The format groups thousands and keeps two decimals, so
                                    ' 1234567.5 becomes "1,234,567.50" with the separators of the
                                    ' current culture. The total adds the unrounded Decimal
                                    ' values.
                                    Dim strLosWert As String = losWert.ToString("#,###,###,##0.00")
                                    .set_TextMatrix(.Rows - 1, bpflex.FixedCols + 1, strLosWert)

                                    gesamtBetrag += det.GPSchaetz
                                End If
                            End If
                        Next tn
                    End With

                    ' A total of zero leaves the amount out of the footer text.
                    If gesamtBetrag <> 0@ Then
                        myErg = myErg & Trt("Gesamtbetrag: ") & gesamtBetrag.ToString("#,###,###,##0.00") & " " & mvarSchaetzungAktuell.Waehrung.ToString
                    End If
                Case What.wBT
                    achseX = Trt("Bauteile")

                    myErg = ""
                    Dim losIDs As String
                    losIDs = "," & txtLos.Tag.ToString & ","
                    If losIDs = ",," Then
                        losIDs = ""
                        myErg = myErg & ""
                    Else
                        myErg = myErg & Trt("Lose") & ": " & txtLos.Text & "; "
                    End If
                    Dim btIDs As String
                    btIDs = "," & txtBT.Tag.ToString & ","
                    If btIDs = ",," Then
                        btIDs = ""
                        myErg = myErg & Trt("Bauteile") & ": " & Trt("alle") & "; "
                    Else
                        myErg = myErg & Trt("Bauteile") & ": " & txtBT.Text & "; "
                    End If

                    With bpflex
                        ' With Lose the Bauteile are looked for only as children of the kept Los
                        ' nodes, and labels show "Los.Bauteil"; a Bauteil under a Los outside the
                        ' Los filter never appears.
                        If mvarSchaetzungAktuell.HasLos Then
                            For Each tn As TreeNode In mvarSchaetzungAktuell.TvDetailTree.Nodes(0).Nodes
                                Dim det As cKoBKBNetDetail = DirectCast(tn.Tag, cKoBKBNetDetail)
                                If det IsNot Nothing Then
                                    If det.DetailIsLOS Then
                                        If losIDs <> "" Then
                                            Dim tmp As String
                                            tmp = "," & det.ID.ToString & ","
                                            If Not losIDs.Contains(tmp) Then
                                                Continue For
                                            End If
                                        End If

                                        For Each tn2 As TreeNode In tn.Nodes
                                            Dim det2 As cKoBKBNetDetail = DirectCast(tn2.Tag, cKoBKBNetDetail)
                                            If det2 IsNot Nothing Then
                                                If det2.DetailIsBAUTEIL Then
                                                    If btIDs <> "" Then
                                                        Dim tmp As String
                                                        tmp = "," & det2.ID.ToString & ","
                                                        If Not btIDs.Contains(tmp) Then
                                                            Continue For
                                                        End If
                                                    End If

                                                    .Rows = .Rows + 1
                                                    Dim btNr As String
                                                    btNr = det2.Bezeichnung & " (" & det.Nr & "." & det2.Nr & ")"
                                                    .set_TextMatrix(.Rows - 1, bpflex.FixedCols, btNr)
                                                    Dim baupWert As Decimal = det2.GPSchaetz
                                                    Dim strBaupWert As String = baupWert.ToString("#,###,###,##0.00")
                                                    .set_TextMatrix(.Rows - 1, bpflex.FixedCols + 1, strBaupWert)

                                                    gesamtBetrag += det2.GPSchaetz
                                                End If
                                            End If
                                        Next tn2
                                    End If
                                End If
                            Next tn
                        Else
                            ' Without Lose the Bauteile are direct children of the root node.
                            For Each tn As TreeNode In mvarSchaetzungAktuell.TvDetailTree.Nodes(0).Nodes
                                Dim det As cKoBKBNetDetail = DirectCast(tn.Tag, cKoBKBNetDetail)
                                If det IsNot Nothing Then
                                    If det.DetailIsBAUTEIL Then
                                        If btIDs <> "" Then
                                            Dim tmp As String
                                            tmp = "," & det.ID.ToString & ","
                                            If Not btIDs.Contains(tmp) Then
                                                Continue For
                                            End If
                                        End If

                                        .Rows = .Rows + 1
                                        Dim btNr As String
                                        btNr = det.Bezeichnung & " (" & det.Nr & ")"
                                        .set_TextMatrix(.Rows - 1, bpflex.FixedCols, btNr)
                                        Dim baupWert As Decimal = det.GPSchaetz
                                        Dim strBaupWert As String = baupWert.ToString("#,###,###,##0.00")
                                        .set_TextMatrix(.Rows - 1, bpflex.FixedCols + 1, strBaupWert)

                                        gesamtBetrag += det.GPSchaetz
                                    End If
                                End If
                            Next tn
                        End If
                    End With

                    If gesamtBetrag <> 0@ Then
                        myErg = myErg & Trt("Gesamtbetrag: ") & gesamtBetrag.ToString("#,###,###,##0.00") & " " & mvarSchaetzungAktuell.Waehrung.ToString
                    End If
                Case What.wKG
                    achseX = Trt("KG/LB")

                    myErg = ""
                    Dim losIDs As String
                    losIDs = "," & txtLos.Tag.ToString & ","
                    If losIDs = ",," Then
                        losIDs = ""
                        myErg = myErg & ""
                    Else
                        myErg = myErg & Trt("Lose") & ": " & txtLos.Text & "; "
                    End If
                    Dim btIDs As String
                    btIDs = "," & txtBT.Tag.ToString & ","
                    If btIDs = ",," Then
                        btIDs = ""
                        myErg = myErg & Trt("Bauteile") & ": " & Trt("alle") & "; "
                    Else
                        myErg = myErg & Trt("Bauteile") & ": " & txtBT.Text & "; "
                    End If
                    ' The KG/LB filter comes from the DIN numbers in the Text: "300, 400" becomes
                    ' ",300,400,", and the "ALLE" text becomes an empty filter.
                    Dim kglbNrs As String = txtKGLB.Text
                    If kglbNrs = Trt("ALLE") Then kglbNrs = ""
                    kglbNrs = "," & kglbNrs.Replace(" ", "") & ","
                    If kglbNrs = ",," Then
                        kglbNrs = ""
                        myErg = myErg & Trt("KGs/LBs") & ": " & Trt("alle") & "; "
                    Else
                        myErg = myErg & Trt("KGs/LBs") & ": " & txtKGLB.Text & "; "
                    End If
                    ' In element-based estimates the combo is empty, so SelectedIndex -1 gives
                    ' level 0 here.
                    Dim kglbDINNRHierstufe As Integer = cboKGLB.SelectedIndex + 1

                    ' The nodes passed to addDINNRs depend on the tree shape: Bauteile under Lose,
                    ' Lose alone, Bauteile alone, or the root node when neither exists. Los and
                    ' Bauteil filters are applied before the call.
                    If mvarSchaetzungAktuell.HasLos AndAlso mvarSchaetzungAktuell.HasBauteil Then
                        For Each tn As TreeNode In mvarSchaetzungAktuell.TvDetailTree.Nodes(0).Nodes
                            Dim det As cKoBKBNetDetail = DirectCast(tn.Tag, cKoBKBNetDetail)
                            If det IsNot Nothing Then
                                If det.DetailIsLOS Then
                                    If losIDs <> "" Then
                                        Dim tmp As String
                                        tmp = "," & det.ID.ToString & ","
                                        If Not losIDs.Contains(tmp) Then
                                            Continue For
                                        End If
                                    End If

                                    For Each tn2 As TreeNode In tn.Nodes
                                        Dim det2 As cKoBKBNetDetail = DirectCast(tn2.Tag, cKoBKBNetDetail)
                                        If det2 IsNot Nothing Then
                                            If det2.DetailIsBAUTEIL Then
                                                If btIDs <> "" Then
                                                    Dim tmp As String
                                                    tmp = "," & det2.ID.ToString & ","
                                                    If Not btIDs.Contains(tmp) Then
                                                        Continue For
                                                    End If
                                                End If

                                                addDINNRs(tn2, bpflex, kglbNrs, kglbDINNRHierstufe, gesamtBetrag)
                                            End If
                                        End If
                                    Next tn2
                                End If
                            End If
                        Next tn
                    ElseIf mvarSchaetzungAktuell.HasLos Then
                        For Each tn As TreeNode In mvarSchaetzungAktuell.TvDetailTree.Nodes(0).Nodes
                            Dim det As cKoBKBNetDetail = DirectCast(tn.Tag, cKoBKBNetDetail)
                            If det IsNot Nothing Then
                                If det.DetailIsLOS Then
                                    If losIDs <> "" Then
                                        Dim tmp As String
                                        tmp = "," & det.ID.ToString & ","
                                        If Not losIDs.Contains(tmp) Then
                                            Continue For
                                        End If
                                    End If

                                    addDINNRs(tn, bpflex, kglbNrs, kglbDINNRHierstufe, gesamtBetrag)
                                End If
                            End If
                        Next tn
                    ElseIf mvarSchaetzungAktuell.HasBauteil Then
                        For Each tn As TreeNode In mvarSchaetzungAktuell.TvDetailTree.Nodes(0).Nodes
                            Dim det As cKoBKBNetDetail = DirectCast(tn.Tag, cKoBKBNetDetail)
                            If det IsNot Nothing Then
                                If det.DetailIsBAUTEIL Then
                                    If btIDs <> "" Then
                                        Dim tmp As String
                                        tmp = "," & det.ID.ToString & ","
                                        If Not btIDs.Contains(tmp) Then
                                            Continue For
                                        End If
                                    End If

                                    addDINNRs(tn, bpflex, kglbNrs, kglbDINNRHierstufe, gesamtBetrag)
                                End If
                            End If
                        Next tn
                    Else
                        ' nach Element-/Positionsebene
                        addDINNRs(mvarSchaetzungAktuell.TvDetailTree.Nodes(0), bpflex, kglbNrs, kglbDINNRHierstufe, gesamtBetrag)
                    End If

                    If gesamtBetrag <> 0@ Then
                        myErg = myErg & Trt("Gesamtbetrag: ") & gesamtBetrag.ToString("#,###,###,##0.00") & " " & mvarSchaetzungAktuell.Waehrung.ToString
                    End If
                Case What.wPOS
                    achseX = Trt("Position/Element")

                    myErg = ""
                    Dim losIDs As String
                    losIDs = "," & txtLos.Tag.ToString & ","
                    If losIDs = ",," Then
                        losIDs = ""
                        myErg = myErg & ""
                    Else
                        myErg = myErg & Trt("Lose") & ": " & txtLos.Text & "; "
                    End If
                    Dim btIDs As String
                    btIDs = "," & txtBT.Tag.ToString & ","
                    If btIDs = ",," Then
                        btIDs = ""
                        myErg = myErg & Trt("Bauteile") & ": " & Trt("alle") & "; "
                    Else
                        myErg = myErg & Trt("Bauteile") & ": " & txtBT.Text & "; "
                    End If
                    Dim kglbNrs As String = txtKGLB.Text
                    If kglbNrs = Trt("ALLE") Then kglbNrs = ""
                    kglbNrs = "," & kglbNrs.Replace(" ", "") & ","
                    If kglbNrs = ",," Then
                        kglbNrs = ""
                        myErg = myErg & Trt("KGs/LBs") & ": " & Trt("alle") & "; "
                    Else
                        myErg = myErg & Trt("KGs/LBs") & ": " & txtKGLB.Text & "; "
                    End If
                    Dim kglbDINNRHierstufe As Integer = cboKGLB.SelectedIndex + 1

                    ' Starts at the root node; addPosAndEle applies the Los, Bauteil and KG/LB
                    ' filters itself while it walks down.
                    addPosAndEle(SchaetzungAktuell.TvDetailTree.Nodes(0), bpflex, losIDs, btIDs, kglbNrs, kglbDINNRHierstufe, gesamtBetrag)

                    If gesamtBetrag <> 0@ Then
                        myErg = myErg & Trt("Gesamtbetrag: ") & gesamtBetrag.ToString("#,###,###,##0.00") & " " & mvarSchaetzungAktuell.Waehrung.ToString
                    End If
                Case Else
                    Exit Sub
            End Select

            ' hier das bpChart ausgeben lassen
            bpChart.bFlexVisible = True
            ' The footer lists the active filters and, when nonzero, the total in the estimate's
            ' currency.
            bpChart.sDiagrammFusstext = myErg
            bpChart.sDiagrammTitel = diagTitle
            bpChart.Set3DView(88, 84)
            bpChart.SetDiagrammTyp(1)
            bpChart.SetProjektion(0)
            bpChart.sTitelAchseX = achseX
            bpChart.sTitelAchseY = achseY
            bpChart.bReihenAlsSpalten = True

            Dim simpleDataBackgr As Object = Nothing
            ' The grid's underlying ActiveX object from GetOcx is passed to the chart as its data.
            simpleDataBackgr = bpflex.GetOcx
            bpChart.SetDataMember(simpleDataBackgr)
            Me.Cursor = Cursors.Default
            bpChart.ShowChart()

            ' The dialog closes only after ShowChart has returned.
            Me.Close()
        Catch ex As Exception
            ' On an error the message is shown and the dialog stays open; Finally still releases
            ' the chart and grid.
            MessageBox.Show(ex.Message)
        Finally
            ' Finally runs after success, after the Catch and after the Exit Sub in Case
            ' Else. The chart's COM reference is released, the grid is taken off the form and the
            ' cursor is restored.
            If bpChart IsNot Nothing Then
                ' ReleaseComObject drops the reference to the COM chart object without waiting for
                ' garbage collection.
                If Runtime.InteropServices.Marshal.IsComObject(bpChart) Then Runtime.InteropServices.Marshal.ReleaseComObject(bpChart)
                bpChart = Nothing
            End If
            If bpflex IsNot Nothing Then
                Me.Controls.Remove(bpflex)
                bpflex.Dispose()
                bpflex = Nothing
            End If
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Recurses down the KG/LB levels under parTreeNodeParent until the nodes at parDINNRHierstufe
    ''' are reached and adds one grid row per such node. parKGLBGesamtBetrag is ByRef so the sum
    ''' runs on across recursive calls and across the caller's loop.
    ''' </summary>
    Private Sub addDINNRs(ByVal parTreeNodeParent As TreeNode, ByVal parFlex As AxVSFlex7DAO.AxVSFlexGrid, ByVal parKGLBNrsEinschraenkung As String, ByVal parDINNRHierstufe As Integer, ByRef parKGLBGesamtBetrag As Decimal)
        ' die zu diesem parTreeNodeParent gehörenden KGs/LBs anhand ihrer DIN-Nr. (Hierarchiestufen sind berücksichtigt, 
        ' es können z.B. "200/2" und "200/2/3" vorkommen) im Flex darstellen.
        ' Die Kosten in ParFlexeinsetzen. Aufsummieren der Kosten in parKGLBGesamtBetrag

        ' "kgNode" ist die erste KG/LB unter parTreeNodeParent
        Dim kgNode As cKoBKBNetDetail = Nothing
        ' The first KG/LB child stands for the level of its siblings; the decision below rests on
        ' its DINNRHierarchie alone.
        For Each det As TreeNode In parTreeNodeParent.Nodes
            Dim aktDet As cKoBKBNetDetail
            aktDet = DirectCast(det.Tag, cKoBKBNetDetail)
            If aktDet.DetailIsKGorLB Then
                kgNode = aktDet
                Exit For
            End If
        Next det
        If kgNode Is Nothing Then
            Exit Sub
        Else
            ' If that child is already deeper than the requested level, nothing under this node
            ' can be at the level, so the method returns.
            If Not kgNode.DINNRHierarchie <= parDINNRHierstufe Then
                Exit Sub
            End If
        End If

        ' A coarser level means recursing into every KG/LB child. Example: level 2 asked, child
        ' "300" at level 1, so the call for "300" later adds its level-2 children such as "310"
        ' and "320".
        If kgNode.DINNRHierarchie < parDINNRHierstufe Then
            For Each det As TreeNode In parTreeNodeParent.Nodes
                Dim aktDet As cKoBKBNetDetail
                aktDet = DirectCast(det.Tag, cKoBKBNetDetail)
                If aktDet.DetailIsKGorLB Then
                    addDINNRs(det, parFlex, parKGLBNrsEinschraenkung, parDINNRHierstufe, parKGLBGesamtBetrag)
                End If
            Next det
        End If
        ' Hierstufe an aktuellen Knoten prüfen
        For Each det As TreeNode In parTreeNodeParent.Nodes
            Dim aktDet As cKoBKBNetDetail
            aktDet = DirectCast(det.Tag, cKoBKBNetDetail)
            ' Only children exactly at the requested level become rows; deeper ones are never
            ' listed on their own.
            If aktDet IsNot Nothing AndAlso aktDet.DetailIsKGorLB AndAlso aktDet.DINNRHierarchie = parDINNRHierstufe Then
                ' Prüfung, ob diese KGLB-Nr. eingeschränkt werden soll (durch Auswahl im Dialog)
                If parKGLBNrsEinschraenkung <> "" Then
                    Dim tmp As String
                    ' The node's Nr is matched against the DIN numbers picked in btnKGLB_Click,
                    ' e.g. ",310," inside ",310,320,".
                    tmp = "," & aktDet.Nr.ToString & ","
                    If Not parKGLBNrsEinschraenkung.Contains(tmp) Then
                        Continue For
                    End If
                End If

                With parFlex
                    .Rows = .Rows + 1
                    Dim losNr As String = ""
                    Dim btNr As String = ""

                    ' The Los and Bauteil numbers come from the path; when a prefix occurs more
                    ' than once the last one wins. Path "LOSNR__1;BAUNR__3;DINNR__300" with Nr
                    ' "310" gives "(1.3.310) " plus the name.
                    Dim pfadNr() As String = aktDet.Pfad.Split(";"c)
                    For Each pfadElem As String In pfadNr
                        If pfadElem.StartsWith("LOSNR__") Then
                            losNr = pfadElem.Substring("LOSNR__".Length)
                        End If
                        If pfadElem.StartsWith("BAUNR__") Then
                            btNr = pfadElem.Substring("BAUNR__".Length)
                        End If
                    Next pfadElem

                    Dim kgName As String = ""
                    If losNr <> "" AndAlso btNr <> "" Then
                        kgName = "(" & losNr & "." & btNr & "." & aktDet.Nr & ") " & aktDet.Bezeichnung
                    ElseIf losNr <> "" Then
                        kgName = "(" & losNr & "." & aktDet.Nr & ") " & aktDet.Bezeichnung
                    ElseIf btNr <> "" Then
                        kgName = "(" & btNr & "." & aktDet.Nr & ") " & aktDet.Bezeichnung
                    Else
                        kgName = "(" & aktDet.Nr & ") " & aktDet.Bezeichnung
                    End If

                    .set_TextMatrix(.Rows - 1, .FixedCols, kgName)
                    Dim kgVal As String = aktDet.GPSchaetz.ToString("#,###,###,##0.00")
                    .set_TextMatrix(.Rows - 1, .FixedCols + 1, kgVal)

                    ' Adds the unrounded amount to the caller's running total.
                    parKGLBGesamtBetrag = parKGLBGesamtBetrag + aktDet.GPSchaetz
                End With
            End If
        Next det
    End Sub

    ''' <summary>
    ''' Walks the tree depth first and adds a row for each position or root element that passes the
    ''' filters. The filter strings are in the ",a,b," form built by btnOk_Click, an empty string
    ''' meaning no restriction, and the total is carried ByRef.
    ''' </summary>
    Private Sub addPosAndEle(ByVal parTreeNodeParent As TreeNode, ByVal parFlex As AxVSFlex7DAO.AxVSFlexGrid, ByVal parLosIDsEinschraenkung As String, ByVal parBTIDsEinschraenkung As String, ByVal parKGLBNrsEinschraenkung As String, ByVal parDINNRHierstufe As Integer, ByRef parPosEleGesamtBetrag As Decimal)
        ' (einfach im parTreeNodeParent anfangen)
        ' - alle Positionen/Elemente (auch die in den Kostengruppen/Leistungsbereichen)
        ' durchgehen und Kosten aufsummieren

        For Each det As TreeNode In parTreeNodeParent.Nodes
            Dim aktDet As cKoBKBNetDetail
            aktDet = DirectCast(det.Tag, cKoBKBNetDetail)
            If aktDet IsNot Nothing Then
                ' Skipping a Los node leaves out its whole subtree, since nothing below it is
                ' visited.
                If parLosIDsEinschraenkung <> "" AndAlso aktDet.DetailIsLOS Then
                    Dim tmp As String
                    tmp = "," & aktDet.ID.ToString & ","
                    If Not parLosIDsEinschraenkung.Contains(tmp) Then
                        Continue For
                    End If
                End If

                ' Same for a Bauteil outside the chosen list: none of its positions are counted.
                If parBTIDsEinschraenkung <> "" AndAlso aktDet.DetailIsBAUTEIL Then
                    Dim tmp As String
                    tmp = "," & aktDet.ID.ToString & ","
                    If Not parBTIDsEinschraenkung.Contains(tmp) Then
                        Continue For
                    End If
                End If

                ' A KG/LB node at the chosen level whose Nr is not in the list is skipped. Coarser
                ' parents are walked through.
                If parKGLBNrsEinschraenkung <> "" AndAlso aktDet.DetailIsKGorLB AndAlso aktDet.DINNRHierarchie = parDINNRHierstufe Then
                    Dim tmp As String
                    tmp = "," & aktDet.Nr.ToString & ","
                    If Not parKGLBNrsEinschraenkung.Contains(tmp) Then
                        Continue For
                    End If
                End If

                ' Prüfung, ob POS oder ELE
                If aktDet.DetailIsPOSITION Or aktDet.DetailIsROOTELEMENT Then
                    With parFlex
                        .Rows = .Rows + 1
                        Dim pfadElems() As String = aktDet.Pfad.Split(";"c)
                        Dim losNr As String = ""
                        Dim btNr As String = ""
                        Dim kgNr As String = ""
                        For Each pfadElem As String In pfadElems
                            If pfadElem.StartsWith("LOSNR__") Then
                                losNr = pfadElem.Substring("LOSNR__".Length)
                            End If
                            If pfadElem.StartsWith("BAUNR__") Then
                                btNr = pfadElem.Substring("BAUNR__".Length)
                            End If
                        Next pfadElem
                        ' The KG/LB number is taken only when the last path segment is a DINNR__
                        ' entry.
                        If pfadElems.Length > 0 Then
                            Dim lastElem As String
                            lastElem = pfadElems(pfadElems.Length - 1)
                            If lastElem.StartsWith("DINNR__") Then
                                kgNr = lastElem.Substring("DINNR__".Length)
                            End If
                        End If

                        Dim posEleName As String = ""
                        Dim fuellerStr As String = ""
                        If losNr <> "" Then
                            fuellerStr = fuellerStr & losNr & "."
                        End If
                        If btNr <> "" Then
                            fuellerStr = fuellerStr & btNr & "."
                        End If
                        If kgNr <> "" Then
                            fuellerStr = fuellerStr & kgNr & "."
                        End If
                        fuellerStr = fuellerStr & aktDet.Nr
                        posEleName = "(" & fuellerStr & ") " & aktDet.Bezeichnung

                        .set_TextMatrix(.Rows - 1, .FixedCols, posEleName)
                        Dim posEleVal As String = aktDet.GPSchaetz.ToString("#,###,###,##0.00")
                        .set_TextMatrix(.Rows - 1, .FixedCols + 1, posEleVal)

                        parPosEleGesamtBetrag = parPosEleGesamtBetrag + aktDet.GPSchaetz
                    End With
                Else
                    addPosAndEle(det, parFlex, parLosIDsEinschraenkung, parBTIDsEinschraenkung, parKGLBNrsEinschraenkung, parDINNRHierstufe, parPosEleGesamtBetrag)
                End If
            End If
        Next det
    End Sub

End Class
