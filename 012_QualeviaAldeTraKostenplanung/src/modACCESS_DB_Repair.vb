' Repairs an Access database file by compacting it into a temporary file and copying the result
' back over the original, with message boxes, a wait cursor and an optional progress meter.
' RepairDataOk drives the whole process: it makes a working copy and checks that the original can
' be opened exclusively. It then compacts the copy into a ".NEW" file, validates the size of the
' result and replaces the original. OpenDatabase, IsPasswordProtected and the two close helpers
' share one rule: every open is followed by a close and a DBEngine.Idle(dbFreeLocks) call, so that
' the next file operation is not blocked by a lingering lock.
Option Explicit On

Imports BPDatentypen
Imports Qualevia.Allgemein.DB

Module modACCESS_DB_Repair

    ''' <summary>
    ''' Arguments for DBEngine.Idle; this module only ever passes dbFreeLocks.
    ''' </summary>
    Public Enum IdleEnum
        dbFreeLocks = 1
        dbRefreshCache = 8
    End Enum

    ''' <summary>
    ''' Reports an error through the bp_Runtime.bp_Fehler COM object and returns the user's choice.
    ''' If the object cannot be created, On Error Resume Next leaves the result at Cancel. A nonzero
    ''' lErrNr is raised first so that Err carries that number. In design mode a Retry answer stops
    ''' in the debugger.
    ''' </summary>
    Private Function EMI(ByVal oErr As Object, Optional ByVal sMsgText As String = "", Optional ByVal sMsgTitel As String = "", Optional ByVal bNoErrMsg As Boolean = False, Optional ByVal lErrNr As Integer = 0) As MsgBoxResult
        Dim Ergebnis As MsgBoxResult = MsgBoxResult.Cancel

        Dim oFehler As Object = Nothing

        On Error Resume Next

        If lErrNr <> 0 Then Err.Raise(lErrNr)


        oFehler = CreateObject("bp_Runtime.bp_Fehler")
        If bNoErrMsg Then oFehler.NoVisibleNextMsg = True
        Ergebnis = oFehler.EMI(oErr, sMsgText, sMsgTitel)

        If modDebug.IsDesignNET() Then
            If Ergebnis = MsgBoxResult.Retry Then
                Stop
            End If
        End If
        EMI = Ergebnis
    End Function

    ''' <summary>
    ''' Returns True without doing anything unless GETDBMode() is 1. In quick mode the original file
    ''' is compacted directly; otherwise a copy named from the split path parts plus "_Kopie" is
    ''' compacted, so the original stays intact until a validated result exists.
    ''' </summary>
    Public Function RepairDataOk(ByVal paraActiveForm As Windows.Forms.Form, ByVal paraStrDateiOrig As String,
                                 Optional ByVal paraBoolNoMsg As Boolean = False, Optional ByVal paraBoolQuick As Boolean = False) As Boolean

        RepairDataOk = True

        If BPDBEngine.GETDBMode() <> 1 Then
            Exit Function
        End If


        Dim oErrorNumber As Integer
        Dim oDeb As bp_Databasewrapper.DBEngine = New bp_Databasewrapper.DBEngineClass()
        Dim file1 As String = ""
        Dim res As Integer = 0
        Dim myDb As bp_Databasewrapper.Database = Nothing
        Dim bpMeter As Object = Nothing
        Dim sPath As String = ""

        On Error GoTo L0

        Dim sANW_Pfad As String = ""
        Dim sANW_OrigName As String = ""
        Dim sANW_Doppelpunkt As String = ""
        Dim sANW_NurAnwName As String = ""
        Dim sANW_Punkt As String = ""
        Dim sANW_Extension As String = ""
        Dim sANW_NurName As String = ""

        FunktionenNET.File_SplitPath(paraStrDateiOrig, sANW_Pfad, sANW_OrigName, sANW_Doppelpunkt, sANW_NurAnwName, sANW_Punkt, sANW_Extension, sANW_NurName)

        ' In quick mode res stays 0 and file1 equals the original, so the copy-failure branch
        ' below cannot fire and the later deletions of file1 are guarded by the inequality check.
        If paraBoolQuick Then
            file1 = paraStrDateiOrig
        Else
            file1 = sANW_NurName & "_Kopie" & sANW_Extension

            If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor
            If FunktionenNET.UexistNet(file1, False, True) Then FunktionenNET.UnserKillNET(file1, True, False, True)

            '*.accdb > Abweichung
            FunktionenNET.UFileCopyNET(paraStrDateiOrig, file1, res, False, False, True, True, True)
            If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.Default
        End If

        ' UFileCopyNET reports failure through res; any value above 0 aborts before anything is
        ' compacted.
        If res > 0 Then
            If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.Default
            If Not paraBoolNoMsg Then
                MsgBox(Trt("FileCopy nicht gelungen!") & Chr(10) & Trt("Quelle") & ": " & paraStrDateiOrig & Chr(10) & Trt("Ziel") & ": " & file1, vbCritical Or vbQuestion Or vbSystemModal, FunktionenNET.OhnePfad(paraStrDateiOrig, False))
            End If
            RepairDataOk = False
            Exit Function
        End If

        If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor
        ' Replaces the last three characters with NEW, e.g. "Daten_Kopie.mdb" becomes
        ' "Daten_Kopie.NEW", while "Daten_Kopie.accdb" becomes "Daten_Kopie.acNEW".
        ' CompactDatabase needs a target that does not exist, so a leftover file is deleted and
        ' its survival is treated as a permissions failure.
        sPath = file1.Substring(0, file1.Length - 3) & "NEW"
        If FunktionenNET.UexistNet(sPath, False, True) Then Kill(sPath)

        If FunktionenNET.UexistNet(sPath, False, True) Then
            If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.Default
            If Not paraBoolNoMsg Then
                MsgBox(Trt("...Reparieren der Datei fehlgeschlagen!") & Chr(10) & paraStrDateiOrig & Chr(10) & Trt("Zugriffsrechte?"), vbCritical Or vbQuestion Or vbSystemModal, FunktionenNET.OhnePfad(sPath, False))
            End If
            RepairDataOk = False
            Exit Function
        End If

        If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor
        On Error Resume Next

        ' Opening the original exclusively tests whether another process holds it; failure is
        ' recorded as res = 3, which selects the "in use" message at the end.
        myDb = OpenDatabase(paraActiveForm, paraStrDateiOrig, True, False, ";pwd=", False)
        If myDb Is Nothing Then
            res = 3
        End If
        Call DB_CloseDataBase(myDb)
        oDeb.Idle(IdleEnum.dbFreeLocks)

        ' First attempt: compact with a progress meter. Any result is final here, because this
        ' branch always exits.
        If res = 0 Then
            'easy going mit BPMeter
            On Error Resume Next ' vorstehender Fehler soll ignoriert werden
            bpMeter = CreateObject("bp_Runtime.bp_Meter")
            bpMeter.AllgmeterInit()
            oErrorNumber = 0
            If paraActiveForm IsNot Nothing Then oErrorNumber = paraActiveForm.Handle
            With bpMeter
                .AllgmeterStart(oErrorNumber, FunktionenNET.OhnePfad(paraStrDateiOrig, False), Trt("Reparieren der Datenbank l" & Chr(228) & "uft..."), 0, 100, False)
                .AllgmeterUpdate(50)
                Application.DoEvents()
            End With

            Err.Clear()
            On Error GoTo L0

            ' Any failure to open without a password, whatever its cause, counts as protected and
            ' selects the password connect string.
            If IsPasswordProtected(paraActiveForm, file1) Then
                oDeb.Idle(IdleEnum.dbFreeLocks)
                oDeb.CompactDatabase(file1, sPath, , , ";pwd=<DB_PASSWORD>")
            Else
                oDeb.Idle(IdleEnum.dbFreeLocks)
                oDeb.CompactDatabase(file1, sPath)
            End If

            On Error Resume Next
            bpMeter.AllgmeterEnd()
            If System.Runtime.InteropServices.Marshal.IsComObject(bpMeter) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bpMeter)
            bpMeter = Nothing
            Err.Clear()

            On Error GoTo L0
            If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor

            ' Accepts the compacted file if it exists and is both over 100 bytes and over a
            ' twentieth of the original's size, or if it is over 150000 bytes regardless. Example:
            ' a 2,000,000 byte original needs a result over 100,000 bytes unless it exceeds
            ' 150000.
            If ((FunktionenNET.UexistNet(sPath, False, True)) AndAlso
                        (FileLen(sPath) > 100) AndAlso
                        (FileLen(sPath) > FileLen(paraStrDateiOrig) / 20)) OrElse
                        (FileLen(sPath) > 150000) Then

                ' Overwrites the original with the compacted file; the working copy and the .NEW
                ' file are deleted only after the copy reports success and the original exists
                ' again.
                FunktionenNET.UFileCopyNET(sPath, paraStrDateiOrig, res, False, False, True, False, False)

                If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor
                If res = 0 AndAlso FunktionenNET.UexistNet(paraStrDateiOrig, False, True) Then
                    If file1 <> paraStrDateiOrig Then FunktionenNET.UnserKillNET(file1, True, True, True)
                    If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor
                    FunktionenNET.UnserKillNET(sPath, True, False, True)
                    RepairDataOk = True
                Else
                    If Not paraBoolNoMsg Then MsgBox(Trt("Reparieren nicht gelungen!"), vbCritical Or vbQuestion Or vbSystemModal, paraStrDateiOrig)
                    RepairDataOk = False
                End If
            Else
                If Not paraBoolNoMsg Then MsgBox(Trt("Reparieren nicht gelungen!"), vbCritical Or vbQuestion Or vbSystemModal, paraStrDateiOrig)
                RepairDataOk = False
            End If

            If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.Default
            Exit Function
        ElseIf paraBoolNoMsg Then
            If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.Default
            RepairDataOk = False
            Exit Function
        End If

        If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor


        ' Second attempt, reached only when the exclusive open failed: compacts without the meter
        ' and without the 150000 byte override in the size check.
        If IsPasswordProtected(paraActiveForm, file1) Then
            oDeb.Idle(IdleEnum.dbFreeLocks)
            oDeb.CompactDatabase(file1, sPath, , , ";pwd=<DB_PASSWORD>")
        Else
            oDeb.Idle(IdleEnum.dbFreeLocks)
            oDeb.CompactDatabase(file1, sPath)
        End If

        If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor

        If ((FunktionenNET.UexistNet(sPath, False, True)) AndAlso
                    ((FileLen(sPath) > 100) AndAlso
                    (FileLen(sPath) > FileLen(paraStrDateiOrig) / 20))) Then

            ' The original is deleted only when its size differs from the compacted file; equal
            ' sizes leave it in place, skip the copy and keep res at 3, so the success test below
            ' fails.
            If FileLen(paraStrDateiOrig) <> FileLen(sPath) Then
                If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor
                FunktionenNET.UnserKillNET(paraStrDateiOrig, True, False, True)
            End If

            If FunktionenNET.UexistNet(paraStrDateiOrig, False, True) = False Then
                If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor
                FunktionenNET.UFileCopyNET(sPath, paraStrDateiOrig, res, False, True, True, False, False)
            End If

            ' Success needs the copy to report res = 0 and the restored original to exist, to be
            ' over a twentieth of the working copy's size and to differ from it in size.
            If res = 0 And FunktionenNET.UexistNet(paraStrDateiOrig, False, True) AndAlso
                FileLen(paraStrDateiOrig) > FileLen(file1) / 20 AndAlso
                FileLen(paraStrDateiOrig) <> FileLen(file1) Then


                FunktionenNET.UnserKillNET(file1, True, True, True)
                FunktionenNET.UnserKillNET(sPath, True, False, True)
                RepairDataOk = True
                If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.Default
                Exit Function
            ElseIf FunktionenNET.UexistNet(paraStrDateiOrig, False, True) = False Then
                If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.WaitCursor
                FunktionenNET.UFileCopyNET(file1, paraStrDateiOrig, res, False, True, True, False, False)
            End If
        End If


        ' res selects the message: 2 and 3 have their own texts, and any other value gets the
        ' generic copy/in-use text.
        If res = 2 Then
            If Not paraBoolNoMsg Then MsgBox(Trt("FileCopy nicht gelungen!") & " - " & Trt("Fehler:") & res.ToString(), vbInformation Or vbSystemModal, "")
        ElseIf res = 3 Then
            If Not paraBoolNoMsg Then MsgBox(Trt("Öffnen nicht gelungen!") & vbCrLf & paraStrDateiOrig & Trt(" in Verwendung?"), vbCritical Or vbQuestion Or vbSystemModal, "")
        Else
            If Not paraBoolNoMsg Then MsgBox(Trt("FileCopy nicht gelungen!") & vbCrLf & paraStrDateiOrig & Trt(" in Verwendung?"), vbCritical Or vbQuestion Or vbSystemModal, "")
        End If
        If file1 <> paraStrDateiOrig AndAlso FunktionenNET.UexistNet(file1, False, True) Then FunktionenNET.UnserKillNET(file1, True, False, True)
        RepairDataOk = False

        If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.Default
        Exit Function

