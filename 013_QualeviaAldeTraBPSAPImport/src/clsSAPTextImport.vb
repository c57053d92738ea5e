' Imports a fixed-width SAP text file into project, PSP and cost group records, with
' clsSAPTextImportWork doing the database work and this class driving it row by row. The caller
' sets SAP_Textdatei_PfadName and then calls Start_Import. Start_Import uses the first row to
' confirm and create the project, then walks every row: it builds the headers once and writes a
' PSP and a cost group detail for each row. Headers must exist before details, and the map of
' existing cost group details is built from the header's ID before any detail row uses it. The
' project ID goes back to the caller, or 0 when the user cancels, the file is not found or it has
' no rows.
Imports Qualevia.Allgemein.DB


#Region "Deklarationen via sooss_64\allgemein\SOOSS_Objekte.vb "


Public Class clsSAPTextImport

    Private mvarSAP_Textdatei_PfadName As String

    ''' <summary>
    ''' Path of the import file that Start_Import reads for the existence check, the confirmation
    ''' dialog, each work row and the log name.
    ''' </summary>
    Public Property SAP_Textdatei_PfadName As String
        Get
            Return mvarSAP_Textdatei_PfadName
        End Get
        Set(value As String)
            mvarSAP_Textdatei_PfadName = value
        End Set
    End Property

    ''' <summary>
    ''' Writes a sample cost group head and eleven details, then runs an update, a raw select and an
    ''' object query against the same database. bt.Speichern() comes before the loop because each
    ''' detail reads bt.ID.
    ''' </summary>
    Private Sub Test()
        Dim objSapImportWork = New clsSAPTextImportWork

        Dim bt As New cBaseKostenGrpHead
        bt.Name = "MUSTERKOGRP"
        bt.Bezeichnung = "Musters Kostengruppe"
        bt.StrukTiefe = 4
        bt.VonKunde = True
        bt.Speichern()


        For lIdx = CType(1, Int64) To 11
            Dim btitem = New cBaseKostenGrpDetail
            btitem.HeadID = bt.ID
            btitem.DINNummer = "100"
            btitem.Bezeichnung = "test"
            btitem.MWSt = 19
            btitem.Speichern()
        Next

        Dim sql As String = "UPDATE KostenGrpDetail SET LastUser=null where HeadID=8 and DinNummer='100'"
        BPDBEngine.SetUpNonSELECT(bt.FullDatabaseName, sql)

        sql = "SELECT * FROM KostenGrpHead order by name"
        Dim lis = BPDBEngine.SetUpSELECT(bt.FullDatabaseName, sql)
        For Each item In lis
            ' Row items are looked up by upper-case column name, hence "Name".ToUpper.
            MsgBox(item.Item("Name".ToUpper).ToString)
        Next

        Dim coll = BPDBEngine.GetObjectResultColl(bt.FullDatabaseName, GetType(cBaseKostenGrpHead), "VonKunde = False", "Name", Nothing, Nothing)
        For Each itSt In coll
            Dim it As cBaseKostenGrpHead = CType(itSt, cBaseKostenGrpHead)
        Next

    End Sub


    ''' <summary>
    ''' PSP_ProjektID stays 0 on a missing file and on an empty file, because the first loop never
    ''' runs in either case.
    ''' </summary>
    Public Function Start_Import() As Integer
        Dim i As Integer = 0
        Dim objSapImportWork As New clsSAPTextImportWork
        Dim listImportFull As List(Of String) = New List(Of String)
        Dim strRow As String = ""
        Dim bFirstVal As Boolean
        Dim PSP_ProjektID As Integer
        Dim setComboBtTempFilter As Boolean
        Dim bInstansOriginalKostenGrpHead_Available As Boolean
        Dim frmProgress As New frmProgress
        Dim XFrm_WhatYouWant As New frmWhatYouWant
        ' These paths and the protocol file name only serve as defaults written to AldeTra.INI
        ' below. The rows themselves come from SAP_Textdatei_PfadName.
        Dim strPSPDateiImportPfad As String = "N:\w32\avap\ava_sap\out\work"
        Dim strSapImportArchivPath As String = "N:\w32\avap\ava_sap\out\archive"
        Dim strSapImportProlocolleFile As String = "AVA_PSP_Protokoll.txt"
        Dim collExistingDetails As Collection = Nothing

        objSapImportWork.isGlobalError = False


        frmProgress.Show()
        frmProgress.txtInfo.Text = "Datei: " & Me.SAP_Textdatei_PfadName
        System.Windows.Forms.Application.DoEvents()

        ' Bechwin_Eintrag returns "19" and stores it in the INI when the key is missing, so later
        ' runs find the entry.
        objSapImportWork.Mwst = Double.Parse(Bechwin_Eintrag("Allg-Opts", "Mwst", "19"))

        ' The return values are discarded. These calls only store the defaults in [SAP] when the
        ' keys are missing and leave existing entries as they are.
        Bechwin_Eintrag("SAP", "PSPProtokollDatei-Import", strSapImportArchivPath & "\" & strSapImportProlocolleFile)
        Bechwin_Eintrag("SAP", "PSPDateiImportPfad", strPSPDateiImportPfad)

        If FunktionenNET.UexistNet(Me.SAP_Textdatei_PfadName, False, True) Then
            '....Daten-File einlesen
            listImportFull = objSapImportWork.TXT2ListOfString(Me.SAP_Textdatei_PfadName)

            'Es kann auch mehrere Projekte geben .. also beginne mit erstem neuen und bleibe dabei!
            For Each strRow In listImportFull
                ' Fixed-width layout: characters 1–24 hold the SAP ID and 25–64 the description.
                ' Only the first row is read here, because Exit For ends the loop after it.
                objSapImportWork.SAPIDNummer = Trim(Left(strRow, 24))
                objSapImportWork.ProjektBezeichnung = Trim(Mid(strRow, 25, 40))

                XFrm_WhatYouWant.sPfadDateiName = Me.SAP_Textdatei_PfadName
                XFrm_WhatYouWant.Label1.Text = "Wollen Sie wirklich das Projekt: " & objSapImportWork.SAPIDNummer
                XFrm_WhatYouWant.Label1.Text = XFrm_WhatYouWant.Label1.Text & " mit der Bezeichnung: " & objSapImportWork.ProjektBezeichnung & " importieren?"
                ' Cancel closes the progress form and returns 0 before makeProject and before any
                ' logging.
                If XFrm_WhatYouWant.ShowDialog() = DialogResult.Cancel Then
                    frmProgress.Close()
                    Return 0
                Else
                    'bis jetzt alles klar  ...
                    XFrm_WhatYouWant.Close()
                End If
                objSapImportWork.makeProject()

                'Warten bis wieder ein neuesProjekv betroffen ist!!
                PSP_ProjektID = objSapImportWork.ProjektID
                'Protokoll schreiben heisst sich vor die gerade betroffene PSP_PLAN_ID zu klemmen
                'vor und nicht nach der PSP-PLAN.. höchstens auf dem Protokoll-Kopf

                Exit For
            Next strRow

            '.............Jetzt erster import row
            bFirstVal = True
            ' The value is set before i is incremented, so it runs from 0 to Count-1 and never
            ' reaches Maximum.
            frmProgress.PgBar.Maximum = listImportFull.Count
            i = 0
            For Each strLine As String In listImportFull
                frmProgress.PgBar.Value = i
                i += 1
                System.Windows.Forms.Application.DoEvents()
                strRow = strLine

                ' Rows with a blank ID field are skipped entirely. The headers are built from the
                ' first row that has an ID.
                If Trim(Left(strRow, 24)) <> "" Then
                    objSapImportWork.ImportDateiName = Me.SAP_Textdatei_PfadName
                    objSapImportWork.SAPIDNummer = Trim(Left(strRow, 24))
                    objSapImportWork.ProjektBezeichnung = Trim(Mid(strRow, 25, 40))

                    ' Remaining columns: 65–76 Erfasser, 77–84 date kept as text, 85–109 project
                    ' leader, 110–112 hierarchy level and 113–152 system status.
                    objSapImportWork.Erfasser = Trim(Mid(strRow, 65, 12))
                    objSapImportWork.ErfassungsDatum = Trim(Mid(strRow, 77, 8))
                    objSapImportWork.ProjektleiterName = Trim(Mid(strRow, 85, 25))
                    objSapImportWork.Hierarchiestufe = Trim(Mid(strRow, 110, 3))
                    If IsNumeric(objSapImportWork.Hierarchiestufe) Then

                    End If
                    objSapImportWork.SystemStatus = Trim(Mid(strRow, 113, 40))

                    ' The same setComboBtTempFilter variable goes to the PSP header call and to
                    ' every PSP detail call.
                    If bFirstVal = True Then
                        'kann zuvor schon in KGRP_Inst oder direkt hier DB geschrieben sein !
                        objSapImportWork.makePSP_Header(setComboBtTempFilter)

                        'Egal ob vom Original initial etwas gemacht wird oder schon gemacht wurde (valid) es wird
                        '... und bInstansOriginalKostenGrpHead_Available returns either way a valid and saved it.
                        objSapImportWork.makeKostenGRP_Header(bInstansOriginalKostenGrpHead_Available)
                        ' collExistingDetails stays Nothing when the original head is available,
                        ' so makeKostenGRP_Detail then receives Nothing.
                        If bInstansOriginalKostenGrpHead_Available = False Then
                            collExistingDetails = MakeCollExistingDetails(objSapImportWork.KostenGrpHead_ID)
                        End If
                        objSapImportWork.cleanImportStatus()
                        bFirstVal = False
                    End If
                    objSapImportWork.makePSP_Detail(setComboBtTempFilter)
                    'KOSTMA
                    objSapImportWork.makeKostenGRP_Detail(collExistingDetails)


                End If
            Next

            '....erstmal machen
            objSapImportWork.KillNull()

            ' wenn kein BT.. dann alle als OBT markieren!
            If objSapImportWork.MaxBTNr <= 1 Then
                objSapImportWork.SetImportStatus_OHNE_BT(True)
            End If

            ' Reached only after all rows were processed. The not-found branch skips it.
            FunktionenNET.UnserKillNET(Me.SAP_Textdatei_PfadName, False, False, False)

        Else
            MsgBox(Me.SAP_Textdatei_PfadName & " nicht gefunden!", vbCritical Or vbSystemModal, "Hinweis")
            ' The missing-file case is flagged on the work object and still reaches PSP_Logging
            ' below, with PSP_ProjektID at 0.
            objSapImportWork.isGlobalError = True
        End If

        ' when finished ...

        objSapImportWork.PSP_Logging(FunktionenNET.OhnePfad(Me.SAP_Textdatei_PfadName, True))
        frmProgress.Close()
        Start_Import = PSP_ProjektID

    End Function

    ''' <summary>
    ''' Maps DINNummer to each existing detail of the given head, so makeKostenGRP_Detail can look
    ''' details up by DIN number.
    ''' </summary>
    Private Function MakeCollExistingDetails(lKostenGrpHead_ID As Integer) As Microsoft.VisualBasic.Collection
        Dim o As Object
        Dim strkey As String
        Dim listExistingDetails As List(Of SingleDBObj)
        Dim objKostenGrpDetail As cBaseKostenGrpDetail
        Dim collExistingDetails As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        objKostenGrpDetail = New cBaseKostenGrpDetail
        ' Collection.Add throws on a duplicate key, and resuming skips that entry. For a repeated
        ' DIN number, the first detail in DINNummer order is kept. Collection keys compare without
        ' regard to case.
        On Error Resume Next ' weil DINNummer schon vorkommebn kann ..

        ' An empty result gives an empty collection rather than Nothing.
        listExistingDetails = BPDBEngine.GetObjectResultList(objKostenGrpDetail.FullDatabaseName, GetType(cBaseKostenGrpDetail), "HeadID = " & lKostenGrpHead_ID, "DINNummer", Nothing, Nothing)
        For Each o In listExistingDetails
            strkey = CType(o, cBaseKostenGrpDetail).DINNummer
            collExistingDetails.Add(o, strkey)
        Next
        Return collExistingDetails
    End Function
End Class

#End Region
