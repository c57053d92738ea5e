' Hands backup and restore work to external applications that are created late-bound by their COM
' ProgID, choosing one of two ProgIDs by the database mode. The backup routines let the user pick
' projects or estimates in a multi-select frmAuswahl dialog and pass the chosen IDs, as the string
' the dialog returns, with a numeric mode to Backup. The restore routines set a mode string from
' the two global module flags where needed, start a restore and return the application's
' RestoreDateiname. Every routine releases the COM object after use, and each silently does
' nothing when its application could not be created.
Imports Qualevia.Allgemein.DB
Imports Qualevia.Allgemein.Translation
Imports Qualevia.Allgemein.FunktionenVB
Imports bp_Runtime.ModBpIniNET

Module modRestoreBackup

    Public Sub sichernKostenschaetzung()
    
        Dim sResult As String
        Dim koProj As cKoProjekt = New cKoProjekt
        ' DISTINCT with the inner join on BKBNet lists each project once, and only projects that
        ' own at least one estimate.
        Dim sSQL As String = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez "
        sSQL += "FROM [Projekt] INNER JOIN [BKBNet] ON [BKBNet].[ProjektID] = [Projekt].[ID] "
        sSQL += "ORDER BY [Projekt].[ProNr]"
        
        Dim listRet As List(Of Hashtable) = BPDBEngine.SetUpSELECT(koProj.FullDatabaseName, sSQL)
        If listRet.Count > 0 Then
        
            Dim frmSelect As New frmAuswahl
            frmSelect.typeOfObjects = koProj.GetType()
            frmSelect.bWithMultilineSelect = True
            frmSelect.CollOfHashtable = listRet
            Dim iIntPos As Integer = 0
            ' The dialog is pre-positioned on the active project; ID 0 is used when no project is
            ' active.
            If Not KoProjektAktuell Is Nothing Then
                iIntPos = KoProjektAktuell.ID
            End If
            frmSelect.lIDToPositionTo = iIntPos
            frmSelect.ShowDialog()
            sResult = frmSelect.RetIDs
            frmSelect.Dispose()
            If Not String.IsNullOrEmpty(sResult) Then
                Dim bak As Object = GetBackupApp()
                If bak IsNot Nothing Then
                    ' Mode 8 saves whole estimate sets of the projects picked, with their IDs as
                    ' returned by the dialog.
                    bak.Backup(8, sResult)
                    ' Releasing the wrapper right away frees the COM object now instead of when
                    ' the garbage collector runs; the same step follows every Backup and Restore
                    ' call below.
                    If System.Runtime.InteropServices.Marshal.IsComObject(bak) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bak)
                End If

            End If
        
        End If

    End Sub

    Public Sub teilsicherungKostenplanung()
        If KoProjektAktuell Is Nothing Then
            MsgBox(Trt("Kein Projekt aktiv!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("KPL-Teilsicherung"))
            Return
        End If
        ' This checks the project's in-memory collection; the list actually offered is read afresh
        ' from the database below.
        If KoProjektAktuell.KoBKBNetCol.Count <= 0 Then
            MsgBox(Trt("Keine Kalkulationen/Schätzungen in aktivem Projekt vorhanden!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("KPL-Teilsicherung"))
            Return
        End If
        Dim col As Collection = Nothing
        Dim bknet As cKoBKBNet = New cKoBKBNet
        Dim condition As String = "ProjektID = " & KoProjektAktuell.ID
        Dim sort As String = "ProjektID, NachLBoderDIN, bVergl, LfdNr, Bezeichnung"
        ' Rows are loaded for the active project only, in the order the dialog will show them.
        col = BPDBEngine.GetObjectResultColl(bknet.FullDatabaseName, GetType(cKoBKBNet), condition, sort, Nothing, Nothing)
        If col.Count > 0 Then
            Dim colNew As Collection = New Collection
            For Each bk As cKoBKBNet In col
                Dim bAdd As Boolean = True
                ' With the elements-only flag set, only estimates made after elements are kept;
                ' with the cost-planning-only flag set, those are dropped instead. With neither
                ' flag set, every row is kept.
                If GlobalIsElementeOnly AndAlso Not bk.IsSchaetzungNachELEMENTE Then
                    bAdd = False
                End If
                If GlobalIsKostenplanungOnly AndAlso bk.IsSchaetzungNachELEMENTE Then
                    bAdd = False
                End If
                If bAdd Then
                    ' The key "I" plus the ID keeps each estimate once; a repeated ID would make
                    ' Collection.Add throw.
                    colNew.Add(bk, "I" & CStr(bk.ID))
                End If
            Next
            col = colNew
            ' Because nothing is removed when neither flag is set, the list can only become empty
            ' here in one of the restricted modes, which is why the message text comes only from
            ' those flags.
            If col.Count <= 0 Then
                Dim sModul As String = ""
                Dim sWhat As String = ""
                If GlobalIsElementeOnly Then
                    sWhat = "Kalkulationen"
                    sModul = "Elemente-Teilsicherung"
                End If
                If GlobalIsKostenplanungOnly Then
                    sWhat = "Schätzungen"
                    sModul = "Schätzungs-Teilsicherung"
                End If
                MsgBox(Trt("Keine " & sWhat & " in aktivem Projekt vorhanden!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt(sModul))
                Return
            End If
            Dim frmSelect As frmAuswahl = New frmAuswahl
            frmSelect.Text = Trt("Kalkulations-/Schätzungsauswahl") & " '" & KoProjektAktuell.ProNr & "'"
            frmSelect.typeOfObjects = bknet.GetType()
            frmSelect.bWithMultilineSelect = True
            frmSelect.CollOfSingleDBObjects = colNew
            Dim iIntPos As Integer = 0
            If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then iIntPos = KoProjektAktuell.KoBKBNetAktuell.ID
            frmSelect.lIDToPositionTo = iIntPos
            frmSelect.ShowDialog()
            Dim sBKBNetIDs As String = frmSelect.RetIDs
            frmSelect.Dispose()
            If Not String.IsNullOrEmpty(sBKBNetIDs) Then
                Dim bak As Object = GetBackupApp()
                If bak IsNot Nothing Then
                    ' Mode 19 is the partial backup of the single estimates picked.
                    bak.Backup(19, sBKBNetIDs)
                    If System.Runtime.InteropServices.Marshal.IsComObject(bak) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bak)
                End If
            End If
        End If
    End Sub

    Public Sub sichernProjekte()

        Dim iIntPos As Integer = 0
        Dim sPos As String = ""
        If Not KoProjektAktuell Is Nothing Then
            iIntPos = KoProjektAktuell.ID
            sPos = KoProjektAktuell.ProNr
        End If
        ' The selection helper receives the active project's ID so it can position on it; 0 means
        ' no project is active.
        Dim colResult As Collection = projektAuswahlMultiGlobal(True, iIntPos)
        If colResult.Count > 0 Then
            Dim proj As cBaseProjekt
            Dim sString As String = ""
            ' IDs are joined with commas, e.g. projects 3 and 7 give "3,7," and then "3,7" once
            ' the trailing comma is cut below.
            For Each proj In colResult
                sString = sString & proj.ID.ToString & ","
            Next
            If sString.EndsWith(",") Then sString = sString.Substring(0, sString.Length - 1)
            If Not String.IsNullOrEmpty(sString) Then
                Dim bak As Object = GetBackupApp()
                ' Mode 99 is the project backup, fed with the comma-separated ID list.
                Dim iMode As Short = 99
                If bak IsNot Nothing Then
                    bak.Backup(iMode, sString)
                    If System.Runtime.InteropServices.Marshal.IsComObject(bak) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bak)
                End If
            End If

        End If

    End Sub

    Public Function zuruecksichernKostenschaetzung() As String
        zuruecksichernKostenschaetzung = ""
        Dim sRet2Return As String = ""
        Dim rest As Object = GetRestoreApp()
        If rest Is Nothing Then Return sRet2Return
        ' The mode defaults to KOMBI; when both flags are set, KPLONLY wins because it is assigned
        ' last.
        Dim sMode = "KOMBI"
        If GlobalIsElementeOnly = True Then sMode = "ELEONLY"
        If GlobalIsKostenplanungOnly = True Then sMode = "KPLONLY"
        ' The mode has to be set before RestoreKOS runs so the restore application knows which
        ' kind of data to bring back.
        rest.KoplaMode = sMode
        rest.RestoreKOS()
        ' The file name is read from the object after the restore and returned; the function
        ' returns an empty string when the application could not be created.
        sRet2Return = rest.RestoreDateiname
        If System.Runtime.InteropServices.Marshal.IsComObject(rest) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rest)
        Return sRet2Return
    End Function

    Public Function teilruecksicherungKostenplanung() As String
        
        teilruecksicherungKostenplanung = ""
        Dim sFP2Open As String = ""
        Dim rest As Object = GetRestoreApp()
        If rest Is Nothing Then Return sFP2Open
        ' Same mode selection as in the full restore, here followed by the partial restore
        ' RestoreKOB.
        Dim sMode = "KOMBI"
        If GlobalIsElementeOnly = True Then sMode = "ELEONLY"
        If GlobalIsKostenplanungOnly = True Then sMode = "KPLONLY"
        rest.KoplaMode = sMode
        rest.RestoreKOB()
        sFP2Open = rest.RestoreDateiname
        If System.Runtime.InteropServices.Marshal.IsComObject(rest) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rest)
        Return sFP2Open
        
    End Function

    Public Function ruecksicherungProjekt() As String
        ruecksicherungProjekt = ""
        Dim sFP2Open As String = ""
        Dim rest As Object = GetRestoreApp()
        If rest Is Nothing Then Return sFP2Open
        ' Project restore takes no mode, so the global flags play no part here.
        rest.RestoreProjekt()
        sFP2Open = rest.RestoreDateiname
        If System.Runtime.InteropServices.Marshal.IsComObject(rest) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rest)
        Return sFP2Open
    End Function

    Public Function ruecksicherungELEMENTKATALOG() As String
        ruecksicherungELEMENTKATALOG = ""
        Dim sFP2Open As String = ""
        Dim rest As Object = GetRestoreApp()
        If rest Is Nothing Then Return sFP2Open
        ' The element catalogue restore hands back its file name directly as the return value.
        sFP2Open = rest.RestoreEKT_NET
        If System.Runtime.InteropServices.Marshal.IsComObject(rest) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rest)
        Dim sCache As String = WinPfad("ELEMENTE", False) & "ELKAT_Net_Cache.BP3DB"
        ' The cached catalogue file in the ELEMENTE folder is deleted after every restore attempt,
        ' whatever name came back, so a later load does not use a copy built before the restore.
        If UexistNet(sCache, False, False) Then UnserKillNET(sCache, False, False, False)
        Return sFP2Open
    End Function

    Public Sub sichernELEMENTKATALOG()
        Dim bak As Object = GetBackupApp()
        If bak IsNot Nothing Then
            Dim iMode As Short = 20
            If bak IsNot Nothing Then
                ' Mode 20 saves the element catalogue; it takes no ID list, so the string "0" is
                ' passed.
                bak.Backup(iMode, "0")
                If System.Runtime.InteropServices.Marshal.IsComObject(bak) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bak)
            End If
        End If
    End Sub

    Private Function GetRestoreApp() As Object
        GetRestoreApp = Nothing
        Dim sAppKey As String
        ' Database mode 1 selects the bp_Restore application, any other mode the bp_RestoreSQL
        ' one.
        If BPDBEngine.GetDBMode() = 1 Then
            sAppKey = "bp_Restore.RestoreApp"
        Else
            sAppKey = "bp_RestoreSQL.RestoreApp"
        End If
        Try
            ' CreateObject resolves the ProgID at run time, so all members called on the result
            ' are late-bound.
            GetRestoreApp = CreateObject(sAppKey)
        Catch ex As Exception
            ' On failure the user is told which ProgID could not be created, and Nothing is
            ' returned for the caller to check.
            MsgBox(Trt("Fehler beim Initialisieren des Objektes") + " " + sAppKey, vbCritical + vbSystemModal, Trt("Rücksichern") & " - " & Trt("aus Access"))
            Return Nothing
        End Try
    End Function

    Private Function GetBackupApp() As Object
        GetBackupApp = Nothing
        Dim sAppKey As String
        ' The same database-mode rule chooses between the two backup applications.
        If BPDBEngine.GetDBMode() = 1 Then
            sAppKey = "bp_Backup.BackupApp"
        Else
            sAppKey = "bp_BackupSQL.BackupApp"
        End If
        Try
            GetBackupApp = CreateObject(sAppKey)
        Catch ex As Exception
            MsgBox(Trt("Fehler beim Initialisieren des Objektes") + " " + sAppKey, vbCritical + vbSystemModal, Trt("Sichern"))
            Return Nothing
        End Try
    End Function

End Module