' Central error handler. Retry re-executes the failing statement, Ignore continues after it, and
' any other answer returns False. With messages suppressed every error returns False.
L0:
        If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.Default
        If Err.Number > 0 And Not paraBoolNoMsg Then
            Select Case EMI(Err, Chr(10) & Trt("...Reparieren der Datei fehlgeschlagen!") & Chr(10) & paraStrDateiOrig, "RepairData")
                Case MsgBoxResult.Retry
                    Resume
                Case MsgBoxResult.Ignore
                    Resume Next
            End Select
            RepairDataOk = False
        ElseIf Err.Number > 0 Then
            RepairDataOk = False
        End If
        If paraActiveForm IsNot Nothing Then paraActiveForm.Cursor = Cursors.Default

        ' The meter and an open database may still be held when an error jumps here; On Error GoTo
        ' -1 clears the active error so the cleanup can run under Resume Next.
        If bpMeter IsNot Nothing Then
            On Error GoTo -1
            On Error Resume Next
            bpMeter.AllgmeterEnd()
            System.Runtime.InteropServices.Marshal.ReleaseComObject(bpMeter)
            bpMeter = Nothing
            Err.Clear()
        End If

        If myDb IsNot Nothing Then Call DB_CloseDataBase(myDb)

    End Function

    ''' <summary>
    ''' Opens a database with up to eight attempts, 10 ms apart, pumping messages between them and
    ''' restoring the form's cursor on exit. It returns Nothing on failure and raises the last error
    ''' only when bRaiseError is True. An empty file name returns Nothing without an error.
    ''' </summary>
    Private Function OpenDatabase(ByVal parActiveForm As System.Windows.Forms.Form, sDbName As String, Optional ByVal bExclusive As Boolean = False, Optional ByVal bReadOnly As Boolean = False, Optional ByVal sConnect As String = ";pwd=", Optional ByVal bRaiseError As Boolean = False) As bp_Databasewrapper.Database
        OpenDatabase = Nothing
        Dim nSaveErrorNum As Integer
        Dim sSaveErrorDescription As String, sSaveErrorSource As String, nError As Integer, nSaveError As Integer = Nothing
        Dim oCursor As Windows.Forms.Cursor = Nothing

        If parActiveForm IsNot Nothing AndAlso parActiveForm.Cursor IsNot Nothing Then
            oCursor = parActiveForm.Cursor
        Else
            oCursor = Cursors.WaitCursor
        End If


        Dim myDbtmp As bp_Databasewrapper.Database

        On Error Resume Next


        ' Exactly ";pwd=" gets the module's password appended; any other string, including "", is
        ' passed unchanged.
        If sConnect = ";pwd=" Then
            sConnect = sConnect & "<DB_PASSWORD>"
        End If

        Dim DBEngine As bp_Databasewrapper.DBEngine = New bp_Databasewrapper.DBEngineClass()

        If sDbName <> "" Then
            Dim iCount As Integer = 0
            Do
                Err.Clear()
                myDbtmp = DBEngine.OpenDatabase(sDbName, bExclusive, bReadOnly, sConnect)
                If Err.Number = 0 AndAlso myDbtmp IsNot Nothing Then
                    OpenDatabase = myDbtmp
                    Exit Do
                Else
                    DBEngine.Idle(IdleEnum.dbFreeLocks)
                    ' In SQL mode the loop stops after the third failed attempt.
                    If FunktionenNET.IsSQLMode() AndAlso iCount > 1 Then Exit Do
                    If parActiveForm IsNot Nothing Then parActiveForm.Cursor = Cursors.WaitCursor

                    ' On the fifth attempt: a missing file becomes error 53 and ends the loop. An
                    ' exclusive open that failed without an error number is given 3356, so that
                    ' the test below stops retrying.
                    If iCount = 4 Then
                        nSaveError = Err.Number
                        If Not FunktionenNET.UexistNet(sDbName, False, True) Then
                            Err.Number = 53
                            Err.Description = Trt("Datei nicht gefunden") & "  " & sDbName
                            Exit Do
                        Else
                            Err.Number = nSaveError
                            If bExclusive And nSaveError = 0 Then nSaveError = 3356
                        End If
                    End If

                    ' nSaveError is only set when iCount is 4, so both conditions can first hold
                    ' there and stop the loop after five attempts; other errors use all eight.
                    If ((nSaveError = 3024) And (iCount > 3)) Or ((nSaveError = 3356) And (iCount >= 3)) Then
                        Exit Do
                    End If
                    System.Threading.Thread.Sleep(10)
                    Application.DoEvents()
                End If
                iCount = iCount + 1
            Loop Until iCount > 7
        End If

        ' Err still holds the last attempt's error only if no attempt succeeded, since a success
        ' clears it and exits the loop.
        If Err.Number Then
            nSaveErrorNum = Err.Number
            sSaveErrorDescription = Err.Description
            sSaveErrorSource = Err.Source
            OpenDatabase = Nothing
            If bRaiseError = True Then
                On Error GoTo 0
                Err.Number = nSaveErrorNum
                Err.Description = sSaveErrorDescription
                If parActiveForm IsNot Nothing Then parActiveForm.Cursor = oCursor
                Err.Raise(nSaveErrorNum, sSaveErrorSource, sSaveErrorDescription)
            Else
                Err.Clear()
            End If
        End If

        If parActiveForm IsNot Nothing Then parActiveForm.Cursor = oCursor

    End Function

    ''' <summary>
    ''' Closes the database and swallows any exception, showing it only in design mode; a Nothing
    ''' argument ends up in the Catch as well.
    ''' </summary>
    Private Sub CloseDatabase(ByVal myDataBase As bp_Databasewrapper.Database)
        Dim sDBName As String = ""
        If myDataBase IsNot Nothing AndAlso myDataBase.name IsNot Nothing Then
            sDBName = myDataBase.name
        End If

        Try
            myDataBase.Close_it()
        Catch ex As Exception
            If modDebug.IsDesignNET Then
                MsgBox("Fehler in Private Sub CloseDatabase von Modul modACCESS_DB_Repair" & vbCrLf & "Exception-Message:" & ex.Message,
                       vbCritical Or vbQuestion Or vbSystemModal, "IsDesign:" & sDBName)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Closes the database, sets the caller's variable to Nothing through ByRef and frees locks.
    ''' The result is True when Err is 0 after the close. The handler resumes after any failing
    ''' statement, so the cleanup steps still run.
    ''' </summary>
    Private Function DB_CloseDataBase(ByRef db As bp_Databasewrapper.Database) As Boolean
        Dim bRes As Boolean

        bRes = True
        Dim sDBName As String = ""
        If db IsNot Nothing AndAlso db.name IsNot Nothing Then
            sDBName = db.name
        End If

        On Error GoTo L0

        Err.Clear()
        Dim oDeb As bp_Databasewrapper.DBEngine = New bp_Databasewrapper.DBEngineClass()

        If db IsNot Nothing Then CloseDatabase(db)
        db = Nothing

        bRes = (Err.Number = 0)

        oDeb.Idle(IdleEnum.dbFreeLocks)
        Err.Clear()
        DB_CloseDataBase = bRes
        Exit Function
L0:
        '*** Debug-Ausgabe
        If modDebug.IsDesignNET Then
            MsgBox("Fehler beim Schließen der Datenbank" & vbCrLf & "System: " & Err.Description, vbCritical Or vbQuestion Or vbSystemModal, "IsDesign: " & sDBName)
            Resume Next
        Else
            Resume Next
        End If

    End Function

    ''' <summary>
    ''' Tries an open with an empty connect string, which OpenDatabase does not extend with the
    ''' password. A Nothing result or a raised error both yield True.
    ''' </summary>
    Private Function IsPasswordProtected(ByVal parForm As Windows.Forms.Form, sAccessDB As String) As Boolean
        Dim myDb As bp_Databasewrapper.Database = Nothing

        IsPasswordProtected = False
        On Error GoTo L1

        myDb = OpenDatabase(parForm, sAccessDB, False, False, "")

' Shared exit for both paths; L1 resumes here after setting True, so a database opened before an
' error is still closed.
L0:
        If myDb IsNot Nothing Then
            CloseDatabase(myDb)
            myDb = Nothing
        Else
            IsPasswordProtected = True
        End If
        Exit Function

L1:
        IsPasswordProtected = True
        Resume L0
    End Function

End Module
