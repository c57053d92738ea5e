' Gathers shared helpers for locating program executables and special folders, splitting and
' parsing paths and delimited strings, checking, copying and deleting files, and small window,
' registry, process and number-parsing tasks. Several file routines branch on
' BPDBEngine.GETDBMode(): above DBACCESS, certain names are checked, copied or deleted through
' BPDBEngine server calls, and other cases fall back to System.IO. Folders come from WinPfad, and
' settings come from Calletra_Eintrag and Calletra_Schreiben. bIstEntwicklungNET and
' getNewDotNetSubPfad cache their first check in Static locals, so that check decides the answer
' for the rest of the process. UParseString passes a ByRef position between calls so a caller can
' walk a delimited string piece by piece.
Imports Microsoft.VisualBasic.ControlChars
Imports Qualevia.Allgemein.DB
Imports System.Windows.Forms
Imports System
Imports System.Collections.Generic
Imports System.Globalization


Public Module FunktionenNET

    'Wrapper-Functions


    Function WindowspfadNET() As String
        ' Expands %windir% and makes sure it ends in a backslash so callers can append a file name
        ' directly, e.g. "C:\Windows" becomes "C:\Windows\".
        Dim strWinPath As String = Environment.ExpandEnvironmentVariables("%windir%")
        If Not strWinPath.EndsWith("\") Then strWinPath = strWinPath & "\"
        WindowspfadNET = strWinPath
    End Function

    ''' <summary>
    ''' Reports whether a fixed marker file exists in the Windows folder; the result decides whether
    ''' developer message boxes elsewhere in this module appear.
    ''' </summary>
    Public Function bIstEntwicklungNET() As Boolean
        Try
            ' Static locals keep their values between calls, so the disk check runs once per
            ' process and later calls return the cached flag even if the file appears or
            ' disappears.
            Static bAlreadyLookedFor As Boolean
            Static bIstEntwicklungFound As Boolean
            If Not bAlreadyLookedFor Then 'einmal..
                ' Passing True for parDontLook4SQLTables keeps UexistNet on the local disk instead
                ' of the database server.
                bIstEntwicklungFound = UexistNet(WindowspfadNET() & "Calletra32.lic", False, True)
                bAlreadyLookedFor = True
            End If

            bIstEntwicklungNET = bIstEntwicklungFound
        Catch ex As Exception
            ' Any failure reports False, which suppresses the developer messages.
            bIstEntwicklungNET = False
        End Try
    End Function

    'Weiterburastellung
    Public Function getNewDotNetSubPfad() As String
        ' The folder name carries its trailing separator; Left(SNet, Len(SNet) - 1) strips it
        ' again to test the folder itself.
        Dim SNet As String = "DotNet" & "\"
        ' iOK is Static: 0 means not yet checked, 1 means the folder exists, 2 means it is
        ' missing; only the first call touches the disk.
        Static iOK As Int32

        If iOK = 0 Then 'einmal checken
            Dim sProgDir As String
            sProgDir = WinPfad("Programm", False)
            If UexistNet(sProgDir & Left(SNet, Len(SNet) - 1), True, True) Then
                iOK = 1
            Else
                iOK = 2
                ' The message appears only in design mode; because the box is modal, the second
                ' check afterwards counts a folder created while it was open.
                If IsDesignNET() Then MsgBox("DotNet-Pfad existiert nicht!", vbSystemModal, "bIstEntw.")
                If UexistNet(sProgDir & Left(SNet, Len(SNet) - 1), True, True) Then iOK = 1
            End If
        End If

        ' An empty result tells GetEXEmitPfad to use the older per-program sub-folders instead.
        If iOK = 2 Then
            getNewDotNetSubPfad = "" 'alter Pfad als Default
        Else
            getNewDotNetSubPfad = SNet
        End If
    End Function
    'Ergänzung: Pfad liefernde Funktion (KalkBA/-BI/F/-Mod:GetEXEmitPfad)
    Public Function GetEXEmitPfad(ByVal sExe As String) As String
        Dim SSubDir As String = "" 'eg. "NetElekat\"

        ' The input itself is the default result; names of four characters or fewer leave here
        ' unchanged, and other names without ".EXE" only get their separators replaced.
        GetEXEmitPfad = sExe

        If Len(sExe) <= 4 Then Exit Function

        ' Only names ending in ".EXE", in any case, are mapped to a folder.
        Select Case UCase(Right(sExe, 4))
            Case ".EXE"
                'gehts überhaupt in einen Unterpfad?
                Select Case UCase(OhnePfad(sExe, True)) '25.09.2007 bei Zugriff immer Uppercase-ExeName!
                    ' The upper-cased name without folder and extension picks the sub-folder, e.g.
                    ' "c:\x\AdressManager.exe" yields "ADRESSMANAGER" and so "NetAdr\".
                    Case "KOSTENPLANUNG", "KOPLAELE", "ELEMENTKALKULATION"
                        SSubDir = "NetKos\"
                    Case "ADRESSMANAGER"
                        SSubDir = "NetAdr\"
                    Case "BPELESTARTER"
                        SSubDir = "NetElekat\"
                    Case "BPNET_MDI_LESENLB"
                        SSubDir = "NetMDILB\"
                    Case "BPPOPEMAIL"
                        SSubDir = "NetBPPopEmail\"
                    ' "Druck.Net.exe" loses only its last extension and matches as "DRUCK.NET".
                    Case "DRUCK.NET"
                        SSubDir = "NetDruck\"
                End Select
                ' Programs without a listed sub-folder sit directly in the program folder.
                If SSubDir = "" Then
                    GetEXEmitPfad = WinPfad("Programm", False) & OhnePfad(sExe, False)
                Else
                    ' When the shared DotNet folder exists, every listed program is taken from
                    ' there and its own sub-folder is ignored: "BPEleStarter.exe" becomes program
                    ' folder & "DotNet\BPEleStarter.exe", otherwise program folder &
                    ' "NetElekat\BPEleStarter.exe".
                    Dim SSubDirDotNet As String = getNewDotNetSubPfad()
                    If SSubDirDotNet <> "" Then
                        GetEXEmitPfad = WinPfad("Programm", False) & SSubDirDotNet & OhnePfad(sExe, False) 'neu DotNet
                    Else
                        GetEXEmitPfad = WinPfad("Programm", False) & SSubDir & OhnePfad(sExe, False) 'alt (eg. e:\C32\Bpserver\NetElekat)!
                    End If
                End If
        End Select
        ' The program started from this path takes its folder from it, so its separators are this system's.
        GetEXEmitPfad = GetEXEmitPfad.Replace("\"c, IO.Path.DirectorySeparatorChar)

    End Function
    ''' <summary>
    ''' Returns the file part of a path, with or without its extension, through System.IO.Path; an
    ''' empty input, or a path the Path call rejects, yields "".
    ''' </summary>
    Public Function OhnePfad(ByVal parDateiMitPfad As String, ByVal parOhneExt As Boolean) As String

        Dim strRet As String = ""

        Dim strDateiWPfad As String = parDateiMitPfad
        Try
            If strDateiWPfad <> "" Then
                Dim strRetOhnePfad As String = ""
                If parOhneExt Then
                    strRetOhnePfad = System.IO.Path.GetFileNameWithoutExtension(strDateiWPfad)
                Else
                    strRetOhnePfad = System.IO.Path.GetFileName(strDateiWPfad)
                End If
                strRet = strRetOhnePfad
            End If

        Catch ex As Exception
            ' strRet is still "" when the Path call threw, so the caller gets an empty name rather
            ' than an exception.
            OhnePfad = strRet
            Exit Function
        End Try
        OhnePfad = strRet

    End Function
    ''' <summary>
    ''' Splits a path into drive, folder, file name, extension and combinations of these, all
    ''' through ByRef outputs.
    ''' </summary>
    Public Sub File_SplitPath(ByVal sparPathTotal As String, ByRef sparDrive As String, _
                              ByRef sparDir As String, ByRef sparFile As String, ByRef sparDirWithDrive As String, _
                              ByRef sparFileWithoutExt As String, ByRef sparExt As String, ByRef sparTotalWithoutExt As String)

        ' Every output is reset first, so the early exits for Nothing or blank input leave them
        ' all as "".
        sparDrive = ""
        sparDir = ""
        sparFile = ""
        sparDirWithDrive = ""
        sparFileWithoutExt = ""
        sparExt = ""
        sparTotalWithoutExt = ""

        If sparPathTotal Is Nothing Then Exit Sub
        If sparPathTotal.Trim() = "" Then Exit Sub 'Bei 27.05.09

        Dim sepchar As String = System.IO.Path.DirectorySeparatorChar.ToString()

        ' A drive is recognised only when the trimmed path is longer than two characters and its
        ' second character is ":", e.g. "C:\a\b.txt" gives "C:"; a bare "C:" gives no drive.
        If sparPathTotal.Trim().Length > 2 Then
            If sparPathTotal.Trim().Substring(1, 1).Contains(":") Then
                sparDrive = sparPathTotal.Trim().Substring(0, 2)
            End If
        End If

        ' The file name comes from the untrimmed path while the folder uses the trimmed one;
        ' GetFileName returns "" for a path ending in a separator.
        sparFile = System.IO.Path.GetFileName(sparPathTotal)

        If sparDrive <> "" Then
            If sparPathTotal.Trim().Length > 2 Then
                ' Drops the two drive characters; the folder string still holds the file name at
                ' this point.
                sparDir = sparPathTotal.Trim().Substring(2)
            End If
        Else
            ' A path without a drive (a network path or one of this machine) keeps its folders.
            sparDir = sparPathTotal.Trim()
        End If

        If sparFile <> "" Then
            ' Cuts the file name's length off the end of the folder string: for "C:\a\b.txt" the
            ' folder "\a\b.txt" (8 characters) loses "b.txt" (5) and becomes "\a\".
            If sparPathTotal.Trim().Length > 2 AndAlso sparDir.Length >= sparFile.Length Then
                sparDir = sparDir.Trim().Substring(0, sparDir.Length - sparFile.Length)
            End If
        End If

        ' The folder is made to start and end with the system separator; an empty folder becomes
        ' the separator alone, so "C:x.txt" gives "\".
        If sparDir <> "" Then

            If Not sparDir.StartsWith(sepchar) Then sparDir = sepchar & sparDir
            If Not sparDir.EndsWith(sepchar) Then sparDir = sparDir & sepchar

        Else
            sparDir = sepchar
        End If

        ' For "C:\a\b.txt" this gives "C:\a\", and sparTotalWithoutExt below becomes "C:\a\b".
        sparDirWithDrive = sparDrive + sparDir
        sparFileWithoutExt = System.IO.Path.GetFileNameWithoutExtension(sparPathTotal)
        sparExt = System.IO.Path.GetExtension(sparPathTotal)

        Dim sparTotal As String = sparDirWithDrive

        If sparTotal.Length > 0 Then
            If Not sparTotal.EndsWith(sepchar) Then sparTotal = sparTotal & sepchar
        End If

        sparTotalWithoutExt = sparTotal & sparFileWithoutExt


    End Sub

    ''' <summary>
    ''' Checks for a folder or a file depending on parLook4Dir; any exception turns into False.
    ''' </summary>
    Public Function File_IsExist(ByVal parFullFilename As String, ByVal parLook4Dir As Boolean) As Boolean

        Try

            If parLook4Dir Then
                If System.IO.Directory.Exists(parFullFilename) Then : File_IsExist = True
                Else : File_IsExist = False
                End If
            Else
                If System.IO.File.Exists(parFullFilename) Then : File_IsExist = True
                Else : File_IsExist = False
                End If
            End If

        Catch ex As Exception
            File_IsExist = False
        End Try

    End Function
    ''' <summary>
    ''' Returns at most the first length characters, so a shorter string comes back whole: ("abc",
    ''' 5) gives "abc".
    ''' </summary>
    Public Function String_Left(ByVal str As String, ByVal length As Integer) As String

        Return str.Substring(0, _
            Math.Min(str.Length, length))

    End Function

    ''' <summary>
    ''' Splits parStr, then rejoins its non-empty parts with parSep, starting at part number
    ''' parAbStufeWanted (counted from 1) and taking at most parAnzStufenWanted parts.
    ''' </summary>
    Public Function GetSeparatorTeil(ByVal parStr As String, ByVal parSep As String, ByVal parAnzStufenWanted As Int32, _
                             Optional ByVal parAbStufeWanted As Int32 = 1, _
                             Optional ByVal parWantParent As Boolean = False) As String
        'parAbstufe muss immer mindestens 1 sein!

        If parStr = "" Or parSep = "" Then Return "" 'wenn unleser String...

        ' CChar keeps only the first character of parSep, so the split uses that character while
        ' the rejoin below uses the whole parSep.
        Dim strParts() As String = parStr.Split(CChar(parSep))
        Dim iMaxParts As Integer = UBound(strParts) + 1
        Dim strRet As String = ""
        Dim iRetParts As Integer = 0
        Dim iPartIndex As Int32 = 0

        If parWantParent Then
            If iMaxParts <= 1 Then    'Spezialfall (durch Positionierung in einem Zweig wegfällig
                'dann gibt es keinen Parent!
                Return ""
            End If
            ' Parent mode takes all parts but the last: "A\B\C" has 3 parts, so 2 are wanted and
            ' the result is "A\B".
            parAnzStufenWanted = iMaxParts - 1
        End If

        ' A count of zero or less means no limit; 99 stands for that.
        If parAnzStufenWanted <= 0 Then parAnzStufenWanted = 99
        For iPartIndex = 0 To UBound(strParts)
            ' The start level compares with the raw part index, empty parts included, while the
            ' count limit only counts parts taken: "A\\B\C" from level 1 with 2 wanted gives
            ' "A\B".
            If parAbStufeWanted <= iPartIndex + 1 And _
                parAnzStufenWanted > iRetParts And _
                strParts(iPartIndex) <> "" Then

                If strRet <> "" Then strRet = strRet & parSep
                strRet = strRet & strParts(iPartIndex)
                iRetParts += 1 'index für Akkumulation mit erfassen!

            End If
        Next 'iPartsIndex

        Return strRet

    End Function 'GetSeparatorTeil

    'einstufig; beginnend bei 1
    Public Function GetSeparatorStufe(ByVal parStr As String, ByVal parSep As String) As Int32

        ' Counts parts after splitting on the first character of parSep, empty parts included:
        ' "A\B\" gives 3, and a string without the separator gives 1.
        If parStr = "" Or parSep = "" Then Return 0 'wenn unleser String...

        Dim strParts() As String = parStr.Split(CChar(parSep))
        Return UBound(strParts) + 1

    End Function 'GetSeparatorStufe

    ''' <summary>
    ''' Tells whether a file or folder exists, either on disk or, in SQL mode, as an entry held by
    ''' BPDBEngine.
    ''' </summary>
    Public Function UexistNet(ByVal parFName As String, ByVal parLook4Dir As Boolean, _
                            ByVal parDontLook4SQLTables As Boolean) As Boolean

        Dim bRet As Boolean = False

        If parFName = "" Then : Return bRet
        End If

        Try
            ' The server lookup is used only when the DB mode is above DBACCESS, the caller allows
            ' it, the name ends in neither .EXE nor .DLL, and a file rather than a folder is asked
            ' for; all other cases check the disk.
            If BPDBEngine.GETDBMode() > BPDBEngine.DBACCESS And Not parDontLook4SQLTables And _
               UCase(Right(parFName, 4)) <> ".EXE" And UCase(Right(parFName, 4)) <> ".DLL" And Not parLook4Dir Then 'FileServer MDB (SQL)

                ' The last six characters, including the dot, pick the server store: the TEXTE,
                ' ATX or ETX category in BPFiles, or the backup check for the three L-file types.
                Select Case UCase(Right(parFName, 6))

                    Case ".BP3BR"
                        bRet = BPDBEngine.Server_FileExistsInBPFiles(parFName, "TEXTE")

                        'Sicherung:
                    Case ".BP3AT"
                        bRet = BPDBEngine.Server_FileExistsInBPFiles(parFName, "ATX")

                    Case ".BP3ET"
                        bRet = BPDBEngine.Server_FileExistsInBPFiles(parFName, "ETX")

                    Case ".BP3L1", ".BP3LX", ".BP3LR"
                        'wie Serversicherung, jedoch nicht über BPFiles!
                        'wenn gesicherte LB, LB-aufmachen doch mml problematisch (!)  
                        bRet = BPDBEngine.Server_SicherungVorhanden(System.IO.Path.GetFileName(parFName))

                    Case Else


                        Dim sFileName As String = System.IO.Path.GetFileName(parFName)
                        Dim sDir As String = System.IO.Path.GetDirectoryName(parFName)

                        ' Strips a trailing backslash so the comparison below, which appends one,
                        ' matches WinPfad's form.
                        If sDir.EndsWith("\") Then : sDir = sDir.Substring(0, sDir.Length - 1)
                        End If

                        ' These four database names are reported as present without any lookup.
                        If sFileName.ToUpper = "ADRESSEN.BP3DB" Or sFileName.ToUpper = "PROJEKT.BP3DB" Or _
                           sFileName.ToUpper = "LICENSE.BP3DB" Or sFileName.ToUpper = "USER.BP3DB" Then

                            bRet = True 'Solange, bis Pfadmanipulation nicht mehr CLSWIndows ist..

                        Else


                            'NEW: 17.02.2009 Directory noch i. Orig.
                            If (sDir.ToUpper + "\" = (WinPfad("LBSKIZZE", False)).ToUpper) Then
                                ' Files in the LBSKIZZE folder, compared case-insensitively, are
                                ' looked up in that BPFiles category; every other file goes to the
                                ' general database check.
                                bRet = BPDBEngine.Server_FileExistsInBPFiles(parFName, "LBSKIZZE")
                            Else
                                bRet = BPDBEngine.Server_File_Exists_in_DB(parFName)
                            End If
                        End If


                        ' Names containing "~" that the server does not report get a second check
                        ' on local disk.
                        If Not bRet And InStr(parFName, "~") > 0 Then : bRet = File_IsExist(parFName, False)
                        End If

                End Select
                Return bRet

            Else 'oder doch die EXE/DLL on Disk suchen...

                ' A name ending in "\" or ":" is a folder or drive; when a file was asked for,
                ' this returns False, with a hint in design mode, instead of touching the disk.
                If ((Right(parFName, 1) = "\") Or (Right(parFName, 1) = ":")) AndAlso (Not parLook4Dir) Then
                    If IsDesignNET() Then
                        MsgBox("Optionaler Param kam dazu für Directories", 0, "Design")
                    End If
                    Return bRet 'nix
                Else
                    bRet = File_IsExist(parFName, parLook4Dir)
                End If


            End If

        Catch ex As Exception
        End Try
        ' Exceptions in either branch are swallowed, and bRet keeps whatever it held at that
        ' point.
        Return bRet

    End Function

    ''' <summary>
    ''' True when BPDBEngine reports a mode above DBACCESS, the same test the file helpers use to
    ''' route calls to the server.
    ''' </summary>
    Public Function IsSQLMode() As Boolean
        Dim bRet As Boolean = False
        If BPDBEngine.GETDBMode() > BPDBEngine.DBACCESS Then : bRet = True
        End If
        IsSQLMode = bRet

    End Function
    ''' <summary>
    ''' Deletes a file only if it exists, either into the recycle bin or permanently; an empty name
    ''' or a missing file returns False.
    ''' </summary>
    Public Function File_Kill(ByRef sDatei As String, ByVal parPapierkorb As Boolean) As Boolean

        Dim bRet As Boolean = False

        Try
            If sDatei = "" Then
                Return bRet
            End If

            If File_IsExist(sDatei, False) Then
                If parPapierkorb Then
                    bRet = File_Kill_InPapierkorb(sDatei)
                Else
                    ' Calls the one-argument overload, which deletes permanently.
                    bRet = File_Kill(sDatei)
                End If
            End If

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Returns True for a missing file as well as a deleted one; only an empty name or an exception
    ''' from File.Delete gives False.
    ''' </summary>
    Public Function File_Kill(ByRef sDatei As String) As Boolean

        Try
            If sDatei = "" Then
                Return False
            End If
            If File_IsExist(sDatei, False) Then
                System.IO.File.Delete(sDatei)
            End If

        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    Public Function File_Kill_InPapierkorb(ByRef sDatei As String) As Boolean
        Try
            If sDatei = "" Then
                Return False
            End If

            If File_IsExist(sDatei, False) Then
                ' System.IO.File.Delete has no recycle-bin option, so the Visual Basic FileIO
                ' routine is used; OnlyErrorDialogs shows a dialog only when the delete fails.
                Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(sDatei, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                                                  Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            End If

        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Deletes a file and optionally its ".LDB" companion; in SQL mode, server temp tables and
    ''' server-held files are handled through BPDBEngine first.
    ''' </summary>
    Public Function UnserKillNET(ByVal parDatei As String, Optional ByVal parMitLDB As Boolean = False, Optional ByVal parPapierkorb As Boolean = False, Optional ByVal parDontLook4SQLTempTables As Boolean = False) As Boolean

        Dim sLDB As String = ""
        Dim bRet As Boolean = False
        Dim sDateiSave As String = ""
        If parDatei = "" Then : Return bRet
        End If

        Try
            If (parDontLook4SQLTempTables = False) Then
                If BPDBEngine.GETDBMode() > BPDBEngine.DBACCESS Then
                    sDateiSave = parDatei
                    ' Names containing ".TMP" are dropped as server temp tables; with parMitLDB
                    ' the routine then returns False without touching the disk.
                    If InStr(UCase(parDatei), ".TMP") > 0 Then
                        BPDBEngine.Server_UnserKill_TempTables(parDatei)
                        If parMitLDB Then Return bRet
                    Else

                        ' A successful server delete returns True at once; otherwise the disk
                        ' delete below still runs.
                        If BPDBEngine.Server_UnserKill_4SQL(parDatei) Then bRet = True : Return bRet
                    End If

                    parDatei = sDateiSave
                    ' In SQL mode the disk delete never uses the recycle bin.
                    parPapierkorb = False
                End If
            End If

            ' From here the result is True whether or not a file was there, since the File_Kill
            ' results are not checked.
            bRet = True

            If parPapierkorb Then : File_Kill(parDatei, True)
            Else : File_Kill(parDatei, False)
            End If

            If parMitLDB Then
                ' Replaces the last three characters with "LDB": "C:\d\x.mdb" becomes
                ' "C:\d\x.LDB".
                sLDB = Mid(parDatei, 1, Len(parDatei) - 3) & "LDB"
                File_Kill(sLDB, False)
            End If

        Catch ex As Exception
            bRet = False
            ' Called only for its one-time check; the result is discarded.
            bIstEntwicklungNET()
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Returns -1 when nothing was done (SQL mode, or the file already exists), 1 after copying the
    ''' template of the same structure from the STRUKTUREN folder, and 0 when that copy failed.
    ''' </summary>
    Public Function DateiVorhandenOrStruktur(ByRef sSuchDatei As String, ByRef sStrukDateiOhnePfad As String) As Integer
        DateiVorhandenOrStruktur = -1
        If BPDBEngine.GETDBMode() = BPDBEngine.DBACCESS Then
            If Not UexistNet(sSuchDatei, False, True) Then
                Dim sStruk As String = WinPfad("STRUKTUREN", False) & sStrukDateiOhnePfad
                Dim iError As Int32
                UFileCopySimple(sStruk, sSuchDatei, iError, False)
                If iError <> 0 Then
                    Return 0
                Else
                    Return 1
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Copies with File.Copy; lErr stays 0 on success and also when source or target is empty
    ''' (nothing is copied), and becomes 99 after an exception, which is also shown in a message
    ''' box.
    ''' </summary>
    Public Sub UFileCopySimple(ByRef sQuelle As String, ByRef sZiel As String, ByRef lErr As Int32, ByVal parOverwrite As Boolean)

        lErr = 0

        Try

            If sQuelle = "" Then : Exit Sub
            End If

            If sZiel = "" Then : Exit Sub
            End If

            System.IO.File.Copy(sQuelle, sZiel, parOverwrite)

        Catch ex As Exception
            lErr = 99
            MsgBox("B_UTILNET.UFileCopySimple -> Exception: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies a file; in SQL mode, templates from the STRUKTUREN folder and ordinary files are
    ''' copied on the server by BPDBEngine, with a disk copy as fallback for the latter.
    ''' </summary>
    Public Sub UFileCopyNET(ByVal parQuelle As String, ByVal parZiel As String, ByRef parErr As Int32, _
                            Optional ByVal parNoMsg As Boolean = False, Optional ByVal parDontOverwrite As Boolean = False, _
                            Optional ByVal parMitAnimation As Boolean = False, Optional ByVal parDontLook4SQL As Boolean = False, _
                            Optional ByVal parCopyOnlyIfNotInUse As Boolean = False)


        Dim sTarget As String

        Try

            If ((BPDBEngine.GETDBMode() > BPDBEngine.DBACCESS) And (Not parDontLook4SQL)) Then

                ' Cuts the file name off the source to get its folder, e.g. "C:\S\a.bp3db" gives
                ' "C:\S\", which must match the STRUKTUREN path exactly.
                sTarget = Left(parQuelle, Len(parQuelle) - Len(OhnePfad(parQuelle, False)))

                If sTarget = WinPfad("STRUKTUREN", False) Then 'Strukturdir wird bei 16.09.2007 auch als SQL-Templatedir verwendet
                    ' From the structure folder, only targets containing "~" or "TEMP" or ending
                    ' in ".MDB" are created on the server by base name; other targets from there
                    ' are skipped, and none of them reach the disk.
                    If InStr(parZiel, "~") > 0 Or UCase(Right(parZiel, 4)) = ".MDB" Or _
                        InStr(UCase(parZiel), "TEMP") > 0 Then
                        If Not BPDBEngine.Server_CopyStruk(OhnePfad(parQuelle, True), OhnePfad(parZiel, True)) Then
                            If bIstEntwicklungNET() Then
                                MsgBox("UFileCopy - SQL-Server - nicht gelungen:" & parQuelle & "  --->  " & parZiel, vbSystemModal, "bIstEntwicklung")
                            End If
                        End If
                    End If
                    Return
                End If

                'Achtung Kopieren eines RS-Files auf ein kalkTemp file?
                If UCase(Right(parZiel, 6)) = ".BP3L1" Or UCase(Right(parZiel, 6)) = ".BP3LX" Or UCase(Right(parZiel, 6)) = ".BP3LR" Then
                    Return 'die L-Files bleiben als Files!
                End If


                ' If the server copy fails, execution falls through to the disk copy.
                If BPDBEngine.Server_UFileCopy_4SQL(parQuelle, parZiel) Then Exit Sub

            End If

            ' parDontOverwrite is inverted into File.Copy's overwrite flag, so existing targets
            ' are replaced by default.
            UFileCopySimple(parQuelle, parZiel, parErr, Not parDontOverwrite)

        Catch ex As Exception
            If bIstEntwicklungNET() Then : MsgBox("B_UTILNET.UFileCopyNet -> Exception: " & ex.Message)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Finds the last occurrence of sSuch in sGanzString without its last lStartRechts characters
    ''' and returns the text after it, or before it when bReturnLeftPart is set.
    ''' </summary>
    Public Function ParseStringRueck(ByVal lStartRechts As Integer, ByVal sGanzString As String, ByVal sSuch As String, ByVal bLeerIfNixDa As Boolean, Optional ByVal bReturnLeftPart As Boolean = False) As String

        Dim lPos As Integer
        Dim lPos2 As Integer
        ParseStringRueck = ""

        If Len(sGanzString) < lStartRechts Then
            lStartRechts = 0
            Exit Function
        End If

        Dim sString As String
        ' With ("a__b__c", 0, "__") the whole string is searched; the last "__" starts at position
        ' 5, so the result is "c", or "a__b" for the left part.
        sString = Left(sGanzString, Len(sGanzString) - lStartRechts) 'vergnügt sich nur im linken Teil...

        If Len(sString) < Len(sSuch) Then 'Suchstring länger als Ganzstring ==> nix wiederzufinden...
            lStartRechts = 0
            Exit Function
        End If

        lPos = 0
        lPos2 = 0
        ' Walks every occurrence from left to right, restarting one character after the last hit,
        ' so overlapping matches count; lPos2 ends as the last position found, or 0 if there was
        ' none.
        Do
            lPos2 = lPos
            lPos = InStr(lPos2 + 1, sString, sSuch)
        Loop Until lPos = 0

        ' Without a match the result is "" or the whole searched part, depending on bLeerIfNixDa.
        If lPos2 = 0 Then
            If bLeerIfNixDa Then : ParseStringRueck = ""
            Else : ParseStringRueck = sString
            End If
            lStartRechts = 0 'nix mehr da...
            Exit Function
        Else
            If Not bReturnLeftPart Then : ParseStringRueck = Mid(sString, lPos2 + Len(sSuch))
            Else : ParseStringRueck = Mid(sString, 1, lPos2 - 1)
            End If
            lStartRechts = Len(sGanzString) - lPos2 + Len(sSuch) 'Länge des Heimholstrings merken 
        End If

    End Function

    ''' <summary>
    ''' Sets or clears always-on-top through SetWindowPos while keeping position and size;
    ''' Activate=False adds the flag that leaves activation unchanged. Returns the API's success
    ''' flag.
    ''' </summary>
    Public Function Form_SetTopMost(ByVal AnyForm As Form, Optional ByVal state As Boolean = True, Optional ByVal Activate As Boolean = True) As Boolean
        'AnyForm is the form we want to SetTopMost
        'State=True (default) sets it to TopMost, State=False removes TopMost
        'Activate=True (default) the window is activated when it is made TopMost
        Dim flags As SetWindowPosFlags
        Dim hInsertHwnd As IntPtr

        flags = SetWindowPosFlags.IgnoreMove Or _
                SetWindowPosFlags.IgnoreResize 'we don't want to move/resize the window
        If Activate = False Then flags = flags Or SetWindowPosFlags.DoNotActivate

        Select Case state
            Case True
                hInsertHwnd = HWND_TOPMOST
            Case False
                hInsertHwnd = HWND_NOTOPMOST
        End Select

        Return SetWindowPos(AnyForm.Handle, hInsertHwnd, 0, 0, 0, 0, flags)

    End Function

    ''' <summary>
    ''' Filters key presses in a text box used for a file name; a refused key is set to 0 and gives
    ''' a beep.
    ''' </summary>
    Public Sub PruefDateinamenNet(ByVal parTextBox As TextBox, ByRef parKeyAscii As Int32, Optional ByVal parMitStern As Boolean = False, Optional ByVal parOnlyForbidden As Boolean = False)
        Dim s As String = parTextBox.Text
        If s.Length = 0 Then
            ' In an empty box the first character must be a digit or an ASCII letter, and codes
            ' above 122 pass only when nTransKZ is 3; an accepted first key skips all the checks
            ' below.
            If parKeyAscii < 48 Or parKeyAscii > 57 And parKeyAscii < 65 Or parKeyAscii > 90 And parKeyAscii < 97 Or parKeyAscii > 122 And Not nTransKZ = 3 Then
                'nur Zahlen oder Buchstaben als 1. Zeichen zulassen (sonst UTrans 464)
                parKeyAscii = 0
                Beep()
                Return
            End If
            Exit Sub
        Else
            Select Case parKeyAscii
                ' Characters that are invalid in Windows file names are always refused; "*" and
                ' "?" pass only with parMitStern.
                Case 34, 39, 47, 58, 92, 124 ' " ' / : \ |
                    parKeyAscii = 0
                Case 42, 63 ' * ?
                    If Not parMitStern Then
                        parKeyAscii = 0
                    End If
                ' Space, further punctuation and some codes above 127 are refused unless
                ' parOnlyForbidden limits the filter to invalid characters.
                Case 32, 33, 35, 36, 37, 40, 41, 46, 60, 61, 62, 64, 91, 96, 123, 125, 126, 128, 167, 178, 180, 181
                    If Not parOnlyForbidden Then
                        parKeyAscii = 0
                    End If
                Case 95 ' _
                    If Not parOnlyForbidden Then
                        ' An underscore is refused when the text already ends with one.
                        If Right(s, 1) = "_" Then
                            parKeyAscii = 0
                        End If
                    End If
            End Select
            If parKeyAscii = 0 Then Beep()
        End If

    End Sub

    'BP3 hex stuff: Die Hexdarstellung wird als "String" dargestellt..
    Public Function StrToHex(ByVal sStr As String) As String
        ' Each character becomes the hex form of its Asc code, with a leading "0" for single
        ' digits, e.g. "AB" gives "4142".
        Dim iStrLen As Integer
        Dim sRet As String = ""
        Dim sAkt As String

        For iStrLen = 1 To Len(sStr)
            sAkt = ""
            sAkt = Hex(Asc(Mid(sStr, iStrLen, 1)))
            If Len(sAkt) = 1 Then : sAkt = "0" & sAkt
            End If
            sRet = sRet & sAkt
        Next iStrLen

        Return sRet

    End Function

    Public Function HexToStr(ByVal sHexStr As String) As String

        Dim iStrLen As Integer
        Dim sRet As String = ""
        Dim sAkt As String
        Dim sNaechst As String
        Dim lNewValue As Integer 'of this char

        ' Reads two hex digits per character; an odd trailing digit is ignored, so "41420" yields
        ' "AB".
        For iStrLen = 1 To Len(sHexStr) - 1 Step 2
            sAkt = Mid(sHexStr, iStrLen, 1)
            sNaechst = Mid(sHexStr, iStrLen + 1, 1)
            ' ValueOfHexZiffer knows only 0-9 and upper-case A-F; any other character counts as 0,
            ' so "4a" decodes like "40".
            lNewValue = ValueOfHexZiffer(sAkt) * 16 + ValueOfHexZiffer(sNaechst) * 1
            sRet = sRet & Chr(lNewValue)
        Next iStrLen

        Return sRet

    End Function

    Private Function ValueOfHexZiffer(ByVal sHexZiffer As String) As Integer

        Dim iRet As Integer

        Select Case Left(sHexZiffer, 1)
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                iRet = CInt(sHexZiffer)
            Case "A"
                iRet = 10
            Case "B"
                iRet = 11
            Case "C"
                iRet = 12
            Case "D"
                iRet = 13
            Case "E"
                iRet = 14
            Case "F"
                iRet = 15
        End Select

        Return iRet

    End Function

    'liefert den String zurück..!
    Public Function GetProNrOutOfBerechtTypKuerzel(ByVal sTyp As String, ByVal sKuerzel As String) As String

        ' Derives a project number from a permission type and its key: "PR" keys are the number
        ' itself, "LV" and "BR" keys are split at "__", and the other types cut the key before
        ' their extension, e.g. ("EK", "123.BP3EK") gives "123".
        GetProNrOutOfBerechtTypKuerzel = ""
        On Error GoTo L_Error

        Select Case sTyp
            Case "PR"
                GetProNrOutOfBerechtTypKuerzel = sKuerzel
            Case "LV"
                GetProNrOutOfBerechtTypKuerzel = GetPro_BP_SEP_LV(sKuerzel)
            Case "AU", "ZA"
                ' Without the extension, InStr gives 0 and Left raises an error for length -1,
                ' which On Error sends to L_Error with the result "".
                GetProNrOutOfBerechtTypKuerzel = Left(sKuerzel, InStr(sKuerzel, ".BP3OB") - 1)
            Case "EK"
                GetProNrOutOfBerechtTypKuerzel = Left(sKuerzel, InStr(sKuerzel, ".BP3EK") - 1)
            Case "RB"
                GetProNrOutOfBerechtTypKuerzel = Left(sKuerzel, InStr(sKuerzel, ".BP3RB") - 1)
            Case "KO"
                GetProNrOutOfBerechtTypKuerzel = Left(sKuerzel, InStr(sKuerzel, ".BP3KO") - 1)
            Case "KS"
                GetProNrOutOfBerechtTypKuerzel = Left(sKuerzel, InStr(sKuerzel, ".BP3KS") - 1)
            Case "BR"
                ' "BR" keys starting with "_" give "".
                If Left(sKuerzel, 1) <> "_" Then
                    GetProNrOutOfBerechtTypKuerzel = GetPro_BP_SEP_LV(sKuerzel)
                End If
        End Select
        Exit Function
L_Error:
        GetProNrOutOfBerechtTypKuerzel = ""

    End Function

    ''' <summary>
    ''' Returns only the project part found by TrennLvDat; sLv is ByVal, so the LV part is
    ''' discarded.
    ''' </summary>
    Public Function GetPro_BP_SEP_LV(ByVal sLvDat As String, Optional ByVal sLv As String = "") As String

        Dim sPro As String = ""

        TrennLvDat(sLvDat, sPro, sLv)
        GetPro_BP_SEP_LV = sPro

    End Function


    ''' <summary>
    ''' Splits a name like "P__L.ext" into a project part P and an LV part L; a name without "__"
    ''' leaves both outputs untouched.
    ''' </summary>
    Public Sub TrennLvDat(ByVal sDat As String, ByRef sPro As String, ByRef sLv As String)

        'NNN__ErweitID.bprz  NNN LvNr,  Erweit ID
        If InStr(sDat, "__") = 0 Then Exit Sub

        Dim sDatOhnePfad As String = OhnePfad(sDat, True)

        'Pro-Nr
        Dim lStartPos As Integer
        ' lStartPos starts at 0, which UParseString treats as 1, so this reads up to the first
        ' "__": "12__7.bprz" gives "12".
        sPro = UParseString(lStartPos, sDatOhnePfad, "__") 'Achtung bis zu dreistellig 999__ vielleicht Lv-Nr??
        ' With "___" the first match leaves one underscore on the right, which is added back to
        ' the project part: "12___7" gives "12_" and LV part "7".
        If InStr(sDatOhnePfad, "___") > 0 Then sPro = sPro & "_"

        ' Takes the text after the last "__" in the name without folder and extension.
        sLv = ParseStringRueck(0, sDatOhnePfad, "__", True)

    End Sub


    ''' <summary>
    ''' Returns the text from lStartpos up to the next sSuchen and moves lStartpos just past that
    ''' match; the last piece comes back with lStartpos reset to 0. With "a|b" and "|", the first
    ''' call gives "a" with position 3, and the second gives "b" with position 0.
    ''' </summary>
    Public Function UParseString(ByRef lStartpos As Int32, ByVal sQuelle As String, ByVal sSuchen As String) As String

        Dim lAnzSuchen As Int32
        Dim lI As Int32

        Const EXIT_FUNCTION As String = ""

        ' A search text longer than the source gives "" and resets the position.
        If Len(sSuchen) > Len(sQuelle) Then
            lStartpos = 0
            UParseString = EXIT_FUNCTION
            Exit Function
        End If

        ' Positions of 0 or less start at 1, so a reset position makes the next call read from the
        ' beginning again.
        lStartpos = IIf(lStartpos > 0, lStartpos, 1)
        For lI = lStartpos To Len(sQuelle)
            lAnzSuchen = lAnzSuchen + 1
            If Mid(sQuelle, lI, Len(sSuchen)) = sSuchen Then
                UParseString = Mid(sQuelle, lStartpos, lAnzSuchen - 1)
                lStartpos = lI + Len(sSuchen)
                Exit Function
            End If
        Next lI

        'wenn keine Partsuchen zurück was noch da war
        UParseString = Right$(sQuelle, Len(sQuelle) + 1 - lStartpos)
        lStartpos = 0

    End Function

    'WINDOWS SubRoutinen
    Public Sub Ersetz(ByRef X As String, ByVal Ist As String, ByVal Soll As String, _
                    Optional ByVal nSuchArt As CompareMethod = CompareMethod.Text)

        'Ersetzt im String X den alten Wert durch den neuen Wert.
        On Error Resume Next
        ' Replaces every occurrence; by default matching ignores case (CompareMethod.Text).
        Dim D As String = Replace(X, Ist, Soll, , , nSuchArt)
        X = D

    End Sub


    ''' <summary>
    ''' Keeps a most-recent-first list of work files under "App\&lt;iAppID&gt;\LastWorkFile",
    ''' in entries "1" to "n". The new entry goes to slot 1 and existing entries move down by one.
    ''' An older entry with the same sub id and path is dropped, so the path appears only once.
    ''' </summary>
    Public Function WriteLastWorkFile(ByVal iAppID As Int32, ByVal iAppSubID As Int32, _
                                      ByVal sWorkFilePath As String, ByVal iMaxEntry As Int32, Optional ByVal sTag As String = "") As Boolean


        'App\<iAppID>\LastWorkFile

        Dim iLastPos As Integer = 0
        Dim iZeile As Integer
        Dim iNeueZeile As Integer
        Dim iMaxZeilen As Integer
        Dim sAkt As String
        Dim sDat As String
        Dim sNewZeile As String
        ' akt is the new list, counted from 1; slot 1 takes the new entry, and at most 1000 slots
        ' are used.
        Dim akt(1000) As String
        Dim sSektion As String

        ' E.g. iAppID 5 gives section "App\5\LastWorkFile".
        sSektion = "App\" & iAppID & "\" & "LastWorkFile"

        If iAppSubID > 9 Then : iAppSubID = 9
        End If
        If iMaxEntry > 1000 Then : iMaxEntry = 1000
        End If

        On Error GoTo L_Error

        WriteLastWorkFile = False
        Dim sDate As String = Format(Now(), "yyyyMMddHHmmss")
        ' Entry layout: sub id, space, 14-digit timestamp, space, path, then "[" and the tag if
        ' one is given; with a one-digit sub id the path starts at character 18.
        sNewZeile = iAppSubID & " " & sDate & " " & sWorkFilePath & IIf(sTag <> "", "[" & sTag, "").ToString 'Pro-Nr, Bez.

        akt(1) = sNewZeile
        iZeile = 1
        iNeueZeile = 1
        ' Reads entries "1", "2", ... up to the first empty one; each kept old entry moves one
        ' slot down behind the new one.
        Do While iNeueZeile < 1000
            sDat = CStr(iZeile) & ""
            sAkt = Calletra_Eintrag(sSektion, sDat, "")
            If CStr(sAkt) = "" Then
                Exit Do
            End If

            iZeile = iZeile + 1

            ' An old entry is dropped when its sub id matches and the same path stands at
            ' character 18 (one-digit id) or 19 (two-digit id).
            If (Left(sAkt, 1) = iAppSubID.ToString) And Mid(sAkt, 18, Len(sWorkFilePath)) = sWorkFilePath _
                Or (Left(sAkt, 2) = iAppSubID.ToString) And Mid(sAkt, 19, Len(sWorkFilePath)) = sWorkFilePath Then
                'keinen doppelten, old eintrag herein..
            Else
                akt(iNeueZeile + 1) = sAkt
                iNeueZeile = iNeueZeile + 1  'letzte addition in der schleife.. s.o.
            End If
        Loop

        iMaxZeilen = iNeueZeile

        ' Slots beyond iMaxEntry are written as "", which cuts the list: with iMaxEntry 3 and
        ' three other old entries, slot 4 is cleared.
        For iZeile = 1 To iMaxZeilen
            If iZeile <= iMaxEntry Then
                sNewZeile = akt(iZeile)
            Else
                sNewZeile = "" 'leeren!
            End If
            Calletra_Schreiben(sSektion, CStr(iZeile) & "", sNewZeile)
        Next iZeile

        WriteLastWorkFile = True

        Exit Function
L_Error:
        ' Errors from the settings calls end here with a message, and the function returns False.
        MsgBox(Err.Description() & vbCrLf & "...beim Schreiben der Liste: Letzte Bearbeitung", MsgBoxStyle.Information)

    End Function

    ''' <summary>
    ''' Reads the number and description of the project with the given ID from PROJEKT.BP3DB;
    ''' returns True once a row is found, and only the first row is used.
    ''' </summary>
    Public Function GetProNrBezFromProId(ByVal lProID As Long, ByRef sRetProNr As String, ByRef sRetProBez As String) As Boolean

        GetProNrBezFromProId = False

        Dim sSQL As String = ""
        Dim h As System.Collections.Generic.List(Of System.Collections.Hashtable)

        Try
            'Pfad der Projektdatenbank
            Dim pathprojekt As String = WinPfad("Projekt", False) & "PROJEKT.BP3DB"
            'Define SQL
            sSQL = "SELECT ProNr, ProBez FROM Projekt WHERE ID = " & lProID.ToString & " ORDER BY ID "
            'Set up a recordset
            h = BPDBEngine.SetUpSELECT(pathprojekt, sSQL)
            ' Rows come back as Hashtables read with upper-case column names, hence ToUpper on
            ' each key.
            For Each c_h As Hashtable In h
                sRetProNr = c_h.Item("ProNr".ToUpper).ToString
                sRetProBez = c_h.Item("ProBez".ToUpper).ToString
                GetProNrBezFromProId = True
                Exit For
            Next

        Catch ex As Exception
            ' On any error the outputs keep their earlier values and the result stays False.
            If bIstEntwicklungNET() Then : MsgBox(ex.Message & vbNewLine & "...beim GetProNrBezFromProId", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "bIstEntwicklungNET")
            End If

        End Try
    End Function

    ''' <summary>
    ''' Reads the LV number, description and owning project ID for an LVHeader ID; True once a row
    ''' is found.
    ''' </summary>
    Public Function GetLVNrBezFromLVId(ByVal lLVID As Long, ByRef sRetLVNr As String, ByRef sRetLVBez As String, ByRef lRetProjektID As Long) As Boolean

        GetLVNrBezFromLVId = False

        Dim sSQL As String = ""
        Dim h As System.Collections.Generic.List(Of System.Collections.Hashtable)

        Try
            'Pfad der Projektdatenbank
            Dim pathprojekt As String = WinPfad("Projekt", False) & "PROJEKT.BP3DB"
            'Define SQL
            sSQL = "SELECT LVNr, LVBezeichnung, ProjektID FROM LVHeader WHERE ID = " & lLVID.ToString & " ORDER BY ID "
            'Set up a recordset
            h = BPDBEngine.SetUpSELECT(pathprojekt, sSQL)
            For Each c_h As Hashtable In h
                sRetLVNr = c_h.Item("LVNr".ToUpper).ToString
                sRetLVBez = c_h.Item("LVBezeichnung".ToUpper).ToString
                ' CInt narrows the project ID to Integer before it is stored in the Long output.
                lRetProjektID = CInt(c_h.Item("ProjektID".ToUpper))
                GetLVNrBezFromLVId = True
                Exit For
            Next

        Catch ex As Exception
            If bIstEntwicklungNET() Then : MsgBox(ex.Message & vbNewLine & "...beim GetLVNrBezFromLVId", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "bIstEntwicklungNET")
            End If

        End Try

    End Function

    ''' <summary>
    ''' Brings the form forward by making it briefly topmost, requesting foreground and focus, then
    ''' clearing TopMost again; returns the SetForegroundWindow result.
    ''' </summary>
    Public Function Form_SetActiveWindow(ByVal parForm As Form) As Long
        Form_SetActiveWindow = 0

        parForm.BringToFront()
        ' The temporary TopMost lifts the window above others even if the foreground request is
        ' refused.
        parForm.TopMost = True

        Dim handleForm As Int64 = parForm.Handle

        Form_SetActiveWindow = SetForegroundWindow(handleForm)

        SetFocusApi(handleForm)

        parForm.TopMost = False

    End Function

    ''' <summary>
    ''' Activates a window by handle: a topmost toggle raises it and a minimised window is restored;
    ''' if it is still not in front, the input of its thread is attached to the foreground thread
    ''' around SetForegroundWindow.
    ''' </summary>
    Public Function Form_SetActiveWindowThread(ByVal hWnd As Integer) As Integer

        Dim lForeGroundThread As Integer
        Dim lCurrentThread As Integer
        Dim lRet As Long

        '20.02.2014 / see http://www.codeproject.com/Articles/4023/How-to-Steal-Focus-in-Win-OS
        Try

            SetWindowPos(hWnd, HWND_TOPMOST, 0, 0, 0, 0, SetWindowPosFlags.IgnoreMove + SetWindowPosFlags.IgnoreResize)
            ' DoEvents lets the z-order change be processed before the topmost flag is removed
            ' again.
            Application.DoEvents()
            SetWindowPos(hWnd, HWND_NOTOPMOST, 0, 0, 0, 0, SetWindowPosFlags.IgnoreMove + SetWindowPosFlags.IgnoreResize)

            BringWindowToTop(hWnd)

            If IsIconic(hWnd) Then
                ShowWindow(hWnd, 9) 'SW_RESTORE
            Else
                ShowWindow(hWnd, 5) 'SW_SHOW
            End If

            If hWnd = GetForegroundWindow() Then
                Call SetFocusApi(hWnd)
            Else

                'Originating  and Active Windows Thread
                Dim lActiveThread As Long = GetForegroundWindow()

                lForeGroundThread = GetWindowThreadProcessId(GetForegroundWindow(), 0) 'thread targ
                lCurrentThread = GetWindowThreadProcessId(hWnd, 0) 'our thread

                If lForeGroundThread <> lCurrentThread Then

                    ' Attach and detach stay paired around the focus calls; otherwise the two
                    ' threads would keep sharing input state.
                    AttachThreadInput(lForeGroundThread, lCurrentThread, True)
                    lRet = SetForegroundWindow(hWnd)
                    Call SetFocusApi(hWnd)
                    AttachThreadInput(lForeGroundThread, lCurrentThread, False)

                Else

                    lRet = SetForegroundWindow(hWnd)
                    Call SetFocusApi(hWnd)

                End If

            End If

        Catch ex As Exception
            If bIstEntwicklungNET() Then : MsgBox("Error in Form_SetActiveWindow: " & ex.Message, vbSystemModal, "Exception")
            End If
        End Try

        ' A non-zero lRet becomes True and CInt(True) is -1, so success gives -1 and otherwise 0,
        ' including when the window was already in front and no call was made.
        Form_SetActiveWindowThread = CInt(CBool(lRet))

    End Function

    ''' <summary>
    ''' Reads the default value of the mailto open command from HKEY_CLASSES_ROOT; a missing key
    ''' raises inside Try and yields "".
    ''' </summary>
    Public Function GetDefaultEMAILClientPath() As String

        GetDefaultEMAILClientPath = ""
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing

        Try

            regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("mailto\shell\open\command")
            GetDefaultEMAILClientPath = regKey.GetValue("").ToString()

            ' Exit Function inside Try still runs Finally, so the key is closed on every path.
            Exit Function


        Catch ex As Exception

        Finally
            If regKey IsNot Nothing Then
                regKey.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Tells whether a process of the given program runs; a quoted command line is reduced to its
    ''' first quoted part, then folder and extension are removed, because GetProcessesByName expects
    ''' a bare name. Example: """C:\p q\x.exe"" /a" gives "x".
    ''' </summary>
    Public Function IsProcessRunning(ByVal parProcessName As String) As Boolean

        Dim bRet As Boolean = False

        Try

            Dim strProcessWithoutPath As String = parProcessName

            If strProcessWithoutPath.StartsWith("""") Then 'Wenn es anführungszeichen gibt im eg. "C:\asdadf dsf\asdf" "..."
                If strProcessWithoutPath.StartsWith("""") Then strProcessWithoutPath = strProcessWithoutPath.Substring(1)
                If strProcessWithoutPath.EndsWith("""") Then strProcessWithoutPath = strProcessWithoutPath.Substring(0, strProcessWithoutPath.Length - 1)
                'arguments so gut wie weg oder nicht... nur noch erster teil

                Dim strProcessStr() As String = strProcessWithoutPath.Split(CChar(""""))
                Dim strParts As String

                For Each strParts In strProcessStr
                    If strParts.Trim() <> "" Then
                        strProcessWithoutPath = strParts.Trim()
                        Exit For
                    End If
                Next

            End If

            strProcessWithoutPath = OhnePfad(strProcessWithoutPath, True)

            If Process.GetProcessesByName(strProcessWithoutPath).Length > 0 Then
                Return True
            End If


        Catch ex As Exception
        End Try

        Return bRet

    End Function
    ''' <summary>
    ''' Finds the project and LV IDs for an LV database named "ProNr__LVNr.ext" by joining LVHeader
    ''' with Projekt; True only when both IDs are non-zero.
    ''' </summary>
    Public Function GetProID_LVID_ByLVDatabaseName(ByVal parLVDBName As String, ByRef parProID As Int32, _
                                                   ByRef parLVID As Int32) As Boolean

        GetProID_LVID_ByLVDatabaseName = False
        parProID = 0
        parLVID = 0

        Try
            Dim strLVOhnePfadOhneExt As String = OhnePfad(parLVDBName, True)

            Dim strsep(0) As String
            strsep(0) = "__"

            ' RemoveEmptyEntries drops empty parts, so "12___7" splits into "12" and "_7"; names
            ' with more than one "__" are not looked up.
            Dim strparts() As String = strLVOhnePfadOhneExt.Split(strsep, StringSplitOptions.RemoveEmptyEntries)

            If strparts.Length = 2 Then

                Dim strProNr As String = strparts(0)
                Dim strLVNr As String = strparts(1)
                ' Single quotes are doubled so they stay part of the SQL string literals.
                Dim strSQL As String = "SELECT LVHeader.ProjektID AS PROID, LVHeader.ID AS LVID " & _
                                       "FROM LVHeader INNER JOIN Projekt ON LVHeader.ProjektID = Projekt.ID " & _
                                       "WHERE Projekt.ProNr = '" & strProNr.Replace("'", "''") & "' " & _
                                       "AND LVHeader.LVNr = '" & strLVNr.Replace("'", "''") & "' "

                Dim h As System.Collections.Generic.List(Of System.Collections.Hashtable) = _
                   BPDBEngine.SetUpSELECT(WinPfad("Projekt", False) & "PROJEKT.BP3DB", strSQL)

                ' Exactly one matching row is required; none or several leave both IDs at 0.
                If h.Count = 1 Then

                    parProID = CInt(h(0).Item("PROID".ToUpper))
                    parLVID = CInt(h(0).Item("LVID".ToUpper))

                End If
            End If

        Catch ex As Exception
        Finally
            ' Finally sets the result on every path, exceptions included.
            If parProID = 0 Or parLVID = 0 Then GetProID_LVID_ByLVDatabaseName = False Else GetProID_LVID_ByLVDatabaseName = True
        End Try

    End Function
    Function GetNewGUIDasStr() As String
        Return Guid.NewGuid().ToString()
    End Function
    ''' <summary>
    ''' Returns the user profile folder, or a named sub-folder of it, ending in a backslash; if it
    ''' does not exist, the temp folder (or "") is returned instead.
    ''' </summary>
    Public Function Userprofile_GetLocalPath(Optional ByVal parDirWanted As String = "", _
                                             Optional ByVal parGetTempDirIfNotFound As Boolean = True) As String

        Dim sRet As String = ""

        Try

            If parDirWanted = "" Then
                sRet = Environment.ExpandEnvironmentVariables("%userprofile%")
            Else
                ' E.g. parDirWanted "Documents" gives the expanded "%userprofile%\Documents\".
                sRet = Environment.ExpandEnvironmentVariables("%userprofile%") & "\" & parDirWanted & "\"
            End If

            ' The check runs on disk as a folder check, since parLook4Dir and
            ' parDontLook4SQLTables are both True.
            If Not UexistNet(sRet, True, True) Then : sRet = ""
            End If

            If sRet = "" And parGetTempDirIfNotFound Then : sRet = GetTempDir()
            End If

        Catch ex As Exception
            sRet = ""
        End Try

        If sRet <> "" And Not sRet.EndsWith("\") Then : sRet = sRet & "\"
        End If

        Return sRet

    End Function
    Public Function GetTempDir() As String

        Dim sRet As String = ""


        ' %tmp% is preferred over %temp%, and the result gets a trailing backslash.
        sRet = Environment.ExpandEnvironmentVariables("%tmp%")

        If sRet Is Nothing OrElse sRet = "" Then sRet = Environment.ExpandEnvironmentVariables("%temp%")

        If sRet Is Nothing Then sRet = ""

        If sRet <> "" And Not sRet.EndsWith("\") Then sRet = sRet & "\"


        Return sRet

    End Function




    'Ergänzung: BPProID/BPLvId status für Gegen-menü "letztes Projekt"
    Public Function NullDate4SQL() As String
        ' A new DateTime is midnight, so this returns "#00:00:00#", a time between "#" delimiters.
        Dim sZeit As String = (New DateTime()).ToString("HH:mm:ss")
        Return "#" & sZeit & "#"
    End Function

    ''' <summary>
    ''' Writes or reads the last used project as one "|"-separated setting: number or ID in upper
    ''' case, tag, app ID and timestamp.
    ''' </summary>
    Public Sub WriteReadLastProjekt(ByRef parProNrOrID_ As String, ByVal parWrite As Boolean, _
                                    Optional ByRef parTag As String = "", Optional ByRef parAppID As Int32 = 0, _
                                    Optional ByRef parDateTime As DateTime = Nothing)

        Dim sRet As String = ""
        Dim lStartpos As Integer = 0

        If parWrite Then
            If parProNrOrID_ <> "" Then
                'Write
                Dim sFormat As String = "dd.MM.yyyy HH:mm:ss"
                ' E.g. "p1", tag "X", app 3 gives "P1|X|3|" plus the current time as dd.MM.yyyy
                ' HH:mm:ss and a closing "|".
                sRet = UCase(parProNrOrID_) & "|" & parTag & "|" & parAppID & "|" & Now.ToString(sFormat) & "|"
                Calletra_Schreiben("App/Module", "LastProjekt", sRet)
            End If
        Else
            'Read
            sRet = Calletra_Eintrag("App/Module", "LastProjekt", "")
            ' An empty setting leaves every output unchanged.
            If sRet = "" Then Exit Sub

            Try

                ' lStartpos carries the read position from field to field, with each UParseString
                ' call stepping past one "|".
                parProNrOrID_ = UParseString(lStartpos, sRet, "|")
                parTag = UParseString(lStartpos, sRet, "|")
                'TryParse ist weniger tollerant: Bei w+h leer kein Error, jedoch parAppId bleibt 0
                If Not Integer.TryParse(UParseString(lStartpos, sRet, "|"), parAppID) Then parAppID = 0
                'throws exception
                parDateTime = CDate(UParseString(lStartpos, sRet, "|"))

            Catch ex As Exception
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Counts the rows of Projekt; a NULL count or a failed query gives 0.
    ''' </summary>
    Public Function lGetProjektAnzahl() As Integer
        lGetProjektAnzahl = 0

        Dim sSQL As String = ""
        Dim h As System.Collections.Generic.List(Of System.Collections.Hashtable)

        Try
            'Pfad der Projektdatenbank
            Dim pathprojekt As String = WinPfad("Projekt", False) & "PROJEKT.BP3DB"

            'Define SQL
            sSQL = "SELECT COUNT(ID) AS ANZAHLPROJS FROM Projekt"

            'Set up a recordset
            h = BPDBEngine.SetUpSELECT(pathprojekt, sSQL)
            If Not h Is Nothing Then
                For Each c_h As Hashtable In h
                    If Not IsDBNull(c_h.Item("ANZAHLPROJS".ToUpper)) Then
                        lGetProjektAnzahl = CInt(c_h.Item("ANZAHLPROJS".ToUpper))
                    End If
                Next
            End If

        Catch ex As Exception
            lGetProjektAnzahl = 0
        End Try

    End Function

    ''' <summary>
    ''' Waits about parTicks milliseconds, measured with GetTickCount, while processing window
    ''' messages so the UI keeps responding.
    ''' </summary>
    Public Sub Delay(ByVal parTicks As Long)
        Dim lTickStartup As Long = 0
        lTickStartup = GetTickCount() + parTicks
        Do
            Application.DoEvents()
        Loop While lTickStartup >= GetTickCount()
    End Sub

    ''' <summary>
    ''' Parses a number written with "," or "." as decimal mark, using only the leading run of
    ''' digits and dots, so "12,5 kg" gives 12.5 and text without that run gives 0.
    ''' </summary>
    Function ToVal(ByVal Value As String) As Double

        If Not IsDesignNET() Then
            ' Errors are suppressed only outside design mode.
            On Error Resume Next
        End If

        ' When both marks occur, the one that appears first is taken as the thousands separator
        ' and removed: "1.234,5" becomes "1234,5", "1,234.5" becomes "1234.5".
        If InStr(Value, ".") > 0 And InStr(Value, ",") > 0 Then

            If InStr(Value, ".") < InStr(Value, ",") Then
                Value = Replace(Value, ".", "")
            Else
                Value = Replace(Value, ",", "")
            End If

        End If

        ' A remaining comma becomes the decimal point that the en-GB culture below expects.
        Value = Replace(Value, ",", ".")

        'nur den führenden Zahlenteil übernehmen
        Dim Index As Integer
        Dim sRet As String = ""
        For Index = 0 To Len(Value) - 1

            If Char.IsNumber(Value.Chars(Index)) Or Value.Chars(Index) = "." Then
                sRet = sRet & Value.Chars(Index)
            Else
                Exit For
            End If

        Next Index

        Value = sRet


        If Value = "" Then
            ToVal = CDbl(0)
            Exit Function
        End If

        Dim styles As NumberStyles = NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or _
                                     NumberStyles.AllowLeadingSign Or NumberStyles.AllowTrailingSign Or _
                                     NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands Or _
                                     NumberStyles.AllowExponent

        Dim culture As CultureInfo = CultureInfo.CreateSpecificCulture("en-GB")
        Dim parseValue As Double

        ' More than one dot, as in "1.2.3", makes TryParse fail and the result 0.
        Dim result As Boolean = Double.TryParse(Value, styles, culture, parseValue)

        If result Then

            ToVal = parseValue

        Else
            ToVal = CDbl(0)

        End If

    End Function


    ''' <summary>
    ''' Win32 imports used by Delay and Form_SetActiveWindowThread.
    ''' </summary>
    Private Declare Function GetTickCount Lib "kernel32" () As Long

    Private Declare Function GetWindowThreadProcessId Lib "user32" _
      (ByVal hwnd As IntPtr, ByVal lpdwProcessId As Integer) As Integer

    Private Declare Function IsIconic Lib "user32.dll" _
      (ByVal hwnd As IntPtr) As Boolean

    ''' <summary>
    ''' A non-zero fAttach attaches the two threads' input and zero detaches it.
    ''' </summary>
    Private Declare Function AttachThreadInput Lib "user32" _
      (ByVal idAttach As IntPtr, ByVal idAttachTo As IntPtr, _
      ByVal fAttach As Integer) As Integer


End Module
