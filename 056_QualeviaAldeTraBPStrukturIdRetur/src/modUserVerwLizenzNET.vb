' Manages the user database USER.BP3DB in the license path: creating it from a backup or template,
' backing it up, and reading and setting the user-management switch and the inheritance flag. User
' management counts as on when table RechtDatei is empty; UV_Ausschalten adds a row and
' UV_Einschalten deletes all rows. bHatUserVerwLizenz and bVererbungsFlagIstAn cache their first
' result in module fields, so switches made later in the same process do not change what they
' return. MakeUserDbBackup writes USER\CIVCO.CIV, which CopyUserDbStruk prefers when it recreates
' a missing database.
Imports Qualevia.Allgemein
Imports System
Imports Qualevia.Allgemein.DB.BPDBEngine
Imports Qualevia.Allgemein.DB
Imports System.Collections.Generic

Public Module modUserVerwLizenzNET
    Private msbHatUserVerwLizenz As Boolean
    Private msbUserVerwLizenzGeprueft As Boolean 'braucht man nur, damit nicht jedes Mal geprüft werden muss

    ''' <summary>
    ''' Acts only in Access mode and only when USER.BP3DB is missing. It copies from USER\CIVCO.CIV
    ''' if that exists, otherwise from the template USERSTRUK.BP3DB, and returns True on every path.
    ''' </summary>
    Public Function CopyUserDbStruk() As Boolean
        Dim lRet As Boolean
        Dim lFehler As Integer

        lRet = True
        If GETDBMode = bp_DBTypes.bp_Access Then
            'Prüfen, ob USER.BP3DB existiert
            If Not UexistNet(LizPfad4USER(False) & "USER.BP3DB", False, True) Then
                'USER tasächlich kopieren
                'zunächst nach der Existens von CIVCO.CIV suchen
                If UexistNet(WinPfad("USER", False) & "CIVCO.CIV", False, True) Then
                    'Kopieren, Gefahr, daß CIVCO.CIV hier wegen ReadOnly nicht kopiert werden kann,
                    'daher nur die Datei über die Funktion kopieren und
                    'nicht über die normale copy-Funktion, die auf Fremdtabellen zugreift
                    Call UFileCopySimple(
                        WinPfad("USER", False) & "CIVCO.CIV",
                        LizPfad4USER(False) & "USER.BP3DB",
                        lFehler, True)
                    Return lRet
                Else
                    'usersruk neu nach user kopieren
                    'userstruk von eignemen Programm-Verz holen
                    Call UFileCopySimple(
                        WinPfad("STRUKTUREN", False) & "USERSTRUK.BP3DB",
                        LizPfad4USER(False) & "USER.BP3DB",
                        lFehler, True)
                End If
            End If
        End If

        Return lRet
    End Function

    ''' <summary>
    ''' True only if the module license check passes and user management is switched on; the
    ''' combined result is computed once and reused for the rest of the process.
    ''' </summary>
    Public Function bHatUserVerwLizenz() As Boolean

        If Not msbUserVerwLizenzGeprueft Then
            msbHatUserVerwLizenz = modLicenseServerNET.IsLicensed(16, False, True)
            If msbHatUserVerwLizenz Then
                msbHatUserVerwLizenz = UVistEINgeschaltet()
            End If
            msbUserVerwLizenzGeprueft = True
        End If
        bHatUserVerwLizenz = msbHatUserVerwLizenz
    End Function
    ''' <summary>
    ''' Any exception from the license check is reported as not licensed.
    ''' </summary>
    Public Function bHatLizenzFuerModul(ByVal parEnumAppID As KonstantenNET.enumAppID) As Boolean
        Dim lRet As Boolean = False

        Try
            lRet = modLicenseServerNET.IsLicensed(parEnumAppID, False, True)
        Catch ex As Exception
            lRet = False
        End Try
        Return lRet

    End Function
    ''' <summary>
    ''' True when RechtDatei has no rows, meaning no switch-off row exists; any exception yields
    ''' False.
    ''' </summary>
    Public Function UVistEINgeschaltet() As Boolean
        Dim strSQL As String
        Dim lPfadTarget As String
        Dim lTemp As Long
        Dim lresult As List(Of Hashtable)

        Try
            lPfadTarget = LizPfad4USER(False) & "USER.BP3DB"
            strSQL = "SELECT COUNT(*) AS MYCOUNT FROM RechtDatei "
            lresult = SetUpSELECT(lPfadTarget, strSQL)
            lTemp = CLng(lresult(0)("MYCOUNT".ToUpper))
            UVistEINgeschaltet = (lTemp = 0)

        Catch ex As Exception
            UVistEINgeschaltet = False
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Switches user management off by adding the marker row that makes RechtDatei non-empty.
    ''' </summary>
    Public Sub UV_Ausschalten()
        Dim strSQL As String
        Dim lPfadTarget As String

        lPfadTarget = LizPfad4USER(False) & "USER.BP3DB"
        strSQL = "INSERT INTO RechtDatei (DateiTyp, DateiName) " & _
                "VALUES ('UV', 'BP_USERVERWALTUNG')"
        SetUpNonSELECT(lPfadTarget, strSQL)

    End Sub

    ''' <summary>
    ''' Switches it on by emptying RechtDatei completely, including any rows besides the marker.
    ''' </summary>
    Public Sub UV_Einschalten()
        Dim strSQL As String
        Dim lPfadTarget As String

        lPfadTarget = LizPfad4USER(False) & "USER.BP3DB"
        strSQL = "DELETE FROM RechtDatei"
        SetUpNonSELECT(lPfadTarget, strSQL)

    End Sub
    ''' <summary>
    ''' Setzt eine Sicherung auf LIZENZ\CIVCO.CIV an
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeUserDbBackup() As Boolean
        Dim strPfad As String
        Dim lFehler As Integer

        ' Outside Access mode there is no file to copy, so success is reported at once.
        If GETDBMode <> bp_DBTypes.bp_Access Then
            Return True
        End If

        strPfad = LizPfad4USER(False) & "USER.BP3DB"
        'zuerst LIZENZ\CIVCO.CIV sichern
        Call UFileCopySimple(
            strPfad,
            WinPfad("LIZENZ", False) & "CIVCO.CIV",
            lFehler, True)
        ' If the first copy fails, the USER copy is never attempted.
        If lFehler > 0 Then
            Return False
        End If

        'jetzt USER\CIVCO.CIV sichern
        Call UFileCopySimple(
            LizPfad4USER(False) & "USER.BP3DB",
            WinPfad("USER", False) & "CIVCO.CIV",
            lFehler, True)
        If lFehler > 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    Private msbUV_ErbenGeprueft As Boolean
    Private mbUV_ErbenIstAn As Boolean
    ''' <summary>
    ''' Reads IstAn from the first Vererbung row once and caches it; no rows gives False. After an
    ''' exception nothing is cached, False is returned and the next call queries again.
    ''' </summary>
    Public Function bVererbungsFlagIstAn() As Boolean
        Dim strPfad As String
        Dim strSQL As String
        Dim bFehler As Boolean

        strPfad = LizPfad4USER(False) & "USER.BP3DB"
        bFehler = False
        If msbUV_ErbenGeprueft Then
            Return mbUV_ErbenIstAn
        Else
            mbUV_ErbenIstAn = False
            Try
                strSQL = "SELECT IstAn FROM Vererbung "
                Dim lresult As List(Of Hashtable)
                lresult = SetUpSELECT(strPfad, strSQL)
                If lresult.Count > 0 Then
                    mbUV_ErbenIstAn = CBool(lresult(0)("IstAn".ToUpper))
                End If
                bFehler = mbUV_ErbenIstAn
                msbUV_ErbenGeprueft = True

            Catch ex As Exception
                bVererbungsFlagIstAn = False
                If IsDesignNET Then
                    MsgBox("modUserVerwLizenzNet -> bVererbungsFlagIstAn -> :" & ex.Message)
                End If
            End Try

            Return bFehler
        End If

    End Function
    Public Sub VererbungEinschalten()
        Dim strPfad As String
        Dim strSQL As String

        strPfad = LizPfad4USER(False) & "USER.BP3DB"
        Try
            'Gibt es schon den Flag?
            strSQL = "SELECT * FROM Vererbung "
            Dim lresult As List(Of Hashtable)
            lresult = SetUpSELECT(strPfad, strSQL)
            ' Keeps the flag in Vererbung: inserts a row when the table is empty, otherwise
            ' updates every row. The cached value in bVererbungsFlagIstAn is not refreshed here.
            If lresult.Count = 0 Then
                strSQL = "INSERT INTO Vererbung (IstAn) VALUES (TRUE) "
            Else
                strSQL = "UPDATE Vererbung SET IstAn = TRUE "
            End If
            SetUpNonSELECT(strPfad, strSQL)

        Catch ex As Exception
            If IsDesignNET Then
                MsgBox("modUserVerwLizenzNet -> VererbungEinschalten -> :" & ex.Message)
            End If
        End Try
    End Sub
    Public Sub VererbungAusschalten()
        Dim strPfad As String
        Dim strSQL As String

        strPfad = LizPfad4USER(False) & "USER.BP3DB"
        Try
            'Gibt es schon den Flag?
            strSQL = "SELECT * FROM Vererbung "
            Dim lresult As List(Of Hashtable)
            lresult = SetUpSELECT(strPfad, strSQL)
            If lresult.Count = 0 Then
                strSQL = "INSERT INTO Vererbung (IstAn) VALUES (FALSE) "
            Else
                strSQL = "UPDATE Vererbung SET IstAn = FALSE "
            End If
            SetUpNonSELECT(strPfad, strSQL)

        Catch ex As Exception
            If IsDesignNET Then
                MsgBox("modUserVerwLizenzNet -> VererbungAusschalten -> :" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' In Access mode, when USER.BP3DB lacks a Vererbung table, creates it together with its rows
    ''' by SELECT INTO from the same table in the template USERSTRUK.BP3DB.
    ''' </summary>
    Public Sub KonvertierungUserVerw()
        Dim strPfad As String
        Dim strSQL As String

        strPfad = LizPfad4USER(False) & "USER.BP3DB"
        Try
            ' Vererbungstabelle in die USER.BP3DB kopieren, 
            ' falls sie hier nicht existiert
            If GETDBMode = bp_DBTypes.bp_Access Then
                If Not BPDBEngine.TableExist(strPfad, "Vererbung") Then
                    strSQL = "SELECT * INTO Vererbung FROM Vererbung IN '" & WinPfad("STRUKTUREN", False) & "USERSTRUK.BP3DB' "
                    SetUpNonSELECT(strPfad, strSQL)
                End If
            End If

        Catch ex As Exception
            MsgBox(Trt("Fehler beim anlegen der Vererbungstabelle!"), MsgBoxStyle.Critical, Trt("Userverwaltung"))
        End Try
    End Sub

End Module
