' Lets the user create, edit or delete a customer-owned cost group head (name, description,
' structure depth) and open a selection dialog for its detail rows. On load the combo is filled
' with the names of groups whose VonKunde is true. Each change of the name text reloads
' description and depth from a matching record or resets them. OK and the details button both run
' bearbeiteKostengruppen, which validates, saves and may open frmAuswahl over the detail rows.
' Deleting first checks ownership and whether any estimate still uses the group name, then removes
' the details before the head.
Imports Qualevia.Allgemein

Public Class frmNeuKostengruppe
    Private Sub txtKoGrpName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        e.KeyChar = Char.ToUpper(e.KeyChar)
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub btnStartDetails_Click(sender As System.Object, e As System.EventArgs) Handles btnStartDetails.Click

        bearbeiteKostengruppen(True)

    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click

        bearbeiteKostengruppen(False)

    End Sub
    ''' <summary>
    ''' With parStartDetailsPressed False, an existing group is saved and the form closes. With
    ''' True, or whenever the group is new, the detail dialog opens after saving and the form stays
    ''' open.
    ''' </summary>
    Private Sub bearbeiteKostengruppen(parStartDetailsPressed As Boolean)

        ' An empty name or the placeholder text stops here, focus returns to the combo and nothing
        ' is saved.
        If cboKoGrpName.Text = "" Or cboKoGrpName.Text = Trt("<Neu>") Then
            cboKoGrpName.Focus()
            Exit Sub
        End If

        ' Depth must lie between 1 and 100, so a value of 0 or 101 stops before any database
        ' access.
        If Me.nudKoStrukTiefe.Value < 1 Or Me.nudKoStrukTiefe.Value > 100 Then
            Me.nudKoStrukTiefe.Focus()
            Exit Sub
        End If

        Dim objNeueKostengruppe As New cKoKostenGrpHead

        objNeueKostengruppe.Name = cboKoGrpName.Text

        Dim blnNew As Boolean

        ' An Exist of 0 means no record with this name. Otherwise the existing record is loaded
        ' through cBaseKostenGrpHead and must be customer-owned before it may be overwritten.
        If objNeueKostengruppe.Exist = 0 Then
            blnNew = True
        Else
            Dim baseObj As New cBaseKostenGrpHead
            baseObj.Name = objNeueKostengruppe.Name
            baseObj.Laden()
            If baseObj.VonKunde = False Then
                MsgBox(Trt("Diese Kostengruppe ist KEINE EIGENE und kann deshalb NICHT geändert werden!"), MsgBoxStyle.Information)
                cboKoGrpName.Focus()
                Exit Sub
            End If
        End If

        objNeueKostengruppe.Bezeichnung = Me.txtKoGrpBez.Text
        objNeueKostengruppe.StrukTiefe = Me.nudKoStrukTiefe.Value
        ' Every group saved here is marked customer-owned, so it shows up in the list built by
        ' fill_cboKoKostenGrpName.
        objNeueKostengruppe.VonKunde = True

        objNeueKostengruppe.Aktualisierung = Date.Now
        objNeueKostengruppe.LastUser = 0

        ' Saving comes before the dialog because the head's ID is used below both as the detail
        ' filter and as ParentIDfuerKostengruppen.
        objNeueKostengruppe.Speichern()

        If blnNew = True Or parStartDetailsPressed = True Then


            Dim myfrmAuswahl As New frmAuswahl

            myfrmAuswahl.bWithDelete = True
            myfrmAuswahl.bWithEdit = True
            myfrmAuswahl.bWithNeu = True

            Dim myDetailColl As Collection =
                DB.BPDBEngine.GetObjectResultColl(objNeueKostengruppe.FullDatabaseName, GetType(cKoKostenGrpDetail),
                                                  "HeadID = " & objNeueKostengruppe.ID,
                                                  "DINNummer", Nothing, Nothing)

            Dim myDetailColl_Konverterung As New Collection

            ' Each detail is re-keyed as "I" plus its ID, so ID 17 becomes key "I17". Add raises
            ' an error if a key repeats.
            For Each myKoKoDet As cKoKostenGrpDetail In myDetailColl

                myDetailColl_Konverterung.Add(myKoKoDet, "I" & myKoKoDet.ID)

            Next

            myfrmAuswahl.CollOfSingleDBObjects = myDetailColl_Konverterung

            myfrmAuswahl.typeOfObjects = GetType(cKoKostenGrpDetail)
            myfrmAuswahl.ParentIDfuerKostengruppen = objNeueKostengruppe.ID

            myfrmAuswahl.ShowDialog()
            myfrmAuswahl.Dispose()

            ' Reloading picks up the details changed in the dialog. A head left with no details is
            ' deleted, so a new group closed without details is not kept.
            objNeueKostengruppe.Laden()

            If objNeueKostengruppe.KoKostenGrpDetailCol.Count = 0 Then
                objNeueKostengruppe.Loeschen()
            End If

        Else
            Me.Close()
        End If

    End Sub

    Private Sub frmNeuKostengruppe_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The icon and the name list are set only when TransForm returns True.
        If TransForm(Me, Nothing) Then

            Me.Icon = My.Resources.frm_kg
            fill_cboKoKostenGrpName("")

        End If


    End Sub
    Private Sub fill_cboKoKostenGrpName(parText As String)

        Dim testKoGrpHead As New cKoKostenGrpHead

        Dim testColl As Collection = DB.BPDBEngine.GetObjectResultColl(testKoGrpHead.FullDatabaseName,
                                                                       GetType(cKoKostenGrpHead),
                                                                       "VonKunde = TRUE",
                                                                       "Name", Nothing, Nothing)

        ' Clearing first keeps repeated calls from adding the same names twice.
        cboKoGrpName.Items.Clear()
        For Each myKoGrpHead As cKoKostenGrpHead In testColl
            cboKoGrpName.Items.Add(myKoGrpHead.Name)
        Next
        cboKoGrpName.Text = Trt("<Neu>")

        ' On load parText is always empty, so the combo ends on the placeholder, which in turn
        ' fires cboKoGrpName_TextChanged.
        If String.IsNullOrEmpty(parText) Then
            cboKoGrpName.Text = Trt("<Neu>")
        Else
            If parText.Length > 20 Then 'Da die Datenbankfelder nur 20 Zeichen belegen können
                cboKoGrpName.Text = parText.Substring(0, 20)
            Else
                cboKoGrpName.Text = parText
            End If
        End If

    End Sub


    Private Sub cboKoGrpName_TextChanged(sender As Object, e As EventArgs) Handles cboKoGrpName.TextChanged

        Dim aBaseObj As New cBaseKostenGrpHead

        aBaseObj.Name = cboKoGrpName.Text

        ' This handler runs on every keystroke and selection. A name with no record, such as a
        ' partly typed one, resets the description to empty and the depth to 1.
        If aBaseObj.Exist = 0 Then
            '<Neu>
            txtKoGrpBez.Text = ""
            nudKoStrukTiefe.Value = 1
            Exit Sub
        End If
        aBaseObj.Laden()

        txtKoGrpBez.Text = aBaseObj.Bezeichnung
        nudKoStrukTiefe.Value = aBaseObj.StrukTiefe


    End Sub

    Private Sub btnLoeschen_Click(sender As Object, e As EventArgs) Handles btnLoeschen.Click

        Dim testKoGrpHead As New cKoKostenGrpHead
        testKoGrpHead.Name = cboKoGrpName.Text
        If testKoGrpHead.Exist = 0 Then Exit Sub

        testKoGrpHead.Laden()

        If Not testKoGrpHead.VonKunde Then
            MsgBox(Trt("Kostengruppe '") & testKoGrpHead.Name & Trt("' NICHT löschbar"), MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim aKostengruppenBK As New cKoBKBNet

        ' Single quotes in the name are doubled so that a name like O'Neil stays inside the SQL
        ' string literal.
        Dim bkColl As Collection = DB.BPDBEngine.GetObjectResultColl(aKostengruppenBK.FullDatabaseName,
                                                                    GetType(cKoBKBNet),
                                                                    "[NachLBoderDIN] = '" & Replace(testKoGrpHead.Name, "'", "''") & "'",
                                                                    "Erstellungsdatum", Nothing, Nothing)

        If bkColl.Count > 0 Then
            'Bei Einsatz des BK sind Kostengruppen nicht löschbar.
            Dim text As String = Trt("Es sind Schätzungen mit dieser Kostengruppe vorhanden: ")
            ' At most five estimate names are listed. With 7 matches, five names and "..." are
            ' shown; with exactly 5 there is no ellipsis, because Count > 5 is false.
            Dim maxIdx As Int16 = 0
            For Each aBk As cKoBKBNet In bkColl
                maxIdx += 1
                text &= vbCrLf & aBk.Bezeichnung
                If maxIdx >= 5 Then
                    If bkColl.Count > 5 Then text &= vbCrLf & "..."
                    Exit For
                End If
            Next
            text &= vbCrLf & Trt("Löschen NICHT möglich!")

            MsgBox(text, MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Only Yes proceeds; No and Cancel both leave the group untouched.
        If MsgBox(Trt("Wollen Sie die Kostengruppe") & " '" & testKoGrpHead.Name & "' " _
                  & Trt("wirklich löschen?"), vbYesNoCancel + vbQuestion, _
                  Trt(GlobalAppName)) <> vbYes Then
            Exit Sub
        End If

        ' Detail rows are deleted one by one before the head itself.
        For Each aDet As cKoKostenGrpDetail In testKoGrpHead.KoKostenGrpDetailCol
            aDet.Loeschen()
        Next

        testKoGrpHead.Loeschen()

        MsgBox(Trt("Kostengruppe '") & testKoGrpHead.Name & Trt("' wurde gelöscht"), _
               MsgBoxStyle.Information)

        Me.Close()

    End Sub
End Class
