''' <summary>
''' A dialog that collects the settings for building an estimate from a project's LVs and hands them
''' back through its public fields. The caller fills those fields and shows the form. The first
''' Activated event loads the project, the LV selection and the cost group list into the controls.
''' The project and LV buttons open frmAuswahl pickers, and each pick refreshes the Los and BT
''' checkboxes through ModLVTools.isLosBtVorhanden. txtProBez.Tag holds the project ID, with 0
''' meaning no project. txtLVNrs.Tag holds comma-separated LV IDs, with an empty value meaning all
''' LVs. OK validates the input, copies the controls back into the fields, sets OkPressed and
''' closes.
''' </summary>
Public Class frmSchaetzungAusLVsErstellen
    ''' <summary>
    ''' Only btnOk_Click sets this to True, and only after every check passes; cancelling or closing
    ''' the window leaves it False.
    ''' </summary>
    Public OkPressed As Boolean = False
    Public ProNr As String = ""
    ''' <summary>
    ''' Both an empty value and Trt("ALLE") select every LV of the project. On OK this field takes
    ''' txtLVNrs.Tag, which is empty whenever all LVs are chosen.
    ''' </summary>
    Public LVIDsToTakeSepByKomma As String = ""
    Public SchaetzungBez As String = ""
    Public SchaetzungAktivSetzen As Boolean = False
    Public SchaetzungWaehrung As String = ""
    Public SchaetzungMWSTLosBauFre As Double = 0
    ''' <summary>
    ''' Takes one of the codes LV, LA, RP or KA, and each code matches one radio button; any other
    ''' value shows as LV.
    ''' </summary>
    Public KostenberechnungsArt As String = ""
    ''' <summary>
    ''' Holds the internal cost group name, while the combobox shows the display name produced by
    ''' cKoKostenGrpHead.
    ''' </summary>
    Public KostengruppenArt As String = ""
    Public Brutto As Boolean = False
    ''' <summary>
    ''' When a project is known, the values given here are replaced by the result of
    ''' isLosBtVorhanden before they reach the checkboxes.
    ''' </summary>
    Public MitLos As Boolean = False
    Public MitBT As Boolean = False
    Public MitPositionen As Boolean = False

    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag limits the control setup to
    ''' the first activation after Load.
    ''' </summary>
    Private comeFromLoad As Boolean = True

    Private Sub frmSchaetzungAusLVsErstellen_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Me.comeFromLoad Then

            Dim myKundenName As String = ""

            'Wenn Projekt in LVTakeOver bekannt, dann Projekt nehmen sont Auswahl aufrufen
            Dim myProjekt As cBaseProjekt = New cBaseProjekt
            myProjekt.ProNr = Me.ProNr
            ' The project is loaded by ProNr, and an ID greater than 0 means a matching record was
            ' found.
            myProjekt.Laden()
            If myProjekt.ID > 0 Then
                Me.txtProNr.Text = myProjekt.ProNr
                Me.txtProBez.Text = myProjekt.ProBez
                Me.txtProBez.Tag = myProjekt.ID
                myKundenName = myProjekt.KGFrei_Name1

                Me.grbProjekt.Enabled = True
                'Nach LVs des Projekt suchen
                'Wenn noch keine ausgewählt , dann alle nehmen die noch in Frage kommen
                If LVIDsToTakeSepByKomma.Trim = "" Or LVIDsToTakeSepByKomma.Trim = Trt("ALLE") Then

                    ' LVs aus LVHeader
                    Dim myLVCollOfBaseLVHeader As Collection = New Collection
                    Dim myLVsWhere As String = "ProjektID = " & myProjekt.ID
                    Dim myLVsOrderBy As String = "LVNr"
                    myLVCollOfBaseLVHeader = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl((New cBaseLVHeader).FullDatabaseName, GetType(cBaseLVHeader), myLVsWhere, myLVsOrderBy, Nothing, Nothing)
                    Dim myLVIDsToTakeSepByKomma As String = ""
                    For Each myLVO As cBaseLVHeader In myLVCollOfBaseLVHeader
                        myLVIDsToTakeSepByKomma = myLVIDsToTakeSepByKomma & myLVO.ID & ","
                    Next
                    If myLVIDsToTakeSepByKomma.EndsWith(",") Then myLVIDsToTakeSepByKomma = myLVIDsToTakeSepByKomma.Substring(0, myLVIDsToTakeSepByKomma.Length - 1)
                    ' The display text Trt("ALLE") together with an empty Tag means every LV of
                    ' the project.
                    Me.txtLVNrs.Text = Trt("ALLE")
                    Me.txtLVNrs.Tag = ""

                Else
                    ' LVs aus LVHeader
                    Dim mySafeLVIDs As String = ""
                    ' Only digits and commas are kept before the list goes into the IN clause, so
                    ' "12, 15;x" becomes "12,15".
                    For Each myChar As Char In LVIDsToTakeSepByKomma
                        If (myChar >= "0"c AndAlso myChar <= "9"c) OrElse myChar = ","c Then mySafeLVIDs &= myChar
                    Next
                    Dim myLVCollOfBaseLVHeader As Collection = New Collection
                    ' The ProjektID condition drops IDs that belong to other projects. Text and
                    ' Tag are rebuilt only from the rows found, so unknown IDs disappear from the
                    ' selection.
                    Dim myLVsWhere As String = "ProjektID = " & myProjekt.ID & " AND ID IN (" & mySafeLVIDs & ")"
                    Dim myLVsOrderBy As String = "LVNr"
                    myLVCollOfBaseLVHeader = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl((New cBaseLVHeader).FullDatabaseName, GetType(cBaseLVHeader), myLVsWhere, myLVsOrderBy, Nothing, Nothing)
                    Dim myLVIDsToTakeSepByKomma As String = ""
                    Dim myLVNrsToTakeSepByKomma As String = ""
                    For Each myLVO As cBaseLVHeader In myLVCollOfBaseLVHeader
                        myLVIDsToTakeSepByKomma = myLVIDsToTakeSepByKomma & myLVO.ID & ","
                        myLVNrsToTakeSepByKomma = myLVNrsToTakeSepByKomma & myLVO.LVNr & ", "
                    Next
                    ' The ID list is joined with "," and the number list with ", ", so one
                    ' character is trimmed from the first and two from the second.
                    If myLVIDsToTakeSepByKomma.EndsWith(",") Then myLVIDsToTakeSepByKomma = myLVIDsToTakeSepByKomma.Substring(0, myLVIDsToTakeSepByKomma.Length - 1)
                    If myLVNrsToTakeSepByKomma.EndsWith(", ") Then myLVNrsToTakeSepByKomma = myLVNrsToTakeSepByKomma.Substring(0, myLVNrsToTakeSepByKomma.Length - 2)
                    Me.txtLVNrs.Text = myLVNrsToTakeSepByKomma
                    Me.txtLVNrs.Tag = myLVIDsToTakeSepByKomma

                End If
            Else
                ' With no project found, the fields are cleared and the Tag is set to 0, which
                ' btnLVAuswahl_Click reads as no project chosen.
                Me.txtProNr.Text = ""
                Me.txtProBez.Text = ""
                Me.txtProBez.Tag = 0
                Me.grbProjekt.Enabled = True
            End If

            Me.txtBezeichnung.Text = Me.SchaetzungBez
            Me.chkSchaetzungAKTIVsetzen.Checked = Me.SchaetzungAktivSetzen
            Select Case Me.KostenberechnungsArt
                Case "LV" ' LV-Summe
                    Me.rabMitLVMenge.Checked = True
                Case "LA" ' LV+ZA
                    Me.rabMitAuftragsMenge.Checked = True
                Case "RP" ' LV+ZA+ER
                    Me.rabMitVerbauterMenge.Checked = True
                Case "KA" ' LV+ZA+ER+DAT
                    Me.rabMitAktuellemKostenstand.Checked = True
                Case Else
                    Me.rabMitLVMenge.Checked = True
            End Select
            ' Loads the cost group heads not tied to a customer plus those named after the
            ' project's customer, with single quotes doubled for the SQL literal. Without a
            ' project the customer name is empty, so the second condition compares against an
            ' empty name.
            Dim myCollOfBaseKostenGrpHead As Collection = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl((New cBaseKostenGrpHead).FullDatabaseName, GetType(cBaseKostenGrpHead), "VonKunde = FALSE OR Name = '" & Replace(myKundenName, "'", "''") & "'", "VonKunde, Name", Nothing, Nothing)
            Dim myAKGIndex As Integer = 0
            For Each myBaseKostenGrp As cBaseKostenGrpHead In myCollOfBaseKostenGrpHead
                Me.cobKGArt.Items.Add(cKoKostenGrpHead.GetAnzeigeNameFromName(myBaseKostenGrp.Name))
                ' The last entry whose name equals KostengruppenArt becomes the selection; with no
                ' match the first entry stays selected.
                If Me.KostengruppenArt = myBaseKostenGrp.Name Then myAKGIndex = Me.cobKGArt.Items.Count - 1
            Next
            Me.cobKGArt.SelectedIndex = myAKGIndex

            If Me.Brutto Then
                Me.rbBrutto.Checked = True
            Else
                Me.rbNetto.Checked = True
            End If

            If myProjekt.ID > 0 Then
                ' The Tag passed here is either empty (all LVs) or the filtered ID list, and
                ' MitLos and MitBT are read right after this call.
                ModLVTools.isLosBtVorhanden(myProjekt.ID, Me.txtLVNrs.Tag.ToString, Me.MitLos, Me.MitBT)
            End If
            Me.chbMitLosGliederung.Checked = Me.MitLos
            Me.chbMitBTGliederung.Checked = Me.MitBT
            Me.chkMitPositionen.Checked = Me.MitPositionen

            ' The checkboxes are disabled when the selected LVs have no Los or BT structure, so no
            ' breakdown can be requested that has nothing behind it.
            If Me.MitLos Then
                Me.chbMitLosGliederung.Enabled = True
            Else
                Me.chbMitLosGliederung.Enabled = False
            End If

            If Me.MitBT Then
                Me.chbMitBTGliederung.Enabled = True
            Else
                Me.chbMitBTGliederung.Enabled = False
            End If
            Me.comeFromLoad = False
        End If 'comeFromLoad
    End Sub

    Private Sub frmSchaetzungAusLVsErstellen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Resets the flag so that the next Activated event runs the setup again.
        Me.comeFromLoad = True
        TransForm(Me, Nothing)
    End Sub

    Private Sub btnPRJAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPRJAuswahl.Click
        ' Passing True lists all projects, and 0 asks the picker for no preselected row.
        Dim myProjekt As cBaseProjekt = Me.projektAuswahlSingleGlobal(True, 0)
        If Not (myProjekt Is Nothing) Then
            Me.txtProNr.Text = myProjekt.ProNr
            Me.txtProBez.Text = myProjekt.ProBez
            Me.txtProBez.Tag = myProjekt.ID
            ' A new project clears any earlier LV choice back to all LVs, so the flags are
            ' recalculated with an empty ID list.
            Me.txtLVNrs.Text = Trt("ALLE")
            Me.txtLVNrs.Tag = ""
            ModLVTools.isLosBtVorhanden(myProjekt.ID, "", Me.MitLos, Me.MitBT)
            Me.chbMitLosGliederung.Checked = Me.MitLos
            Me.chbMitBTGliederung.Checked = Me.MitBT
            Me.chbMitLosGliederung.Enabled = Me.MitLos
            Me.chbMitBTGliederung.Enabled = Me.MitBT
        End If

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The checks run in order: project, calculation type, then cost group. On a failure the
        ' method exits without setting OkPressed, but the fields assigned before that point
        ' already hold the new values.
        Me.ProNr = Me.txtProNr.Text
        If Me.ProNr = "" Then
            MsgBox(Trt("Projekt fehlt !!!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Schätzung erstellen aus LVs"))
            Me.txtProNr.Focus()
            Exit Sub
        End If

        Me.LVIDsToTakeSepByKomma = Convert.ToString(Me.txtLVNrs.Tag)
        Me.SchaetzungBez = Me.txtBezeichnung.Text
        Me.SchaetzungAktivSetzen = Me.chkSchaetzungAKTIVsetzen.Checked
        ' If no radio button is checked, the earlier value stays, and the message appears only
        ' when that value is empty.
        If Me.rabMitLVMenge.Checked Then Me.KostenberechnungsArt = "LV"
        If Me.rabMitAuftragsMenge.Checked Then Me.KostenberechnungsArt = "LA"
        If Me.rabMitVerbauterMenge.Checked Then Me.KostenberechnungsArt = "RP"
        If Me.rabMitAktuellemKostenstand.Checked Then Me.KostenberechnungsArt = "KA"
        If Me.KostenberechnungsArt = "" Then
            MsgBox(Trt("Kostenberchnungsart fehlt !!!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Schätzung erstellen aus LVs"))
            Me.KostenberechnungsArt = "LV"
            Me.rabMitAuftragsMenge.Focus()
            Exit Sub
        End If
        ' The display text is turned back into the internal name; an empty result means no usable
        ' entry is selected.
        Me.KostengruppenArt = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cobKGArt.Text)
        If Me.KostengruppenArt = "" Then
            MsgBox(Trt("Sortierung fehlt !!!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Schätzung erstellen aus LVs"))
            Me.cobKGArt.Focus()
            Exit Sub
        End If

        Me.Brutto = Me.rbBrutto.Checked
        Me.MitLos = Me.chbMitLosGliederung.Checked
        Me.MitBT = Me.chbMitBTGliederung.Checked
        Me.MitPositionen = Me.chkMitPositionen.Checked
        Me.OkPressed = True
        ' Close ends ShowDialog but keeps the form, so the caller can still read the public fields.
        ' OkPressed tells OK apart from cancel.
        Me.Close()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        ' Closes without setting OkPressed, so the caller ignores the public fields.
        Me.Close()
    End Sub

    Private Sub cobKGArt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobKGArt.SelectedIndexChanged
        Dim myBaseKostenGrpHead As cBaseKostenGrpHead = New cBaseKostenGrpHead
        ' The selected entry is looked up by its internal name to show its description; when
        ' nothing is found (ID 0), the previous description stays.
        myBaseKostenGrpHead.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(Me.cobKGArt.Text)
        myBaseKostenGrpHead.Laden()
        If myBaseKostenGrpHead.ID > 0 Then
            Me.txtKGArtBez.Text = myBaseKostenGrpHead.Bezeichnung
        End If

    End Sub

    ''' <summary>
    ''' Returns the loaded project, or Nothing when the query finds no rows or the picker ends with
    ''' RetID 0.
    ''' </summary>
    Private Function projektAuswahlSingleGlobal(ByVal parAlle As Boolean, ByVal parIDToPositionTo As Integer) As cBaseProjekt
        Dim myRetVal As cBaseProjekt = Nothing
        Dim myID As Integer = 0
        Dim mySelect As Generic.List(Of Hashtable)
        Dim myBasOb As cBaseProjekt = New cBaseProjekt
        Dim myCdStr As String = ""
        If parAlle Then
            myCdStr = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez FROM [Projekt] ORDER BY [Projekt].[ProNr]"
        Else
            ' With parAlle False, the inner join limits the list to projects that have BKBNet
            ' rows, and DISTINCT removes the duplicates the join produces.
            myCdStr = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez FROM [Projekt] INNER JOIN [BKBNet] ON [BKBNet].[ProjektID] = [Projekt].[ID] ORDER BY [Projekt].[ProNr]"
        End If
        mySelect = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(myBasOb.FullDatabaseName, myCdStr)
        If mySelect.Count > 0 Then
            Dim myfrmAuswahl As frmAuswahl = New frmAuswahl
            myfrmAuswahl.typeOfObjects = myBasOb.GetType
            myfrmAuswahl.bWithMultilineSelect = False
            myfrmAuswahl.CollOfHashtable = mySelect
            myfrmAuswahl.lIDToPositionTo = parIDToPositionTo
            myfrmAuswahl.ShowDialog()
            myID = myfrmAuswahl.RetID
            If myID > 0 Then
                myRetVal = New cBaseProjekt
                myRetVal.ID = myID
                myRetVal.Laden()
            End If
        End If
        Return myRetVal
    End Function
    ''' <summary>
    ''' Shows a multi-select picker for the project's LVs. It returns the chosen IDs separated by
    ''' commas, with "" meaning all, and sets both Text and Tag of txtLVNrs itself. With no LVs it
    ''' opens no picker and returns "".
    ''' </summary>
    Private Function LVAuswahlMulti(ByVal parProId As Integer) As String
        Dim myRetVal As String = ""
        Dim myMyCollOfLVsColl As Collection

        'Alle LVs des AGs zum Projekt holen 
        Dim myWhere, myOrderby As String
        Dim myLVCollOfBaseLVHeader As Collection = New Collection
        myWhere = "ProjektID = " & parProId
        myOrderby = "LVNr"
        myMyCollOfLVsColl = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl((New cBaseLVHeader).FullDatabaseName, GetType(cBaseLVHeader), myWhere, myOrderby, Nothing, Nothing)

        'muss man einzeln aufnehmen !!
        Dim myKey As String

        myLVCollOfBaseLVHeader.Clear()
        For Each myBKBNET As cBaseLVHeader In myMyCollOfLVsColl
            If myBKBNET.ID > 0 Then
                ' The key is "I" followed by the ID so the loop below can fetch an LV by its ID;
                ' rows with ID 0 are skipped.
                myKey = "I" & myBKBNET.ID
                myLVCollOfBaseLVHeader.Add(myBKBNET, myKey)
            End If
        Next
        Dim myAnzLVs As Integer = myLVCollOfBaseLVHeader.Count
        If myLVCollOfBaseLVHeader.Count > 0 Then
            Dim myfrmAuswahl As frmAuswahl = New frmAuswahl
            myfrmAuswahl.typeOfObjects = GetType(cBaseLVHeader)
            myfrmAuswahl.bWithMultilineSelect = True
            myfrmAuswahl.bWithEdit = False
            myfrmAuswahl.CollOfSingleDBObjects = myLVCollOfBaseLVHeader
            ' Kept so that a cancelled picker can restore the previous ID list.
            Dim myOldTag As String = Convert.ToString(Me.txtLVNrs.Tag)
            myfrmAuswahl.ShowDialog()
            ' This temporary value is replaced in every branch below.
            Me.txtLVNrs.Tag = myfrmAuswahl.RetID
            If myfrmAuswahl.RetID > 0 Then
                myRetVal = myfrmAuswahl.RetIDs
                Dim myLPBKBNETIDs() As String = myRetVal.Split(CChar(","))
                ' Picking every LV counts as all: with 3 LVs and RetIDs "4,7,9", the display
                ' becomes ALLE and the Tag becomes "".
                If myLPBKBNETIDs.Length = myAnzLVs Then
                    Me.txtLVNrs.Text = Trt("ALLE")
                    myRetVal = ""
                    Me.txtLVNrs.Tag = myRetVal
                Else
                    Me.txtLVNrs.Text = ""
                    For Each myStr As String In myLPBKBNETIDs
                        Me.txtLVNrs.Text &= CType(myLVCollOfBaseLVHeader("I" & myStr), cBaseLVHeader).LVNr & ", "
                    Next
                    ' Removes the trailing ", " that the loop leaves after the last LV number.
                    If Me.txtLVNrs.Text.EndsWith(" ") Then Me.txtLVNrs.Text = Me.txtLVNrs.Text.Substring(0, Me.txtLVNrs.Text.Length - 2)
                    Me.txtLVNrs.Tag = myfrmAuswahl.RetIDs
                End If
            Else
                ' On cancel an "all" selection stays all; otherwise the saved ID list is put back.
                If Me.txtLVNrs.Text = Trt("ALLE") Then
                    myRetVal = ""
                    Me.txtLVNrs.Tag = myRetVal
                Else
                    myRetVal = myOldTag
                    Me.txtLVNrs.Tag = myRetVal
                End If

            End If
        End If
        Return myRetVal
    End Function


    Private Sub btnLVAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLVAuswahl.Click

        ' A Tag of "0" marks that no project was found or chosen.
        If Me.txtProBez.Tag.ToString <> "0" Then
            Dim myPROID As Integer = 0
            ' A Tag that is not numeric gives project ID 0.
            If IsNumeric(Me.txtProBez.Tag.ToString) Then myPROID = Integer.Parse(Me.txtProBez.Tag.ToString)
            Dim myLVStr As String = ""
            myLVStr = Me.LVAuswahlMulti(myPROID)
            ' Stores the same value the picker already wrote. When the project has no LVs, the
            ' picker returns "", so this resets the selection to all LVs.
            Me.txtLVNrs.Tag = myLVStr

            ' The Los and BT availability depends on the chosen LVs, so it is checked again after
            ' every selection.
            ModLVTools.isLosBtVorhanden(myPROID, Me.txtLVNrs.Tag.ToString, Me.MitLos, Me.MitBT)
            Me.chbMitLosGliederung.Checked = Me.MitLos
            Me.chbMitBTGliederung.Checked = Me.MitBT

            If Me.MitLos Then
                Me.chbMitLosGliederung.Enabled = True
            Else
                Me.chbMitLosGliederung.Enabled = False
            End If

            If Me.MitBT Then
                Me.chbMitBTGliederung.Enabled = True
            Else
                Me.chbMitBTGliederung.Enabled = False
            End If

        Else
            MsgBox(Trt("Bitte wählen Sie erst ein Projekt"))
        End If


    End Sub
End Class
