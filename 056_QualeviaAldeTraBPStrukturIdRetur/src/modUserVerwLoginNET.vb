' Handles login and permission checks for the program: LoginOkNET runs the login dialog through
' late-bound COM user-management objects and stores the user's name, id and superuser/super-reader
' flags in module-level fields that the other routines read. Rights on individual items (types
' such as PR, LV, AU, ZA, LB, BR, ST) are either queried live through the COM permission object or
' cached in a Hashtable filled from the USER.BP3DB database. Most routines grant everything when
' bHatUserVerwLizenz reports no user-management licence. LoginOkNET, or the lazy calls to it when
' lLoggedInUserId is 0, must run before the cached checks give per-user results. Further routines
' rename, delete, bulk-assign and inherit rights rows in the database, and build SQL WHERE filters
' from the cache.
Option Strict Off
Option Explicit On

Imports Qualevia.Allgemein.DB

Public Module modUserVerwLoginNET
    ''' <summary>
    ''' Name of the logged-in user; it is set only after a successful login and permission check in
    ''' LoginOkNET.
    ''' </summary>
    Public sLoggedInUserName As String
    ''' <summary>
    ''' Id of the logged-in user. 0 means no login has happened yet, and Fill_dicUserBerechtigungen
    ''' and bRestrictedDialog_4Kunde then call LoginOkNET("") themselves. The cache queries,
    ''' ShowBerechtigungsVergabe and VererbeBerechtigung all work with this id.
    ''' </summary>
    Public lLoggedInUserId As Integer
    ''' <summary>
    ''' When True, GetBerechtigungenFromDic reports all three flags as set without looking at the
    ''' cache, and GetBerechtigungsWhereClause returns an empty filter.
    ''' </summary>
    Public bIsSuperuser As Boolean
    Public bIsSuperReader As Boolean '.NET: lieste auch in "Superreader" gelöschter Items; darf alles kannSucheErsetzen

    ''' <summary>
    ''' Cache of the logged-in user's item rights. The key is the type code followed by the item
    ''' Kuerzel, for example "PRP1". The value is six characters: three two-character flags for
    ''' read, write and owner, each "-1" (set) or "+0" (not set). For example, "-1+0+0" means read
    ''' only. Callers may pass their own Hashtable instead of this one.
    ''' </summary>
    Public dicUserBerechtigungen As New Hashtable


    ''' <summary>
    ''' Makes a value usable inside a single-quoted SQL literal by doubling every apostrophe, so a'b
    ''' becomes a''b. All string values placed into the SQL of this module go through it.
    ''' </summary>
    Private Function SqlText(ByVal sWert As String) As String
        SqlText = Replace(sWert, "'", "''")
    End Function


    ''' <summary>
    ''' Returns True when the user is logged in and holds the right sStartRechtKuerzel; an empty
    ''' code skips the right check. Without a user-management licence it returns True at once,
    ''' except for "UV_START", which always goes through the full check. The three COM objects are
    ''' created inside the Try block and released in Finally on every exit path, including the early
    ''' Exit Function.
    ''' </summary>
    Public Function LoginOkNET(ByVal sStartRechtKuerzel As String) As Boolean
        '20194.2 ANFANG
        Const constUserVerw_VerifyUser_Successfull As Long = 4   'bp_UserVerw.VerifyUser
        ' Result codes returned by VerifyUser; the Select Case blocks below branch on these
        ' values, and any other value just repeats the dialog loop.
        Const constUserVerw_VerifyUser_UserNotFound As Long = 1   'bp_UserVerw.VerifyUser
        Const constUserVerw_VerifyUser_PasswordFail As Long = 2   'bp_UserVerw.VerifyUser
        Const constUserVerw_VerifyUser_IntegrityFail As Long = 3   'bp_UserVerw.VerifyUser
        Dim bHatRecht As Boolean
        '20194.2 ENDE

        Dim objUser As Object 'bp_Runtime.bp_User
        Dim objUserVerw As Object 'bp_UserVerw.clsUserVerw
        Dim objRecht As Object 'bp_BeRecht.clsRecht
        Dim bContinue As Boolean
        Dim lResult As Long
        Dim bHatLizenz As Boolean
        Dim bNeuLoginOk As Boolean
        ' The result defaults to False, so every path that does not set it explicitly (licence
        ' server failure, cancelled dialog, missing right, exception) reports a failed login.
        Dim bLoginOk As Boolean = False

        bLoginOk = False
        ' If the licence server cannot be initialised, the function stops before the Try block and
        ' no COM object is created.
        If InitLicenseServer() = False Then
            LoginOkNET = bLoginOk
            Exit Function
        End If

        Try
            ' Runs before the licence check, so it also runs on the unlicensed fast path.
            Call CopyUserDbStruk()
            ' Without a user-management licence every start is allowed, except starting the user
            ' management itself with "UV_START", which continues to the real login.
            If bHatUserVerwLizenz() = False And sStartRechtKuerzel <> "UV_START" Then
                bLoginOk = True
                LoginOkNET = bLoginOk
                Exit Function
            End If

            bHatLizenz = False
            ' The user object is checked next: if it already carries a name and a non-zero id, the
            ' dialog is skipped and that identity is used.
            objUser = CreateObject("bp_Runtime.bp_User")
            objUserVerw = CreateObject("bp_UserVerw.clsUserVerw")
            objRecht = CreateObject("bp_BeRecht.clsRecht")
            'Add Button gedrückt? oder beim Start noch kein User da?
            If Trim(objUser.sUserName) = "" Or objUser.lUserId = 0 Then
                ' Repeats the login dialog until VerifyUser succeeds or the user cancels
                ' (ShowLogin returns False). Failure results show a message and then repeat the
                ' loop.
                Do
                    bContinue = objUserVerw.ShowLogin("Login QUALEVIA AVA")
                    If bContinue Then
                        lResult = objUserVerw.VerifyUser
                        bHatLizenz = False
                        Select Case lResult
                            Case constUserVerw_VerifyUser_UserNotFound
                                Beep()
                                MsgBox(Trt("Das System konnte Sie nicht anmelden. Der Benutzer konnte nicht gefunden werden."), MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal, "Login QUALEVIA AVA")
                            Case constUserVerw_VerifyUser_PasswordFail
                                Beep()
                                MsgBox(Trt("Das System konnte Sie nicht anmelden. Überprüfen Sie das Passwort!") & vbCrLf & Trt("Bei Passwörtern wird die Groß-/Kleinschreibung beachtet.") & vbCrLf & Trt("Stellen Sie sicher, daß die FESTELLTASTE nicht versehentlich aktiviert ist!"), MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal, "Login QUALEVIA AVA")
                            Case constUserVerw_VerifyUser_IntegrityFail
                                MsgBox(Trt("Die Integrität der Userverwaltung wurde verletzt.") & vbCrLf & vbCrLf & Trt("Bitte wenden Sie sich an Ihren Administrator!"), MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal, "Login QUALEVIA AVA")
                            Case constUserVerw_VerifyUser_Successfull
                                ' On success, the verified identity is copied into the user
                                ' object; the right check and the module fields below read it from
                                ' there.
                                objUser.sUserName = objUserVerw.UserName
                                objUser.lUserId = objUserVerw.UserId
                                bHatLizenz = True
                        End Select
                    End If
                Loop While bContinue And Not bHatLizenz
            Else
                bHatLizenz = True
            End If

            If bHatLizenz Then
                ' An empty right code means only a login is needed, so the right counts as held.
                If sStartRechtKuerzel <> "" Then
                    objRecht.UserId = objUser.lUserId
                    objRecht.Kuerzel = sStartRechtKuerzel
                    bHatRecht = objRecht.HatRecht
                Else
                    bHatRecht = True
                End If

                If bHatRecht Then
                    sLoggedInUserName = objUser.sUserName
                    lLoggedInUserId = objUser.lUserId

                    ' The name is written back into the user-management object before the
                    ' superuser and super-reader flags are read, so both flags refer to the
                    ' logged-in user.
                    objUserVerw.UserName = sLoggedInUserName
                    bIsSuperuser = objUserVerw.IsSuperUser
                    bIsSuperReader = objUserVerw.IsSuperReader

                    bLoginOk = True
                Else
                    ' Only a missing "UV_START" right offers to log in as another user; for any
                    ' other right the user just gets a message and the login fails.
                    If sStartRechtKuerzel = "UV_START" Then
                        '-------------------------------------------
                        '   Kein Recht zum Starten? → Vielleicht nicht als richtiger User angemeldet? Login anzeigen, mit Option nichts machen zu müssen. 
                        '   Wenn OK → Dialog beenden und einfach loslegen
                        If MsgBox(
                        Trt("User:") & " '" + objUser.sUserName + "'" & vbCrLf &
                        Trt("Sie haben nicht genügend Rechte um die Userverwaltung zu starten!") & vbCrLf &
                        Trt("Wollen Sie sich unter einem anderem Namen einloggen?"),
                        MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, Trt("Benutzerverwaltung")
                        ) = vbOK Then
                            '---------------------------------
                            'Login mit der Userverwaltung
                            Do
                                ' Second login loop, used when the first identity lacks the right
                                ' for the user management. It ends on success or cancel; on cancel
                                ' bNeuLoginOk stays False.
                                bContinue = objUserVerw.ShowLogin("Login QUALEVIA AVA")
                                If bContinue Then
                                    lResult = objUserVerw.VerifyUser
                                    bNeuLoginOk = False
                                    Select Case lResult
                                        Case constUserVerw_VerifyUser_UserNotFound
                                            Beep()
                                            MsgBox(Trt("Das System konnte Sie nicht anmelden. Der Benutzer konnte nicht gefunden werden."), MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal, "Login QUALEVIA AVA")
                                        Case constUserVerw_VerifyUser_PasswordFail
                                            Beep()
                                            MsgBox(Trt("Das System konnte Sie nicht anmelden. Überprüfen Sie das Passwort!") & vbCrLf & Trt("Bei Passwörtern wird die Groß-/Kleinschreibung beachtet.") & vbCrLf & Trt("Stellen Sie sicher, daß die FESTELLTASTE nicht versehentlich aktiviert ist!"), MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal, "Login QUALEVIA AVA")
                                        Case constUserVerw_VerifyUser_IntegrityFail
                                            MsgBox(Trt("Die Integrität der Userverwaltung wurde verletzt.") & vbCrLf & vbCrLf & Trt("Bitte wenden Sie sich an Ihren Administrator!"), MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal, "Login QUALEVIA AVA")
                                        Case constUserVerw_VerifyUser_Successfull
                                            bNeuLoginOk = True
                                    End Select
                                End If
                            Loop While bContinue And Not bNeuLoginOk
                        Else
                            ' The user declined to log in under another name, so the login fails.
                            bNeuLoginOk = False
                        End If
                        '--------------------------------------

                        If bNeuLoginOk Then
                            'endprüfung
                            objRecht.UserId = objUserVerw.UserId
                            ' The right is checked again for the newly verified user. The module
                            ' fields are then taken from the user-management object, because the
                            ' user object still holds the previous identity.
                            objRecht.Kuerzel = sStartRechtKuerzel
                            If objRecht.HatRecht Then
                                sLoggedInUserName = objUserVerw.UserName
                                lLoggedInUserId = objUserVerw.UserId

                                objUserVerw.UserName = sLoggedInUserName
                                'User ist Superuser
                                bIsSuperuser = objUserVerw.IsSuperUser
                                bIsSuperReader = objUserVerw.IsSuperReader

                                bLoginOk = True
                            Else
                                MsgBox(Trt("User") & ": '" + objUserVerw.UserName + "'" &
                                    Trt("Nicht genügend Rechte um die Userverwaltung zu starten!"),
                                    MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal)
                                ' The new identity also lacks the right, so the login fails and
                                ' the module fields are not changed.
                                bLoginOk = False
                            End If
                        Else
                            bLoginOk = False
                        End If
                        '--------------------------------------
                    Else
                        'nicht genügend Rechte um das Modul zu starten
                        MsgBox(Trt("User") & ": '" + objUser.sUserName + "'" & vbCrLf &
                            Trt("Nicht genügend Rechte um dieses Modul zu starten!"),
                            MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal)
                        bLoginOk = False
                    End If
                End If
            Else
                bLoginOk = False
            End If

        Catch exc As Exception
            ' Any COM or late-binding error ends in a failed login. The technical error number is
            ' shown only in design mode; a general message is always shown.
            bLoginOk = False
            If IsDesignNET() Then
                MsgBox("Error Nummer:" & Err.Number & vbCrLf & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal)
            End If
            MsgBox(Trt("Es ist ein Fehler beim Login aufgetreten."), MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Trt("Login"))
        Finally
            ' Each COM object is released only if it was created, because an exception or early
            ' exit can happen before all three exist.
            If Not objUserVerw Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objUserVerw)
                objUserVerw = Nothing
            End If
            If Not objRecht Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRecht)
                objRecht = Nothing
            End If
            If Not objUser Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objUser)
                objUser = Nothing
            End If
        End Try
        ' The result is taken from bLoginOk, which is False unless one of the success paths set
        ' it.
        LoginOkNET = bLoginOk
    End Function

    ''' <summary>
    ''' Checks one right code for a user through the COM permission object and returns True when it
    ''' is held. Without a licence, or with user id 0, it returns True. When parMitMessage is set, a
    ''' denied right shows a message, and parAktion, if given, names the refused action. An
    ''' exception returns False.
    ''' </summary>
    Public Function UserHatRechtNET(parUserId As Integer, parRechtKuerzel As String, parMitMessage As Boolean, parAktion As String) As Boolean
        Dim objRecht As Object 'bp_BeRecht.clsRecht
        Dim sMsg As String
        Dim bReturn As Boolean = True

        Try
            If bHatUserVerwLizenz() Then
                ' User id 0 means no login has happened yet. Access is granted anyway, and only
                ' design mode shows a warning.
                If parUserId = 0 Then
                    bReturn = True
                    If IsDesignNET() Then
                        MsgBox("UserId ist 0 - wurde der 'LoginOk' gemacht?", MsgBoxStyle.SystemModal, "Design")
                    End If
                Else
                    objRecht = CreateObject("bp_BeRecht.clsRecht")
                    objRecht.UserId = parUserId
                    objRecht.Kuerzel = parRechtKuerzel
                    bReturn = objRecht.HatRecht
                End If
            Else
                bReturn = True
            End If
            ' The message is shown only when the right is missing and the caller asked for it; the
            ' right code appears in the title to help with support.
            If bReturn = False And parMitMessage Then
                If parAktion <> "" Then
                    sMsg = Trt("Sie haben nicht das Recht diese Aktion auszuführen:") & vbNewLine & parAktion
                Else
                    sMsg = Trt("Sie haben nicht das Recht diese Aktion auszuführen!")
                End If
                MsgBox(sMsg, MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal,
                    Trt("Rechteüberprüfung") & "   [" & parRechtKuerzel & "]")
            End If
        Catch exc As Exception
            ' On an error the right counts as missing, and the right code is shown in the message.
            bReturn = False
            MsgBox(Trt("Es ist ein Fehler bei der Rechteüberprüfung aufgetreten.") & " (" & parRechtKuerzel & ")", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
                Trt("Rechteüberprüfung"))
        Finally
            If Not objRecht Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRecht)
                objRecht = Nothing
            End If
        End Try
        UserHatRechtNET = bReturn
    End Function

    ''' <summary>
    ''' Returns the user's rights as the string built by the COM permission object.
    ''' "HAT_ALLE_RECHTE" is returned when there is no licence or the user id is 0, and
    ''' "FEHLER_AUFGETRETEN" when an exception occurs; callers have to test for these two values.
    ''' </summary>
    Public Function UserGetRechteKuerzelStrNET(parUserId As Long) As String
        Dim objRecht As Object 'bp_BeRecht.clsRecht
        Dim strReturn As String = ""

        Try
            If bHatUserVerwLizenz() Then
                If parUserId = 0 Then
                    strReturn = "HAT_ALLE_RECHTE"
                    If IsDesignNET() Then
                        MsgBox("UserId ist 0 - wurde der 'LoginOk' gemacht?", MsgBoxStyle.SystemModal, "Design")
                    End If
                Else
                    objRecht = CreateObject("bp_BeRecht.clsRecht")
                    objRecht.UserId = parUserId
                    strReturn = objRecht.GetRechteKuerzelStrOfUser
                End If
            Else
                strReturn = "HAT_ALLE_RECHTE"
            End If
        Catch exc As Exception
            strReturn = "FEHLER_AUFGETRETEN"
            MsgBox(Trt("Es ist ein Fehler beim Einlesen aller Rechte aufgetreten!"), MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
                Trt("UserGetRechteKuerzelStr"))
        Finally
            If Not objRecht Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRecht)
                objRecht = Nothing
            End If
        End Try
        UserGetRechteKuerzelStrNET = strReturn
    End Function

    ''' <summary>
    ''' Fills the three ByRef flags with the live read, write and owner rights of a user or group
    ''' (parUserIdIstGrpId) on the item parTyp/parKuerzel. Without a licence, with an id of 0 or
    ''' less, or with an empty Kuerzel, all three flags are set to True. On an exception a message
    ''' is shown and the flags keep whatever values the caller passed in.
    ''' </summary>
    Public Sub GetBerechtigungen(ByVal parUserId As Integer,
                                 ByVal parTyp As String, ByVal parKuerzel As String,
                                 ByRef parLesen As Boolean, ByRef parSchreiben As Boolean, ByRef parBesitzer As Boolean,
                                 ByVal parUserIdIstGrpId As Boolean)
        Dim objBerecht As Object    'bp_BeRecht.clsBerechtigung

        Try
            'CHECK PART
            If bHatUserVerwLizenz() And parUserId > 0 And parKuerzel <> "" Then
                ' The COM permission object is configured through properties first and queried
                ' last; HatBerechtigung receives the caller's variables as its ByRef arguments.
                objBerecht = CreateObject("bp_BeRecht.clsBerechtigung")
                objBerecht.UserId = parUserId
                objBerecht.bUserIdIstGrpId = parUserIdIstGrpId
                objBerecht.Typ = parTyp
                objBerecht.Kuerzel = parKuerzel
                objBerecht.HatBerechtigung(parLesen, parSchreiben, parBesitzer) '2019420
            Else
                parLesen = True
                parSchreiben = True
                parBesitzer = True
            End If

        Catch exc As Exception
            MsgBox(Trt("Es ist ein Fehler bei der Berechtigungsüberprüfung aufgetreten. (modUserVerwLoginNet -> GetBerechtigungen)") & " (" & parTyp & " " & parKuerzel & ")", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
                Trt("Rechteüberprüfung"))
        Finally
            If Not objBerecht Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objBerecht)
                objBerecht = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Convenience wrapper that returns only the live read flag of a user, never a group.
    ''' </summary>
    Public Function UserHatLeseBerechtigung(ByVal parUserId As Integer, ByVal parTyp As String, ByVal parKuerzel As String) As Boolean
        Dim bLesen As Boolean
        Dim bSchreiben As Boolean
        Dim bBesitzer As Boolean
        GetBerechtigungen(parUserId, parTyp, parKuerzel, bLesen, bSchreiben, bBesitzer, False)
        UserHatLeseBerechtigung = bLesen
    End Function

    ''' <summary>
    ''' Convenience wrapper that returns only the live write flag of a user.
    ''' </summary>
    Public Function UserHatSchreibBerechtigung(ByVal parUserId As Integer, ByVal parTyp As String, ByVal parKuerzel As String) As Boolean
        Dim bLesen As Boolean
        Dim bSchreiben As Boolean
        Dim bBesitzer As Boolean
        GetBerechtigungen(parUserId, parTyp, parKuerzel, bLesen, bSchreiben, bBesitzer, False)
        UserHatSchreibBerechtigung = bSchreiben
    End Function

    ''' <summary>
    ''' Convenience wrapper that returns only the live owner flag of a user.
    ''' </summary>
    Public Function UserIstBesitzer(ByVal parUserId As Integer, ByVal parTyp As String, ByVal parKuerzel As String) As Boolean
        Dim bLesen As Boolean
        Dim bSchreiben As Boolean
        Dim bBesitzer As Boolean
        GetBerechtigungen(parUserId, parTyp, parKuerzel, bLesen, bSchreiben, bBesitzer, False)
        UserIstBesitzer = bBesitzer
    End Function

    ''' <summary>
    ''' Writes read, write and owner flags for a user or group on one item through the COM
    ''' permission object. With no licence, an id of 0 or less, or an empty Kuerzel, nothing is
    ''' written. Errors only show a message.
    ''' </summary>
    Public Sub SetBerechtigungen(ByVal parUserId As Integer,
                                 ByVal parTyp As String, ByVal parKuerzel As String,
                                 ByVal parLesen As Boolean, ByVal parSchreiben As Boolean, ByVal parBesitzer As Boolean,
                                 ByVal parUserIdIstGrpId As Boolean)
        Dim objBerecht As Object    'bp_BeRecht.clsBerechtigung

        Try
            'CHECK PART
            If bHatUserVerwLizenz() And parUserId > 0 And parKuerzel <> "" Then
                ' Same setup as in GetBerechtigungen, but GibBerechtigung is called to store the
                ' flags instead of reading them.
                objBerecht = CreateObject("bp_BeRecht.clsBerechtigung")
                objBerecht.UserId = parUserId
                objBerecht.bUserIdIstGrpId = parUserIdIstGrpId
                objBerecht.Typ = parTyp
                objBerecht.Kuerzel = parKuerzel
                objBerecht.GibBerechtigung(parLesen, parSchreiben, parBesitzer) '2019420
            End If

        Catch exc As Exception
            MsgBox(Trt("Es ist ein Fehler bei der Berechtigungsvergabe aufgetreten. (modUserVerwLoginNet -> SetBerechtigungen)") & " (" & parTyp & " " & parKuerzel & ")", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
                Trt("Rechteüberprüfung"))
        Finally
            If Not objBerecht Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objBerecht)
                objBerecht = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Opens the COM dialog for assigning rights on an item, but only if the logged-in user is the
    ''' item's owner according to a live query. Otherwise, or without a licence, an information
    ''' message is shown instead.
    ''' </summary>
    Public Sub ShowBerechtigungsVergabe(ByVal parTyp As String, ByVal parKuerzel As String)
        Dim objBerecht As Object    'bp_BeRecht.clsBerechtigung
        Dim bLesen As Boolean
        Dim bSchreiben As Boolean
        Dim bBesitzer As Boolean

        Try
            If bHatUserVerwLizenz() Then
                ' The group flag is not set here, so lLoggedInUserId is used as a user id.
                objBerecht = CreateObject("bp_BeRecht.clsBerechtigung")
                objBerecht.UserId = lLoggedInUserId
                objBerecht.Typ = parTyp
                objBerecht.Kuerzel = parKuerzel

                objBerecht.HatBerechtigung(bLesen, bSchreiben, bBesitzer) '2019420
                If bBesitzer Then
                    Call objBerecht.ShowBerechtVergabe(True)
                Else
                    MsgBox(Trt("Sie sind nicht der Besitzer dieses Objekts: ") & parKuerzel,
                    MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Berechtigungsvergabe"))
                End If
            Else
                MsgBox(Trt("Sie haben keine Lizenz für die Benutzerverwaltung"),
                        MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Berechtigungsvergabe"))
            End If

        Catch exc As Exception
            MsgBox(Trt("Es ist ein Fehler bei der Berechtigungsvergabe aufgetreten. (modUserVerwLoginNet -> ShowBerechtigsVergabe)") & " (" & parTyp & " " & parKuerzel & ")", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
                Trt("Rechteüberprüfung"))
        Finally
            If Not objBerecht Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objBerecht)
                objBerecht = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Renames an item's Kuerzel in all rights rows of USER.BP3DB. Renaming an OB item also renames
    ''' the AU and ZA rows beneath it, and renaming an AU item also renames its ZA rows, because a
    ''' child's Kuerzel starts with its parent's Kuerzel followed by "__". Without a licence nothing
    ''' changes, and errors only show a message.
    ''' </summary>
    Public Sub DoChangeBerechtigungInUserDb(ByVal parTyp As String,
                                            ByVal parKuerzelAlt As String, ByVal parKuerzelNeu As String)
        Dim sDb As String
        Dim sSql As String
        Dim lIdx As Integer
        Dim lId As Integer
        Dim sTemp As String
        Dim sTemp2 As String
        Dim aryTemp As List(Of Hashtable)

        ' The database path is built before the Try block, so an error from LizPfad4USER is not
        ' caught here.
        sDb = LizPfad4USER(False) & "USER.BP3DB"

        Try
            If bHatUserVerwLizenz() Then
                ' First renames the rows of the item itself; the loops below then fix the child
                ' rows whose Kuerzel embeds the old name.
                sSql = "UPDATE LNK_BenutzerGrp_RechtDatei "
                sSql = sSql & "SET Kuerzel = '" & SqlText(parKuerzelNeu) & "' "
                sSql = sSql & "WHERE Typ = '" & SqlText(parTyp) & "' "
                sSql = sSql & "AND Kuerzel = '" & SqlText(parKuerzelAlt) & "' "
                Call BPDBEngine.SetUpNonSELECT(sDb, sSql)

                '---------------------------
                If parTyp = "OB" Then
                    ' Selects the AU and ZA rows whose Kuerzel starts with the old OB Kuerzel
                    ' followed by "__"; the loop below updates each of them by its Id.
                    sSql = "SELECT * FROM LNK_BenutzerGrp_RechtDatei "
                    sSql = sSql & "WHERE (Typ = 'AU' OR Typ = 'ZA') "
                    sSql = sSql & "AND Kuerzel LIKE '" & SqlText(parKuerzelAlt) & "__*' "
                    aryTemp = BPDBEngine.SetUpSELECT(sDb, sSql)

                    For Each objItem As Hashtable In aryTemp
                        lId = objItem("ID")
                        sTemp = objItem("KUERZEL")
                        lIdx = sTemp.IndexOf("__")
                        ' Keeps everything from the first "__" and puts the new OB Kuerzel in
                        ' front of it. Example: renaming "P1" to "P2" turns "P1__A1" into "P2__A1"
                        ' and "P1__A1__Z1" into "P2__A1__Z1".
                        sTemp2 = sTemp.Substring(lIdx)
                        sTemp2 = parKuerzelNeu & sTemp2
                        sSql = "UPDATE LNK_BenutzerGrp_RechtDatei SET Kuerzel = '" & SqlText(sTemp2) & "' "
                        sSql = sSql & "WHERE Id = " & lId & " "
                        Call BPDBEngine.SetUpNonSELECT(sDb, sSql)
                    Next
                End If
                '---------------------------
                If parTyp = "AU" Then
                    ' ZA rows beneath the renamed AU item start with the AU Kuerzel, which itself
                    ' already contains one "__".
                    sSql = "SELECT * FROM LNK_BenutzerGrp_RechtDatei "
                    sSql = sSql & "WHERE (Typ = 'ZA') "
                    sSql = sSql & "AND Kuerzel LIKE '" & SqlText(parKuerzelAlt) & "__*' "
                    aryTemp = BPDBEngine.SetUpSELECT(sDb, sSql)

                    For Each objItem As Hashtable In aryTemp
                        lId = objItem("ID")
                        sTemp = objItem("KUERZEL")
                        lIdx = sTemp.IndexOf("__")
                        sTemp2 = sTemp.Substring(lIdx + 2)
                        'ACHTUNG OB-Pfad ist Userunabhängig
                        lIdx = sTemp2.IndexOf("__")
                        ' Skips past the first "__" (inside the AU Kuerzel) and keeps everything
                        ' from the second one. Example: renaming AU "P1__A1" to "P1__A2" turns ZA
                        ' "P1__A1__Z1" into "P1__A2" & "__Z1".
                        sTemp2 = sTemp2.Substring(lIdx)
                        sTemp2 = parKuerzelNeu & sTemp2
                        sSql = "UPDATE LNK_BenutzerGrp_RechtDatei SET Kuerzel = '" & SqlText(sTemp2) & "' "
                        sSql = sSql & "WHERE Id = " & lId & " "
                        Call BPDBEngine.SetUpNonSELECT(sDb, sSql)
                    Next
                End If
                '---------------------------

            End If

        Catch exc As Exception
            MsgBox(Trt("Es ist ein Fehler beim Umbenennen der Berechtigungen aufgetreten.") & " (" & parTyp & ", " & parKuerzelAlt & ", " & parKuerzelNeu & ")",
                    MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Trt("Nummer ändern (Berechtigungsvergabe)"))
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Deletes all rights rows of an item, with the same cascade as the rename: OB also removes its
    ''' AU and ZA rows, and AU also removes its ZA rows, matched by the prefix Kuerzel &amp; "__".
    ''' Without a licence nothing happens.
    ''' </summary>
    Public Sub DeleteAllBerechtigungenOf(ByVal parTyp As String, ByVal parKuerzel As String)
        Dim sDb As String
        Dim sSql As String

        sDb = LizPfad4USER(False) & "USER.BP3DB"

        Try
            If bHatUserVerwLizenz() Then
                sSql = "DELETE FROM LNK_BenutzerGrp_RechtDatei "
                sSql = sSql & "WHERE Typ = '" & SqlText(parTyp) & "' "
                sSql = sSql & "AND Kuerzel = '" & SqlText(parKuerzel) & "' "
                Call BPDBEngine.SetUpNonSELECT(sDb, sSql)

                '---------------------------
                If parTyp = "OB" Then
                    ' Child rows are found by Kuerzel prefix, so they go together with their
                    ' parent in one statement per level.
                    sSql = "DELETE FROM LNK_BenutzerGrp_RechtDatei "
                    sSql = sSql & "WHERE (Typ = 'AU' OR Typ = 'ZA') "
                    sSql = sSql & "AND Kuerzel LIKE '" & SqlText(parKuerzel) & "__*' "
                    Call BPDBEngine.SetUpNonSELECT(sDb, sSql)
                End If
                '---------------------------
                If parTyp = "AU" Then
                    sSql = "DELETE FROM LNK_BenutzerGrp_RechtDatei "
                    sSql = sSql & "WHERE (Typ = 'ZA') "
                    sSql = sSql & "AND Kuerzel LIKE '" & SqlText(parKuerzel) & "__*' "
                    Call BPDBEngine.SetUpNonSELECT(sDb, sSql)
                End If

            End If

        Catch exc As Exception
            MsgBox(Trt("Es ist ein Fehler beim Entfernen der Berechtigungen aufgetreten.") & " (" & parTyp & ", " & parKuerzel & ")",
                    MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Trt("Löschen (Berechtigungsvergabe)"))
        Finally
        End Try
    End Sub



    ''' <summary>
    ''' Assigns the same flags on one item to every user group in USER.BP3DB except the three groups
    ''' named SUPERUSERS, SUPERREADERS and SUPERUSER. Each group goes through SetBerechtigungen, so
    ''' the licence and id checks there apply to each row.
    ''' </summary>
    Public Sub SetBerechtigungenOfAllUserGrp(ByVal parTyp As String, ByVal parKuerzel As String,
                                             ByVal parLesen As Boolean, ByVal parSchreiben As Boolean, ByVal parBesitzer As Boolean)
        Dim sDb As String
        Dim sSql As String
        Dim aryTemp As List(Of Hashtable)
        Dim lIdx As Integer
        Dim bParUserIdIstGrpId As Boolean = True

        sDb = LizPfad4USER(False) & "USER.BP3DB"

        Try
            If bHatUserVerwLizenz() Then
                ' Only the group Ids are needed, because SetBerechtigungen is called with the
                ' group flag set.
                sSql = "SELECT Id FROM BenutzerGrp "
                sSql = sSql & "WHERE NOT (Name IN ('SUPERUSERS', 'SUPERREADERS', 'SUPERUSER')) "
                aryTemp = BPDBEngine.SetUpSELECT(sDb, sSql)

                For Each objItem As Hashtable In aryTemp
                    lIdx = objItem("ID")
                    bParUserIdIstGrpId = True
                    Call SetBerechtigungen(lIdx, parTyp, parKuerzel, parLesen, parSchreiben, parBesitzer, bParUserIdIstGrpId)
                Next
            End If

        Catch exc As Exception
            MsgBox(Trt("Es ist ein Fehler beim Eintragen der Berechtigungen aufgetreten.") & " (" & parTyp & ", " & parKuerzel & ")",
                    MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Trt("Löschen (Berechtigungsvergabe)"))
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Reloads the rights cache (the module's dicUserBerechtigungen, or the Hashtable passed in)
    ''' for the logged-in user from USER.BP3DB. parAnwendung selects which type codes are loaded.
    ''' Without a licence the cache is left untouched and the function still returns True; it
    ''' returns False only on an exception.
    ''' </summary>
    Public Function Fill_dicUserBerechtigungen(ByVal parAnwendung As String, Optional dicUserBerecht As Hashtable = Nothing) As Boolean
        Dim sSql As String = ""
        Dim sKey As String
        Dim sValue As String
        Dim sDb As String
        Dim bReturn As Boolean
        Dim aryTemp As List(Of Hashtable)

        sDb = LizPfad4USER(False) & "USER.BP3DB"
        bReturn = False

        Try
            If bHatUserVerwLizenz() Then
                ' The cache is cleared before the query, so after an error it may be empty or only
                ' partly filled.
                If dicUserBerecht Is Nothing Then dicUserBerecht = dicUserBerechtigungen
                dicUserBerecht.Clear()
                ' If no login has happened yet, the login is started here so that lLoggedInUserId
                ' is set for the query below.
                If lLoggedInUserId = 0 Then Call LoginOkNET("")

                ' Every branch joins the user to their groups and each group's rights rows and
                ' differs only in the type codes it keeps: AVA loads PR and LV, OB loads PR, AU
                ' and ZA, and ALLE loads every type. An unknown parAnwendung leaves sSql empty,
                ' and then nothing is loaded.
                If parAnwendung = "AVA" Then
                    sSql = "SELECT LNK_BenutzerGrp_RechtDatei.Typ, LNK_BenutzerGrp_RechtDatei.Kuerzel, LNK_BenutzerGrp_RechtDatei.Lesen, LNK_BenutzerGrp_RechtDatei.Schreiben, LNK_BenutzerGrp_RechtDatei.Besitzer "
                    sSql = sSql & "FROM ([User] INNER JOIN (BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId) ON [User].Id = LNK_User_BenutzerGrp.UserId) INNER JOIN LNK_BenutzerGrp_RechtDatei ON BenutzerGrp.Id = LNK_BenutzerGrp_RechtDatei.BenutzerGrpId "
                    sSql = sSql & "WHERE [User].Id=" & lLoggedInUserId & " "
                    sSql = sSql & "AND (LNK_BenutzerGrp_RechtDatei.Typ='PR' OR LNK_BenutzerGrp_RechtDatei.Typ='LV') "

                ElseIf parAnwendung = "LB" Then
                    sSql = "SELECT LNK_BenutzerGrp_RechtDatei.Typ, LNK_BenutzerGrp_RechtDatei.Kuerzel, LNK_BenutzerGrp_RechtDatei.Lesen, LNK_BenutzerGrp_RechtDatei.Schreiben, LNK_BenutzerGrp_RechtDatei.Besitzer "
                    sSql = sSql & "FROM ([User] INNER JOIN (BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId) ON [User].Id = LNK_User_BenutzerGrp.UserId) INNER JOIN LNK_BenutzerGrp_RechtDatei ON BenutzerGrp.Id = LNK_BenutzerGrp_RechtDatei.BenutzerGrpId "
                    sSql = sSql & "WHERE [User].Id=" & lLoggedInUserId & " "
                    sSql = sSql & "AND (LNK_BenutzerGrp_RechtDatei.Typ='LB') "


                ElseIf parAnwendung = "OB" Then
                    sSql = "SELECT LNK_BenutzerGrp_RechtDatei.Typ, LNK_BenutzerGrp_RechtDatei.Kuerzel, LNK_BenutzerGrp_RechtDatei.Lesen, LNK_BenutzerGrp_RechtDatei.Schreiben, LNK_BenutzerGrp_RechtDatei.Besitzer "
                    sSql = sSql & "FROM ([User] INNER JOIN (BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId) ON [User].Id = LNK_User_BenutzerGrp.UserId) INNER JOIN LNK_BenutzerGrp_RechtDatei ON BenutzerGrp.Id = LNK_BenutzerGrp_RechtDatei.BenutzerGrpId "
                    sSql = sSql & "WHERE [User].Id=" & lLoggedInUserId & " "
                    sSql = sSql & "AND (LNK_BenutzerGrp_RechtDatei.Typ='PR' "
                    sSql = sSql & "OR LNK_BenutzerGrp_RechtDatei.Typ='AU' "
                    sSql = sSql & "OR LNK_BenutzerGrp_RechtDatei.Typ='ZA') "

                ElseIf parAnwendung = "BR" Then
                    sSql = "SELECT LNK_BenutzerGrp_RechtDatei.Typ, LNK_BenutzerGrp_RechtDatei.Kuerzel, LNK_BenutzerGrp_RechtDatei.Lesen, LNK_BenutzerGrp_RechtDatei.Schreiben, LNK_BenutzerGrp_RechtDatei.Besitzer "
                    sSql = sSql & "FROM ([User] INNER JOIN (BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId) ON [User].Id = LNK_User_BenutzerGrp.UserId) INNER JOIN LNK_BenutzerGrp_RechtDatei ON BenutzerGrp.Id = LNK_BenutzerGrp_RechtDatei.BenutzerGrpId "
                    sSql = sSql & "WHERE [User].Id=" & lLoggedInUserId & " "
                    sSql = sSql & "AND (LNK_BenutzerGrp_RechtDatei.Typ='PR' "
                    sSql = sSql & "OR LNK_BenutzerGrp_RechtDatei.Typ='BR') "

                ElseIf parAnwendung = "KOS" Then
                    sSql = "SELECT LNK_BenutzerGrp_RechtDatei.Typ, LNK_BenutzerGrp_RechtDatei.Kuerzel, LNK_BenutzerGrp_RechtDatei.Lesen, LNK_BenutzerGrp_RechtDatei.Schreiben, LNK_BenutzerGrp_RechtDatei.Besitzer "
                    sSql = sSql & "FROM ([User] INNER JOIN (BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId) ON [User].Id = LNK_User_BenutzerGrp.UserId) INNER JOIN LNK_BenutzerGrp_RechtDatei ON BenutzerGrp.Id = LNK_BenutzerGrp_RechtDatei.BenutzerGrpId "
                    sSql = sSql & "WHERE [User].Id=" & lLoggedInUserId & " "
                    sSql = sSql & "AND (LNK_BenutzerGrp_RechtDatei.Typ='PR' "
                    sSql = sSql & "OR LNK_BenutzerGrp_RechtDatei.Typ='KO') "

                ElseIf parAnwendung = "PROJEKTE_ONLY" Then
                    sSql = "SELECT LNK_BenutzerGrp_RechtDatei.Typ, LNK_BenutzerGrp_RechtDatei.Kuerzel, LNK_BenutzerGrp_RechtDatei.Lesen, LNK_BenutzerGrp_RechtDatei.Schreiben, LNK_BenutzerGrp_RechtDatei.Besitzer "
                    sSql = sSql & "FROM ([User] INNER JOIN (BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId) ON [User].Id = LNK_User_BenutzerGrp.UserId) INNER JOIN LNK_BenutzerGrp_RechtDatei ON BenutzerGrp.Id = LNK_BenutzerGrp_RechtDatei.BenutzerGrpId "
                    sSql = sSql & "WHERE [User].Id=" & lLoggedInUserId & " "
                    sSql = sSql & "AND (LNK_BenutzerGrp_RechtDatei.Typ='PR') "

                ElseIf parAnwendung = "STRUKTUR_ONLY" Then
                    sSql = "SELECT LNK_BenutzerGrp_RechtDatei.Typ, LNK_BenutzerGrp_RechtDatei.Kuerzel, LNK_BenutzerGrp_RechtDatei.Lesen, LNK_BenutzerGrp_RechtDatei.Schreiben, LNK_BenutzerGrp_RechtDatei.Besitzer "
                    sSql = sSql & "FROM ([User] INNER JOIN (BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId) ON [User].Id = LNK_User_BenutzerGrp.UserId) INNER JOIN LNK_BenutzerGrp_RechtDatei ON BenutzerGrp.Id = LNK_BenutzerGrp_RechtDatei.BenutzerGrpId "
                    sSql = sSql & "WHERE [User].Id=" & lLoggedInUserId & " "
                    sSql = sSql & "AND (LNK_BenutzerGrp_RechtDatei.Typ='ST') "

                ElseIf parAnwendung = "ALLE" Then
                    sSql = "SELECT LNK_BenutzerGrp_RechtDatei.Typ, LNK_BenutzerGrp_RechtDatei.Kuerzel, LNK_BenutzerGrp_RechtDatei.Lesen, LNK_BenutzerGrp_RechtDatei.Schreiben, LNK_BenutzerGrp_RechtDatei.Besitzer "
                    sSql = sSql & "FROM ([User] INNER JOIN (BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId) ON [User].Id = LNK_User_BenutzerGrp.UserId) INNER JOIN LNK_BenutzerGrp_RechtDatei ON BenutzerGrp.Id = LNK_BenutzerGrp_RechtDatei.BenutzerGrpId "
                    sSql = sSql & "WHERE [User].Id=" & lLoggedInUserId & " "

                ElseIf parAnwendung = "KPL" Then
                    sSql = "SELECT LNK_BenutzerGrp_RechtDatei.Typ, LNK_BenutzerGrp_RechtDatei.Kuerzel, LNK_BenutzerGrp_RechtDatei.Lesen, LNK_BenutzerGrp_RechtDatei.Schreiben, LNK_BenutzerGrp_RechtDatei.Besitzer "
                    sSql = sSql & "FROM ([User] INNER JOIN (BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId) ON [User].Id = LNK_User_BenutzerGrp.UserId) INNER JOIN LNK_BenutzerGrp_RechtDatei ON BenutzerGrp.Id = LNK_BenutzerGrp_RechtDatei.BenutzerGrpId "
                    sSql = sSql & "WHERE [User].Id=" & lLoggedInUserId & " "
                    sSql = sSql & "AND (LNK_BenutzerGrp_RechtDatei.Typ='PR' "
                    sSql = sSql & "OR LNK_BenutzerGrp_RechtDatei.Typ='KS') "
                End If

                ' An empty sSql means parAnwendung matched no branch; the cleared cache stays
                ' empty and the function still returns True.
                If sSql <> "" Then
                    aryTemp = BPDBEngine.SetUpSELECT(sDb, sSql)
                    For Each objItem As Hashtable In aryTemp
                        ' Only the Kuerzel is upper-cased here. The lookup routines upper-case the
                        ' whole key, so they find these entries only if the type code in the
                        ' database is already upper case.
                        sKey = CStr(objItem("TYP")) & CStr(objItem("KUERZEL")).ToUpper
                        With dicUserBerecht
                            If Not .Contains(sKey) Then
                                ' First row for an item: each flag is encoded as "-1" or "+0", so
                                ' Lesen True, Schreiben False, Besitzer False gives "-1+0+0".
                                .Add(sKey,
                                CStr(IIf(objItem("LESEN"), "-1", "+0")) &
                                CStr(IIf(objItem("SCHREIBEN"), "-1", "+0")) &
                                CStr(IIf(objItem("BESITZER"), "-1", "+0")))
                            Else
                                ' A user in several groups can get several rows for the same item.
                                ' The flags are combined with OR: a set flag in the new row wins,
                                ' otherwise the stored flag is kept. Example: stored "-1+0+0"
                                ' combined with a row that has only Schreiben set gives "-1-1+0".
                                Dim sAltLesen As String = Mid(CStr(.Item(sKey)), 1, 2)
                                Dim sAltSchreiben As String = Mid(CStr(.Item(sKey)), 3, 2)
                                Dim sAltBesitzer As String = Mid(CStr(.Item(sKey)), 5, 2)
                                sValue = CStr(IIf(objItem("LESEN"), "-1", sAltLesen) +
                                    IIf(objItem("SCHREIBEN"), "-1", sAltSchreiben) +
                                    IIf(objItem("BESITZER"), "-1", sAltBesitzer))
                                .Item(sKey) = sValue
                            End If
                        End With
                    Next
                End If
            End If

            ' Also reached when there is no licence, so True means "no error", not "cache filled".
            bReturn = True

        Catch exc As Exception
            bReturn = False
            MsgBox(Trt("Es ist ein Fehler beim Fill_dicUserBerechtigungen aufgetreten.") & " (" & parAnwendung & ")", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
                Trt("modUserVerwLoginNET (Fill_dicUserBerechtigungen)"))
        End Try

        Fill_dicUserBerechtigungen = bReturn
    End Function


    ''' <summary>
    ''' Renames a cache entry from type &amp; old Kuerzel to type &amp; new Kuerzel; if the new key
    ''' already exists, the old entry stays unchanged. Like the database rename, renaming an OB item
    ''' also renames its AU entries, and through the recursive AU calls their ZA entries as well.
    ''' Returns False only on an exception.
    ''' </summary>
    Public Function DoChangeBerechtigungInDic(ByVal sTyp As String,
                                            ByVal sKuerzelAlt As String, ByVal sKuerzelNeu As String,
                                            Optional dicUserBerecht As Hashtable = Nothing) As Boolean
        Dim sKey As String
        Dim sKuerzel As String
        Dim sNewKuerzel As String
        Dim lIdx As Long
        Dim bReturn As Boolean
        Dim objDic As Hashtable
        Dim sAltKey As String
        Dim sNewKey As String
        Dim sValue As String

        bReturn = False
        Try
            If bHatUserVerwLizenz() Then
                If dicUserBerecht Is Nothing Then dicUserBerecht = dicUserBerechtigungen
                objDic = dicUserBerecht

                'Berechtigung ändern
                sAltKey = (sTyp & sKuerzelAlt).ToUpper
                ' Both keys are upper-cased whole, matching the form used by the lookup routines.
                If objDic.Contains(sAltKey) Then
                    sNewKey = (sTyp & sKuerzelNeu).ToUpper
                    If Not objDic.Contains(sNewKey) Then
                        sValue = objDic(sAltKey)
                        objDic.Remove(sAltKey)
                        objDic.Add(sNewKey, sValue)
                    End If
                End If

                objDic = Nothing

                'Unterpfade ändern
                If sTyp = "OB" Then
                    ' The keys are copied into an ArrayList because the recursive calls add and
                    ' remove entries, and changing a Hashtable while its own Keys collection is
                    ' being enumerated throws. The recursive calls pass Nothing, so child entries
                    ' are renamed in dicUserBerechtigungen.
                    For Each sKey In New ArrayList(dicUserBerecht.Keys)
                        sKey = sKey.ToUpper
                        'Eigene oben löschen,
                        'user berechtigungen ändern
                        If InStr(sKey, UCase("AU" & sKuerzelAlt)) = 1 Then
                            ' InStr is 1-based and the key still begins with "AU", so Mid from the
                            ' first "__" keeps the child part. Example: OB "P1" to "P2" with key
                            ' "AUP1__A1" gives "__A1"; the AU entry then becomes "P2__A1", and
                            ' that call also renames ZA entries such as "ZAP1__A1__Z1".
                            lIdx = InStr(sKey, "__")
                            sKuerzel = Mid(sKey, lIdx)
                            sNewKuerzel = sKuerzelNeu & sKuerzel
                            Call DoChangeBerechtigungInDic("AU", Mid(sKey, 3), sNewKuerzel, Nothing)
                        End If
                    Next
                End If

                If sTyp = "AU" Then
                    For Each sKey In New ArrayList(dicUserBerecht.Keys)
                        sKey = sKey.ToUpper
                        'Eigene oben löschen,
                        'user berechtigungen ändern
                        If InStr(sKey, UCase("ZA" & sKuerzelAlt)) = 1 Then
                            ' The second "__" is searched from position 3 of the remainder to skip
                            ' the first one. Example: key "ZAP1__A1__Z1" gives "__A1__Z1" and then
                            ' "__Z1", so with new AU Kuerzel "P1__A2" the entry becomes
                            ' "P1__A2__Z1".
                            lIdx = InStr(sKey, "__")
                            sKuerzel = Mid(sKey, lIdx)
                            lIdx = InStr(3, sKuerzel, "__")
                            sKuerzel = Mid(sKuerzel, lIdx)
                            sNewKuerzel = sKuerzelNeu & sKuerzel
                            Call DoChangeBerechtigungInDic("ZA", Mid(sKey, 3), sNewKuerzel, Nothing)
                        End If
                    Next
                End If
            End If

            bReturn = True

        Catch exc As Exception
            bReturn = False
            MsgBox(Trt("Es ist ein Fehler beim DoChangeBerechtigungInDic aufgetreten.") & " (" & sTyp & "   " & sKuerzelAlt & "   " & sKuerzelNeu & ")", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
                Trt("modUserVerwLoginNET (DoChangeBerechtigungInDic)"))
        End Try

        DoChangeBerechtigungInDic = bReturn
    End Function


    ''' <summary>
    ''' Updates one cache entry for the logged-in user from a live rights query. The entry is added
    ''' or overwritten when any flag is set and removed when none is set. The boolean arguments are
    ''' only the start values of the ByRef flags that GetBerechtigungen fills.
    ''' </summary>
    Public Function SetBerechtigungenInDic(ByVal sTyp As String, ByVal sKuerzel As String,
                                         ByVal bLesen As Boolean, ByVal bSchreiben As Boolean, ByVal bBesitzer As Boolean,
                                         Optional dicUserBerecht As Hashtable = Nothing) As Boolean
        Dim objDic As Hashtable
        Dim sKey As String
        Dim sValue As String
        Dim bReturn As Boolean
        Dim bNewLesen As Boolean
        Dim bNewSchreiben As Boolean
        Dim bNewBesitzer As Boolean

        bReturn = False
        bNewLesen = bLesen
        bNewSchreiben = bSchreiben
        bNewBesitzer = bBesitzer
        Try
            ' The flags come from the live query for lLoggedInUserId; without a licence
            ' GetBerechtigungen sets all three to True, so the entry is then written as "-1-1-1".
            Call GetBerechtigungen(lLoggedInUserId, sTyp, sKuerzel, bNewLesen, bNewSchreiben, bNewBesitzer, False)
            sValue =
            CStr(IIf(bNewLesen, "-1", "+0")) &
            CStr(IIf(bNewSchreiben, "-1", "+0")) &
            CStr(IIf(bNewBesitzer, "-1", "+0"))

            If dicUserBerecht Is Nothing Then dicUserBerecht = dicUserBerechtigungen
            objDic = dicUserBerecht

            ' An item with no rights is kept out of the cache, so a missing key means no rights
            ' for GetBerechtigungenFromDic.
            sKey = (sTyp & sKuerzel).ToUpper
            If Not objDic.Contains(sKey) Then
                If bNewLesen Or bNewSchreiben Or bNewBesitzer Then
                    objDic.Add(sKey, sValue)
                End If
            Else
                If bNewLesen Or bNewSchreiben Or bNewBesitzer Then
                    objDic(sKey) = sValue
                Else
                    objDic.Remove(sKey)
                End If
            End If
            objDic = Nothing

            bReturn = True

        Catch exc As Exception
            bReturn = False
            MsgBox(Trt("Es ist ein Fehler beim SetBerechtigungenInDic aufgetreten.") & " (" & sTyp & "   " & sKuerzel & ")", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
                Trt("modUserVerwLoginNET (SetBerechtigungenInDic)"))
        End Try

        SetBerechtigungenInDic = bReturn
    End Function

    ''' <summary>
    ''' Reads read, write and owner flags for an item from the cache into the ByRef flags.
    ''' Superusers and unlicensed installations get all three set; a super reader always gets read
    ''' set. A key not found in the cache means no rights. On an exception a message is shown and
    ''' the flags keep their incoming values.
    ''' </summary>
    Public Sub GetBerechtigungenFromDic(ByVal sTyp As String, ByVal sKuerzel As String,
                                     ByRef bLesen As Boolean, ByRef bSchreiben As Boolean, ByRef bBesitzer As Boolean,
                                     Optional dicUserBerecht As Hashtable = Nothing)
        ' Static, so the automatic fill below runs at most once per process, even if the cache
        ' stays empty afterwards.
        Static bNothingLoaded As Boolean = False
        Dim objDic As Hashtable
        Dim sKey As String
        Dim sValue As String


        Try
            If bHatUserVerwLizenz() Then
                '---------------------------------

                If dicUserBerecht Is Nothing Then dicUserBerecht = dicUserBerechtigungen

                ' Superusers skip the cache completely, so their flags do not depend on whether it
                ' was filled.
                If bIsSuperuser Then
                    bLesen = True
                    bSchreiben = True
                    bBesitzer = True
                Else
                    objDic = dicUserBerecht

                    '23.09.09: Quick Hack: auto füllen
                    If lLoggedInUserId > 0 And dicUserBerecht.Count = 0 Then
                        ' A logged-in user with an empty cache triggers one fill with all types.
                        ' Later calls with an empty cache just return no rights.
                        If bNothingLoaded = False Then
                            bNothingLoaded = True
                            If IsDesignNET() Then
                                MsgBox(Trt("Dictionary für Userberechtigung wurde nicht gefüllt"), MsgBoxStyle.SystemModal, "Design")
                            End If

                            Call Fill_dicUserBerechtigungen("ALLE", dicUserBerecht)
                        End If
                    End If

                    ' The flags are decoded from the six-character value: CBool("-1") is True and
                    ' CBool("+0") is False. Example: "-1+0-1" gives read and owner set, write not
                    ' set.
                    sKey = (sTyp & sKuerzel).ToUpper
                    If objDic.Contains(sKey) Then
                        sValue = objDic(sKey)
                        bLesen = CBool(Mid(sValue, 1, 2))
                        bSchreiben = CBool(Mid(sValue, 3, 2))
                        bBesitzer = CBool(Mid(sValue, 5, 2))
                    Else
                        bLesen = False
                        bSchreiben = False
                        bBesitzer = False
                    End If
                    objDic = Nothing

                    ' Applied after the cache lookup, so a super reader can always read, while
                    ' write and owner still come from the cache.
                    If bIsSuperReader Then
                        bLesen = True
                    End If

                End If
                '---------------------------------
            Else
                bLesen = True
                bSchreiben = True
                bBesitzer = True
            End If

        Catch exc As Exception
            MsgBox(Trt("Es ist ein Fehler beim GetBerechtigungenFromDic aufgetreten.") & " (" & sTyp & "   " & sKuerzel & ")", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
                Trt("modUserVerwLoginNET (GetBerechtigungenFromDic)"))
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Returns the cached read flag. The optional ByRef bSchreiben also hands the write flag back
    ''' to callers that need both from one lookup.
    ''' </summary>
    Public Function UserHatLeseBerechtigungFromDic(ByVal sTyp As String, ByVal sKuerzel As String,
                                                   Optional ByVal dicUserBerecht As Hashtable = Nothing,
                                                   Optional ByRef bSchreiben As Boolean = False) As Boolean
        Dim bLesen As Boolean
        Dim bBesitzer As Boolean

        If dicUserBerecht Is Nothing Then dicUserBerecht = dicUserBerechtigungen

        bSchreiben = False
        GetBerechtigungenFromDic(sTyp, sKuerzel, bLesen, bSchreiben, bBesitzer, dicUserBerecht)
        UserHatLeseBerechtigungFromDic = bLesen
    End Function


    ''' <summary>
    ''' Returns only the cached write flag, with the same superuser, super-reader and licence rules
    ''' as GetBerechtigungenFromDic.
    ''' </summary>
    Public Function UserHatSchreibBerechtigungFromDic(ByVal sTyp As String, ByVal sKuerzel As String,
                                                      Optional ByVal dicUserBerecht As Hashtable = Nothing) As Boolean
        Dim bLesen As Boolean
        Dim bSchreiben As Boolean
        Dim bBesitzer As Boolean
        If dicUserBerecht Is Nothing Then dicUserBerecht = dicUserBerechtigungen
        GetBerechtigungenFromDic(sTyp, sKuerzel, bLesen, bSchreiben, bBesitzer, dicUserBerecht)
        UserHatSchreibBerechtigungFromDic = bSchreiben
    End Function


    ''' <summary>
    ''' Returns only the cached owner flag, with the same rules as GetBerechtigungenFromDic.
    ''' </summary>
    Public Function UserIstBesitzerFromDic(ByVal sTyp As String, ByVal sKuerzel As String,
                                           Optional ByVal dicUserBerecht As Hashtable = Nothing) As Boolean
        Dim bLesen As Boolean
        Dim bSchreiben As Boolean
        Dim bBesitzer As Boolean
        If dicUserBerecht Is Nothing Then dicUserBerecht = dicUserBerechtigungen
        GetBerechtigungenFromDic(sTyp, sKuerzel, bLesen, bSchreiben, bBesitzer, dicUserBerecht)
        UserIstBesitzerFromDic = bBesitzer
    End Function


    ''' <summary>
    ''' Builds an SQL filter from a rights cache for one kind of item (LV, PR, LB or BR), for
    ''' example "(ProNr IN ('P1','P2'))". An empty string means no filter, which is returned for
    ''' superusers, for super readers unless only writable items are wanted, without a licence, for
    ''' a Nothing dictionary and also when no entry qualifies.
    ''' </summary>
    Public Function GetBerechtigungsWhereClause(ByVal dicUserBerechtPRLVLB As Hashtable, ByVal sPRorLVorLBorBR As String,
                                                ByVal bSchreibberechtigungOnly As Boolean) As String
        Dim sKuerzel As String
        Dim lBlock As Object
        Dim sLong As String
        Dim sDbName As String
        Dim bLesen As Boolean
        Dim bSchreiben As Boolean
        Dim bBesitzer As Boolean
        Dim bIsFirst As Boolean
        Dim sProNr As String
        Dim sLVNr As String

        Dim sSql As String
        Dim sDb As String
        Dim aryResult As List(Of Hashtable)

        Dim lvID As Long

        Dim sReturn As String

        sReturn = ""
        Try
            ' A Nothing dictionary is treated like the unlicensed case and gives an empty filter.
            If bHatUserVerwLizenz() And Not dicUserBerechtPRLVLB Is Nothing Then
                'Wenn: super user --> Alles
                '      super reader -------> alles lesbare

                If bIsSuperuser = True Then
                    sReturn = ""
                    GetBerechtigungsWhereClause = sReturn
                    Exit Function
                End If

                ' Super readers may read everything, so they are unfiltered only when read access
                ' is enough; a write-only request still filters them by the cache.
                If bIsSuperReader And Not bSchreibberechtigungOnly Then
                    sReturn = ""
                    GetBerechtigungsWhereClause = sReturn
                    Exit Function
                End If

                ' bIsFirst makes sure the "column IN (" opening is written once, just before the
                ' first qualifying value.
                bIsFirst = True

                Select Case sPRorLVorLBorBR
                    Case "LV"
                        With dicUserBerechtPRLVLB
                            For Each lBlock In .Keys
                                ' Only keys of the requested type are used; the type is the first
                                ' two characters of each key.
                                If ModBpIniNET.Left(lBlock, 2) = "LV" Then
                                    ' An entry qualifies if its flags contain a "-1". For
                                    ' write-only requests only the last four characters (write and
                                    ' owner) are checked. Example: "-1+0+0" qualifies for reading,
                                    ' but its last four characters "+0+0" do not qualify for
                                    ' writing.
                                    If InStr(IIf(bSchreibberechtigungOnly, ModBpIniNET.Right(dicUserBerechtPRLVLB(lBlock).ToString, 4), dicUserBerechtPRLVLB(lBlock).ToString), "1") > 0 Then
                                        sLong = Mid(lBlock, 3)
                                        ' LV keys have the form project number & "__" & LV file
                                        ' name, so the project number is the part before the first
                                        ' "__"; the LV is kept only if the same cache also gives
                                        ' some right on that project.
                                        sProNr = ModBpIniNET.Left(sLong, InStr(sLong, "__") - 1)
                                        Call GetBerechtigungenFromDic("PR", sProNr, bLesen, bSchreiben, bBesitzer, dicUserBerechtPRLVLB)
                                        If bLesen Or bSchreiben Or bBesitzer Then
                                            ' Takes the text between "__" and the six-character
                                            ' ".BP3LV" suffix. Example: "P1__LV7.BP3LV" (13
                                            ' characters) with project "P1" starts at position 5
                                            ' with length 13-2-6-2 = 3, giving "LV7".
                                            sLVNr = Mid(sLong, InStr(sLong, "__") + 2, Len(sLong) - Len(sProNr) - Len(".BP3LV") - 2)
                                            sDb = ModBpIniNET.WinPfad("Projekt", False) & "PROJEKT.BP3DB"
                                            ' LV entries are filtered by numeric LVHeader.ID, so
                                            ' each project and LV number pair is looked up in
                                            ' PROJEKT.BP3DB; a pair with no matching row is
                                            ' skipped.
                                            sSql = "SELECT LVHeader.ID AS LVID FROM Projekt INNER JOIN LVHeader ON Projekt.ID = LVHeader.ProjektID WHERE Projekt.ProNr = '" & SqlText(sProNr) & "' AND LVHeader.LVNr = '" & SqlText(sLVNr) & "'"
                                            aryResult = BPDBEngine.SetUpSELECT(sDb, sSql)
                                            If aryResult.Count > 0 Then
                                                lvID = CInt(aryResult(0)("LVID".ToUpper))
                                                If bIsFirst Then
                                                    sReturn = "LVHeader.ID IN ("
                                                    bIsFirst = False
                                                End If
                                                sReturn = sReturn & lvID & ","
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End With

                    Case "PR"
                        With dicUserBerechtPRLVLB
                            For Each lBlock In .Keys
                                If ModBpIniNET.Left(lBlock, 2) = "PR" Then
                                    ' PR entries filter the ProNr column directly by the Kuerzel,
                                    ' which is upper case here because the cache keys are.
                                    If InStr(IIf(bSchreibberechtigungOnly, ModBpIniNET.Right(dicUserBerechtPRLVLB(lBlock).ToString, 4), dicUserBerechtPRLVLB(lBlock).ToString), "1") > 0 Then
                                        If bIsFirst Then
                                            sReturn = "ProNr IN ("
                                            bIsFirst = False
                                        End If
                                        sLong = Mid(lBlock, 3)
                                        sKuerzel = sLong
                                        sReturn = sReturn & "'" & SqlText(sKuerzel) & "',"
                                    End If
                                End If
                            Next
                        End With

                    Case "LB"
                        With dicUserBerechtPRLVLB
                            For Each lBlock In .Keys
                                If ModBpIniNET.Left(lBlock, 2) = "LB" Then
                                    ' LB entries filter the DBName column by the Kuerzel after
                                    ' OhnePfad has processed it.
                                    If InStr(IIf(bSchreibberechtigungOnly, ModBpIniNET.Right(dicUserBerechtPRLVLB(lBlock).ToString, 4), dicUserBerechtPRLVLB(lBlock).ToString), "1") > 0 Then
                                        If bIsFirst Then
                                            sReturn = "DBName IN ("
                                            bIsFirst = False
                                        End If
                                        sLong = Mid(lBlock, 3)
                                        sDbName = OhnePfad(sLong, True)
                                        sReturn = sReturn & "'" & SqlText(sDbName) & "',"
                                    End If
                                End If
                            Next
                        End With

                    Case "BR"
                        With dicUserBerechtPRLVLB
                            For Each lBlock In .Keys
                                If ModBpIniNET.Left(lBlock, 2) = "BR" Then
                                    ' BR entries filter the datnam column by the Kuerzel
                                    ' unchanged.
                                    If InStr(IIf(bSchreibberechtigungOnly, ModBpIniNET.Right(dicUserBerechtPRLVLB(lBlock).ToString, 4), dicUserBerechtPRLVLB(lBlock).ToString), "1") > 0 Then
                                        If bIsFirst Then
                                            sReturn = "datnam IN ("
                                            bIsFirst = False
                                        End If
                                        sLong = Mid(lBlock, 3)
                                        sDbName = sLong
                                        sReturn = sReturn & "'" & SqlText(sDbName) & "',"
                                    End If
                                End If
                            Next
                        End With
                End Select

                ' The trailing comma left by the loops is removed, and the list is closed and
                ' wrapped in parentheses, so "ProNr IN ('P1','P2'," becomes "(ProNr IN
                ' ('P1','P2'))".
                If sReturn <> "" Then
                    sReturn = ModBpIniNET.Left(sReturn, Len(sReturn) - 1) & ")"
                    sReturn = "(" & sReturn & ")"
                End If
            Else
                sReturn = ""
            End If

        Catch exc As Exception
            ' After an exception the partly built text is returned as it is, unless it is longer
            ' than 32256 characters; then the result is an empty string.
            If Len(sReturn) > 32256 Then
                sReturn = ""
            End If
        Finally
        End Try

        GetBerechtigungsWhereClause = sReturn
    End Function

    ''' <summary>
    ''' Returns a comma-separated list of the single-group Ids (Einzelgruppe = -1) of all users
    ''' whose BenutzerArt is 1, for use inside an SQL "IN (...)". Any error jumps to ErrExit and
    ''' returns an empty string, because the result is assigned only at the end.
    ''' </summary>
    Private Function GetKorrespondingGroupIdsOfAllExtUser() As String
        On Error GoTo ErrExit
        Dim sSql As String
        Dim sTemp As String
        Dim sDbUser As String
        Dim aryRes As List(Of Hashtable)
        Dim objRes As Object
        Dim lId As Long

        GetKorrespondingGroupIdsOfAllExtUser = ""

        sTemp = ""
        sDbUser = LizPfad4USER(False) & "USER.BP3DB"

        sSql = "SELECT BenutzerGrp.Id AS BenGrpId "
        sSql = sSql & "FROM [User] INNER JOIN "
        sSql = sSql & "(BenutzerGrp INNER JOIN LNK_User_BenutzerGrp ON BenutzerGrp.Id=LNK_User_BenutzerGrp.BenutzerGrpId) "
        sSql = sSql & "ON [User].Id=LNK_User_BenutzerGrp.UserId "
        ' Einzelgruppe = -1 selects each user's own single group, which is the same test
        ' GetKorrespondingGroupId uses.
        sSql = sSql & "WHERE BenutzerGrp.Einzelgruppe=-1 And [User].BenutzerArt=1 "

        aryRes = BPDBEngine.SetUpSELECT(sDbUser, sSql)

        If aryRes.Count > 0 Then
            For Each objRes In aryRes
                lId = objRes("BenGrpId")
                If lId > 0 Then
                    sTemp = sTemp & CStr(lId) & ", "
                End If
            Next
        End If

        ' The loop leaves a trailing ", ". Trim removes the space and the next step removes the
        ' comma, so "3, 7, " becomes "3, 7".
        If sTemp <> "" Then
            sTemp = Trim(sTemp)
            If Right$(sTemp, 1) = "," Then
                sTemp = Left$(sTemp, Len(sTemp) - 1)
            End If
        End If

        GetKorrespondingGroupIdsOfAllExtUser = sTemp

ErrExit:
    End Function

    ''' <summary>
    ''' Returns the ParentKey of a Projektverwaltung row, or 0 when the row is not found or an error
    ''' occurs, because the result is set to 0 before any database access.
    ''' </summary>
    Private Function GetUeberStrukturIDOfStrukturID(ByVal lStrukID As Long) As Long
        On Error GoTo ErrExit
        Dim sSql As String
        Dim sDbProj As String
        Dim lRetID As Long
        Dim aryRes As List(Of Hashtable)

        GetUeberStrukturIDOfStrukturID = 0
        sSql = "SELECT ParentKey FROM Projektverwaltung WHERE ID = " & lStrukID & ""
        If sSql = "" Then GoTo ErrExit

        'Datenbank getten
        sDbProj = ModBpIniNET.WinPfad("PROJEKT", False) & "PROJEKT.BP3DB"

        'Excecute-SELECT
        aryRes = BPDBEngine.SetUpSELECT(sDbProj, sSql)

        If aryRes.Count > 0 Then
            ' Only the first row is read; Id is expected to identify one row.
            lRetID = aryRes(0)("ParentKey")
        Else
            lRetID = 0
        End If

        GetUeberStrukturIDOfStrukturID = lRetID

ErrExit:
    End Function

    ''' <summary>
    ''' Copies rights on a new or changed item from its parent to other groups. Each group that
    ''' holds a right on the parent gets the same read, write and owner flags on the item. The
    ''' parent is the parent structure node for ST, the project's structure node for PR, the project
    ''' for the LV-like types, and the LB_EDIT module right for LB. The logged-in user's own single
    ''' group and the groups returned by GetKorrespondingGroupIdsOfAllExtUser are excluded.
    ''' </summary>
    Public Sub VererbeBerechtigung(ByVal sTyp As String, ByVal sKuerzel As String)
        Dim aryTemp As List(Of Hashtable)
        Dim sSql As String
        Dim objRes As Hashtable
        Dim bParUserIdIstGrpId As Boolean

        Dim sTypCurr As String
        Dim sKuerzelCurr As String

        Dim lStrukID As Integer
        Dim sProNr As String

        Dim bLesenToSet As Boolean
        Dim bSchreibenToSet As Boolean
        Dim bBesitzerToSet As Boolean

        Dim sPfad As String

        Dim sUserDb As String
        Dim sAllVererbGrp As String

        ' The database path is built outside the Try block, so errors from LizPfad4USER are not
        ' caught here.
        sUserDb = LizPfad4USER(False) & "USER.BP3DB"

        '----------------------------
        'don't do it because of noone has RB___*-rights
        If sTyp = "BR" And (Left$(sKuerzel, 4) = "_A__" Or Left$(sKuerzel, 4) = "_V__") Then
            ' BR items whose Kuerzel starts with "_A__" or "_V__" are never inherited; see the
            ' comment above.
            Exit Sub
        End If
        '----------------------------

        If bHatUserVerwLizenz() = False Then Exit Sub
        ' Inheritance happens only if the licence exists and the inheritance flag is switched on.
        If bVererbungsFlagIstAn() = False Then Exit Sub

        'alle Gruppen ausschließen die zu einem internen user gehören
        sAllVererbGrp = GetKorrespondingGroupIdsOfAllExtUser()

        ' Computed before the Try block; it cannot raise an error because it handles its own
        ' errors, and an empty list simply leaves out the NOT IN condition.
        Try

            ' A type code not listed in any Case does nothing.
            Select Case sTyp
                Case "ST"
                    ' ST Kuerzel are numeric structure ids; any other value stops the inheritance.
                    If Not IsNumeric(sKuerzel) Then Exit Sub
                    lStrukID = sKuerzel
                    sTypCurr = "ST"
                    ' The parent node's id is used as the source Kuerzel; 0 means there is no
                    ' parent, and then nothing is inherited.
                    sKuerzelCurr = GetUeberStrukturIDOfStrukturID(lStrukID)
                    If sKuerzelCurr = 0 Then Exit Sub

                    'hole alle Gruppen: die rechte der rechte haben mit dem Berechtigungstyp und Berechtigungskürzel
                    'und die nicht die aktuelle Gruppe ist, in der die Berechtigung gegeben wurde.
                    sSql = "SELECT * FROM LNK_BenutzerGrp_RechtDatei "
                    sSql = sSql & "WHERE Typ = '" & sTypCurr & "' "
                    sSql = sSql & "AND Kuerzel = '" & SqlText(sKuerzelCurr) & "' "
                    ' The single group of the logged-in user is excluded, so rights are not copied
                    ' onto the group whose rights are just being set.
                    sSql = sSql & "AND BenutzerGrpId <> " & GetKorrespondingGroupId(lLoggedInUserId) & " "
                    If sAllVererbGrp <> "" Then
                        sSql = sSql & "AND NOT (BenutzerGrpId IN (" & sAllVererbGrp & "))"
                    End If
                    aryTemp = BPDBEngine.SetUpSELECT(sUserDb, sSql)

                    If aryTemp.Count > 0 Then
                        For Each objRes In aryTemp
                            bParUserIdIstGrpId = True
                            ' Each source row gives its group id and flags, which are written for
                            ' the new item; SetBerechtigungen is called with the group flag set.
                            Call SetBerechtigungen(objRes("BenutzerGrpId".ToUpper), sTyp, sKuerzel,
                                    objRes("Lesen".ToUpper), objRes("Schreiben".ToUpper), objRes("Besitzer".ToUpper),
                                    bParUserIdIstGrpId)
                        Next
                    End If

                ' A project inherits from the ST right of the structure node that holds the
                ' project; 0 from GetStrukturIdOfProj means there is no node, and then nothing is
                ' inherited.
                Case "PR"
                    sProNr = sKuerzel
                    sTypCurr = "ST"

                    sKuerzelCurr = GetStrukturIdOfProj(sProNr)
                    If sKuerzelCurr = 0 Then Exit Sub

                    'hole alle Gruppen: die rechte der rechte haben mit dem Berechtigungstyp und Berechtigungskürzel
                    'und die nicht die aktuelle Gruppe ist, in der die Berechtigung gegeben wurde.
                    sSql = "SELECT * FROM LNK_BenutzerGrp_RechtDatei "
                    sSql = sSql & "WHERE Typ = '" & sTypCurr & "' "
                    sSql = sSql & "AND Kuerzel = '" & SqlText(sKuerzelCurr) & "' "
                    sSql = sSql & "AND BenutzerGrpId <> " & GetKorrespondingGroupId(lLoggedInUserId) & " "
                    If sAllVererbGrp <> "" Then
                        sSql = sSql & "AND NOT (BenutzerGrpId IN (" & sAllVererbGrp & "))"
                    End If

                    aryTemp = BPDBEngine.SetUpSELECT(sUserDb, sSql)

                    If aryTemp.Count > 0 Then
                        For Each objRes In aryTemp
                            bParUserIdIstGrpId = True
                            Call SetBerechtigungen(objRes("BenutzerGrpId".ToUpper), sTyp, sKuerzel,
                                    objRes("Lesen".ToUpper), objRes("Schreiben".ToUpper), objRes("Besitzer".ToUpper),
                                    bParUserIdIstGrpId)
                        Next
                    End If

                ' These types inherit from the PR right of the project that
                ' GetProNrOutOfBerechtTypKuerzel takes from the Kuerzel.
                Case "LV", "AU", "ZA", "EK", "RB", "KO", "BR", "KS"
                    'es wurde aktuell ein neues LV angelegt,
                    'hole der Projekt-Nummer aus dem Kürzel
                    sPfad = FunktionenNET.GetProNrOutOfBerechtTypKuerzel(sTyp, sKuerzel)

                    'Das Recht vererbt sich zu allen Gruppen deren mitglieder das recht zur Projektstruktur besitzen.
                    'Ausnahmen:  RB-Recht: In der Datenbank werden Zugriffsrechte bezogen auf unterschiedliche Datenbanken abgelegt.
                    '                      Auf Datenbankebene können jedoch keine Standardrechte vererbt werden, da nicht ermittelt werden kann,
                    '                      welchen Gruppen in welchen Datenbanken der Vererbungstyp die standard Rechte übertragen werden sollen.
                    '                      Solutions: 1. Es wird maximal der ST-Typ vererbt.
                    '                                 2. Alle user deren Gruppen das recht besitzen werden informiert und können diesen vererbungstyp
                    '                                    für die DB's einzeln erteilen.
                    'ST-Recht: wird nicht weiter vererbt. Dies pass aus dem Grund auch zu unseres Rechtestruktur bzw. Programlogig
                    '          da das Recht der höchste Knoten der RB-Rechte ist. Das RB-Recht wird bezogen auf den Projekt-Pfad und
                    '          vergibt rechte für alle bereich- und kosteneinträge dieses Projektes.--> analog zu LV- recht.

                    sTypCurr = "PR"
                    ' The project number returned for the Kuerzel becomes the source Kuerzel of
                    ' type PR.
                    sKuerzelCurr = sPfad

                    'hole alle Gruppen: die rechte der rechte haben mit dem Berechtigungstyp und Berechtigungskürzel
                    'und die nicht die aktuelle Gruppe ist, in der die Berechtigung gegeben wurde.
                    sSql = "SELECT * FROM LNK_BenutzerGrp_RechtDatei "
                    sSql = sSql & "WHERE Typ = '" & sTypCurr & "' "
                    sSql = sSql & "AND Kuerzel = '" & SqlText(sKuerzelCurr) & "' "
                    sSql = sSql & "AND BenutzerGrpId <> " & GetKorrespondingGroupId(lLoggedInUserId) & " "
                    If sAllVererbGrp <> "" Then
                        sSql = sSql & "AND NOT (BenutzerGrpId IN (" & sAllVererbGrp & "))"
                    End If

                    aryTemp = BPDBEngine.SetUpSELECT(sUserDb, sSql)

                    If aryTemp.Count > 0 Then
                        For Each objRes In aryTemp
                            bParUserIdIstGrpId = True
                            Call SetBerechtigungen(objRes("BenutzerGrpId".ToUpper), sTyp, sKuerzel,
                                    objRes("Lesen".ToUpper), objRes("Schreiben".ToUpper), objRes("Besitzer".ToUpper),
                                    bParUserIdIstGrpId)
                        Next
                    End If

                ' LB items have no parent right; groups holding the LB_EDIT module right get fixed
                ' flags instead.
                Case "LB"
                    'setze LB-Recht zu einer Gruppe die auch LB_EDIT besitzen

                    bLesenToSet = True
                    ' Read and write are granted, but owner is not.
                    bSchreibenToSet = True
                    bBesitzerToSet = False

                    ' This query reads the module-rights link table, not the item rights table
                    ' used by the other cases.
                    sSql = "SELECT BenutzerGrpId "
                    sSql = sSql & "FROM RechtModul "
                    sSql = sSql & "INNER JOIN LNK_BenutzerGrp_RechtModul "
                    sSql = sSql & "ON RechtModul.Id = LNK_BenutzerGrp_RechtModul.RechtModulId "
                    sSql = sSql & "WHERE RechtModul.Kuerzel = 'LB_EDIT' "
                    sSql = sSql & "AND BenutzerGrpId <> " & GetKorrespondingGroupId(lLoggedInUserId) & " "
                    If sAllVererbGrp <> "" Then
                        sSql = sSql & "AND NOT (BenutzerGrpId IN (" & sAllVererbGrp & "))"
                    End If

                    aryTemp = BPDBEngine.SetUpSELECT(sUserDb, sSql)

                    If aryTemp.Count > 0 Then
                        For Each objRes In aryTemp
                            bParUserIdIstGrpId = True
                            Call SetBerechtigungen(objRes("BenutzerGrpId".ToUpper), sTyp, sKuerzel,
                                    bLesenToSet, bSchreibenToSet, bBesitzerToSet,
                                    bParUserIdIstGrpId)
                        Next
                    End If

            End Select


        Catch exc As Exception
            MsgBox(Trt("Es ist ein Fehler beim VererbeBerechtigung aufgetreten.") & " (" & sTyp & "   " & sKuerzel & ")", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
                Trt("modUserVerwLoginNET (VererbeBerechtigung)"))
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Returns the StrukturId of the project with the given ProNr, or 0 when no project matches,
    ''' the column is DBNull or an exception occurs (the Integer result then keeps its default of
    ''' 0).
    ''' </summary>
    Private Function GetStrukturIdOfProj(ByVal sProNr As String) As Integer
        Dim sSql As String
        Dim sDb As String
        Dim lRetID As Integer
        Dim aryRet As List(Of Hashtable)
        Dim objRet As Hashtable

        'ermitteln der 0-Struktur Id als Pro-Vater
        lRetID = 0
        'Datenbank getten
        sDb = ModBpIniNET.WinPfad("PROJEKT", False) & "PROJEKT.BP3DB"

        Try

            ' Only the first matching row is read.
            sSql = "SELECT StrukturId FROM Projekt WHERE ProNr = '" & SqlText(sProNr) & "'"
            'Excecute-SELECT
            aryRet = BPDBEngine.SetUpSELECT(sDb, sSql)
            If aryRet.Count > 0 Then
                objRet = aryRet(0)
                ' DBNull is turned into 0, so callers read 0 as "no structure node".
                lRetID = IIf(IsDBNull(objRet("StrukturId".ToUpper)), 0, objRet("StrukturId".ToUpper))
            Else
                lRetID = 0
            End If

            GetStrukturIdOfProj = lRetID

        Catch exc As Exception
        Finally
        End Try

    End Function


    ''' <summary>
    ''' Returns the Id of the user's own single group (Einzelgruppe = -1), or 0 if none is found or
    ''' an error occurs. VererbeBerechtigung uses it to exclude the logged-in user's group.
    ''' </summary>
    Private Function GetKorrespondingGroupId(ByVal lUserId As Long) As Integer
        Dim sSql As String
        Dim lRetID As Integer
        Dim aryRet As List(Of Hashtable)
        Dim objRet As Hashtable

        lRetID = 0

        Try
            'Datenbank
            Dim sDbUser As String = LizPfad4USER(False) & "USER.BP3DB"

            sSql = "SELECT BenutzerGrp.Id AS BenGrpId FROM BenutzerGrp INNER JOIN LNK_User_BenutzerGrp "
            sSql = sSql & "ON BenutzerGrp.Id = LNK_User_BenutzerGrp.BenutzerGrpId "
            ' If several rows match, only the first one is used.
            sSql = sSql & "WHERE LNK_User_BenutzerGrp.UserId = " & lUserId & " AND BenutzerGrp.Einzelgruppe = -1"
            'Excecute-SELECT
            aryRet = BPDBEngine.SetUpSELECT(sDbUser, sSql)
            If aryRet.Count > 0 Then
                objRet = aryRet(0)
                lRetID = IIf(IsDBNull(objRet("BenGrpId".ToUpper)), 0, objRet("BenGrpId".ToUpper))
            End If

            GetKorrespondingGroupId = lRetID

        Catch exc As Exception
        Finally
        End Try

    End Function


    ''' <summary>
    ''' Returns True when file selection must be restricted, which happens only when GetKundenNummer
    ''' returns 3595 and the user is not a superuser. In that case it either shows a "no permission"
    ''' message (parDontCreate_DoMsg) or creates the COM restricted file dialog into the ByRef
    ''' parameter for the caller to use.
    ''' </summary>
    Public Function bRestrictedDialog_4Kunde(Optional ByRef parRestrictedFileDialog As Object = Nothing,
                                             Optional parDontCreate_DoMsg As Boolean = False) As Boolean
        Dim bReturn As Boolean = False
        Dim sTitle As String
        sTitle = ""
        ' Outside design mode, errors are ignored and execution continues, so a failed login or
        ' dialog creation does not stop the caller.
        If IsDesignNET() = False Then
            On Error Resume Next
        End If
        ' Makes sure the superuser flag is known before it is checked below.
        If lLoggedInUserId = 0 Then Call LoginOkNET("")

        'SONDERFUNKTION RESTRICTED DIALOG für Pritator
        'Es darf keine Datei ausgewählt werden, die nicht direkt in auto, auto_dgl oder TCOM-Dialog gespeichert wurde!!!
        'Ausser es ist ein Superuser
        sTitle = "Restricted Dialog"
        ' For every other value of GetKundenNummer, bReturn stays False and the normal dialog is
        ' used.
        If GetKundenNummer() = 3595 Then
            sTitle = "PRITATOR"
            bReturn = True
            If bIsSuperuser Then bReturn = False
        End If
        If bReturn = True Then
            If parDontCreate_DoMsg Then
                MsgBox(Trt("Keine Berechtigung!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, sTitle)
            Else
                ' The created object is handed back through the ByRef parameter. If creation
                ' fails, the message is shown, but the function still returns True.
                parRestrictedFileDialog = CreateObject("bp_Browse4Folder.restrictedFileDialog")
                If parRestrictedFileDialog Is Nothing Then
                    MsgBox("bp_Browse4Folder.restrictedFileDialog konnte nicht gestartet werden!", MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal, sTitle)
                End If
            End If
        End If

        bRestrictedDialog_4Kunde = bReturn
    End Function

End Module
