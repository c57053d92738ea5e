Imports System.Runtime.InteropServices
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB
Imports BPCoreLib


''' <summary>
''' Shared helpers that keep users, groups, module rights and file rights in one database through
''' BPDBEngine. Every method takes a database name. A blank name falls back to USER.BP3DB under the
''' path that ModBpIniNET.WinPfad("LIZENZ") returns. Each user gets a single group of the same name,
''' so user names and group names are checked against each other. Most methods catch their own
''' exceptions and report them as False, 0 or -1, and show a message box only when
''' modDebug.IsDesignNET is set.
''' </summary>
Public Class clsBPNetUserVerwBasisFkt

    ''' <summary>
    ''' Deletes a user given either the user name (a String) or its Id (any other value, passed
    ''' through CInt). Both values are resolved first, because the single group is found by name
    ''' while the link rows and the user row are found by Id. Returns False when no matching user
    ''' exists or any step throws, and True otherwise.
    ''' </summary>
    Public Shared Function DeleteUser(parIdOrUserName As Object, parDbName As String) As Boolean

        Dim myId As Integer
        Dim myUserName As String
        Dim myStr As String
        ' This default target is used unless parDbName holds non-blank text. A Nothing parDbName
        ' makes the Trim call throw, and the Catch then turns that into a False result.
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Boolean

        myReturn = True

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            ' The argument type picks the lookup direction. A String is treated as the user name.
            ' Any other value goes through CInt, so a non-numeric object throws and ends in the
            ' Catch.
            If TypeName(parIdOrUserName).ToUpper = "String".ToUpper Then
                myUserName = parIdOrUserName.ToString
                myStr = "SELECT Id AS ID FROM [User] WHERE UserName = '" & SqlText(myUserName) & "' "
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count = 0 Then
                    myReturn = False
                    Return myReturn
                Else
                    ' Only the first returned row is used. Column values are read with upper-case
                    ' keys throughout this class.
                    myId = myList(0)("ID".ToUpper)
                End If
            Else
                myId = CInt(parIdOrUserName)
                myStr = "SELECT UserName AS USERNAME FROM [User] WHERE Id = " & myId & " "
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count = 0 Then
                    myReturn = False
                    Return myReturn
                Else
                    myUserName = myList(0)("UserName".ToUpper)
                End If
            End If

            'Löschen der Gruppe des Benutzers
            Call DeleteGroup(myUserName, DbName)

            'Benutzer aus den Benutzergruppen löschen
            myStr = "DELETE FROM LNK_User_BenutzerGrp "
            myStr += "WHERE UserId = " & myId & " "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            'Benutzer selbst löschen
            myStr = "DELETE FROM [User] WHERE Id = " & myId & " "
            ' The user row goes last, after its single group and all of its LNK_User_BenutzerGrp
            ' rows. DeleteGroup's result is ignored, so a user whose single group is already gone
            ' is still deleted.
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

        Catch ex As Exception
            myReturn = False
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> DeleteUser -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Deletes a group given its name (a String) or its Id (any other value, through CInt). Both
    ''' values are resolved the same way as in DeleteUser. Returns False when no such group exists
    ''' or a statement throws.
    ''' </summary>
    Public Shared Function DeleteGroup(parIdOrGrpName As Object, parDbName As String) As Boolean

        Dim myId As Integer
        Dim myGrpName As String
        Dim myStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Boolean

        myReturn = True

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            If TypeName(parIdOrGrpName).ToUpper = "String".ToUpper Then
                myGrpName = parIdOrGrpName.ToString
                myStr = "SELECT Id FROM BenutzerGrp WHERE Name = '" & SqlText(myGrpName) & "' "
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count = 0 Then
                    myReturn = False
                    Return myReturn
                Else
                    myId = myList(0)("ID".ToUpper)
                End If
            Else
                myId = CInt(parIdOrGrpName)
                myStr = "SELECT Name FROM BenutzerGrp WHERE Id = " & myId & " "
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count = 0 Then
                    myReturn = False
                    Return myReturn
                Else
                    myGrpName = myList(0)("Name".ToUpper)
                End If
            End If

            ' Every link row that refers to the group (user memberships, file rights and module
            ' rights) is removed before the BenutzerGrp row itself. The four deletes run one by
            ' one, so an exception part-way leaves the earlier deletes in place and returns False.
            myStr = "DELETE FROM LNK_User_BenutzerGrp "
            myStr += "WHERE BenutzerGrpId = " & myId & " "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            myStr = "DELETE FROM LNK_BenutzerGrp_RechtDatei "
            myStr += "WHERE BenutzerGrpId = " & myId & " "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            myStr = "DELETE FROM LNK_BenutzerGrp_RechtModul "
            myStr += "WHERE BenutzerGrpId = " & myId & " "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            myStr = "DELETE FROM BenutzerGrp "
            myStr += "WHERE Id = " & myId & " "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

        Catch ex As Exception
            myReturn = False
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> DeleteGroup -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Removes a RechtModul entry together with its whole subtree of child entries and their group
    ''' assignments. It then closes the LfdNr gap among the deleted entry's siblings. A String
    ''' argument is resolved as a Kuerzel through ExistRight, and any other value is used as the Id.
    ''' </summary>
    Public Shared Function DeleteRight(parIdOrKuerzel As Object, parDbName As String) As Boolean

        Dim myRes As Integer
        Dim myStr As String
        Dim myId As Integer
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Boolean

        myReturn = True

        Dim myLfdNr As Integer
        Dim myParentId As Integer

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            If TypeName(parIdOrKuerzel).ToUpper = "String".ToUpper Then
                myId = ExistRight(parIdOrKuerzel.ToString, DbName)
                ' ExistRight returns 0 when no right has this Kuerzel and -1 when it fails. Only
                ' results of 1 or more are therefore accepted as Ids.
                If myId >= 1 Then
                Else
                    myReturn = False
                    Return myReturn
                End If
            Else
                myId = CInt(parIdOrKuerzel)
            End If

            'Lfd. Nr des zu löschenden Records ermitteln
            myStr = "SELECT ParentId, LfdNr FROM RechtModul "
            myStr += "WHERE Id = " & myId & " "
            ' If no row has this Id, myList(0) throws, so an unknown numeric Id ends in the Catch
            ' with False. ParentId and LfdNr are saved before anything is deleted, because the
            ' renumbering afterwards needs them.
            Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)

            myLfdNr = myList(0)("LfdNr".ToUpper)
            myParentId = myList(0)("ParentId".ToUpper)

            'Alle Datensätze die im Verzeichnis des zu löschenden Records enthalten sind
            'ebenfalls löschen
            Do

                ' Each pass looks up the direct children. Children are removed through recursive
                ' DeleteRight calls, which handle their own subtrees and sibling renumbering. The
                ' next pass finds no children, so this entry's group links and row are deleted and
                ' the loop ends. Example: entry 4 with children 7 and 8. Pass one deletes 7 and 8,
                ' and pass two deletes 4.
                myStr = "SELECT Id FROM RechtModul "
                myStr += "WHERE ParentId = " & myId & " "
                myList = BPDBEngine.SetUpSELECT(DbName, myStr)

                If myList.Count = 0 Then
                    myStr = "DELETE FROM LNK_BenutzerGrp_RechtModul "
                    myStr += "WHERE RechtModulId = " & myId & " "
                    BPDBEngine.SetUpNonSELECT(DbName, myStr)
                    myStr = "DELETE FROM RechtModul WHERE Id = " & myId & " "
                    BPDBEngine.SetUpNonSELECT(DbName, myStr)
                Else
                    For Each myHT As Hashtable In myList
                        Call DeleteRight(CInt(myHT("Id".ToUpper)), DbName)
                    Next
                End If

            Loop Until myList.Count = 0

            'Die Lfd. Nr. der Records die tiefer sitzen nach unten wegrücken
            myStr = "SELECT Id FROM RechtModul "
            ' The siblings at or after the deleted position are renumbered consecutively, in LfdNr
            ' order, starting at the deleted LfdNr. Example: siblings at 1, 2, 3 and 4, with entry
            ' 2 deleted. The entries at 3 and 4 become 2 and 3. Later gaps close too, because each
            ' sibling simply takes the next counter value.
            myStr += "WHERE ParentId = " & myParentId & " "
            myStr += "AND LfdNr >= " & myLfdNr & " "
            myStr += "ORDER BY LfdNr "
            myList = BPDBEngine.SetUpSELECT(DbName, myStr)

            For Each myDebugHT In myList
                Dim myDebugId As Integer = myDebugHT("Id".ToUpper)
                myStr = "UPDATE RechtModul SET LfdNr = " & myLfdNr & " WHERE Id = " & myDebugId & " "
                myRes = BPDBEngine.SetUpNonSELECT(DbName, myStr)
                myLfdNr = myLfdNr + 1
            Next

        Catch ex As Exception
            myReturn = False
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> DeleteRight -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Two-way lookup on RechtModul. A String Kuerzel gives its Id as an Integer. Any other value
    ''' is taken as an Id (through CInt) and gives its Kuerzel as a String. The result is 0 when no
    ''' row matches and -1 on an exception. The function has no declared type, so callers convert
    ''' the result with CInt or CStr.
    ''' </summary>
    Public Shared Function ExistRight(parIdOrKuerzel As Object, parDbName As String)

        Dim myId As Integer
        Dim myKuerzelStr As String
        Dim myStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn

        myReturn = 0

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            ' Unlike the Delete methods, this type check compares against "String" without
            ' upper-casing.
            If TypeName(parIdOrKuerzel) = "String" Then
                myKuerzelStr = parIdOrKuerzel
                myStr = "SELECT Id FROM RechtModul WHERE Kuerzel = '" & SqlText(myKuerzelStr) & "' "
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count = 0 Then
                    Return myReturn
                Else
                    myReturn = CInt(myList(0)("Id".ToUpper))
                End If
            Else
                myId = CInt(parIdOrKuerzel)
                myStr = "SELECT Kuerzel FROM RechtModul WHERE Id = " & myId & " "
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count = 0 Then
                    Return myReturn
                Else
                    myReturn = CStr(myList(0)("Kuerzel".ToUpper))
                End If
            End If

        Catch ex As Exception
            myReturn = -1
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> ExistRight -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Same two-way lookup on [User]. A String UserName gives its Id, and any other value gives the
    ''' user name for that Id. The result is 0 when the user is not found and -1 on an exception.
    ''' NewUser, EditUser and NewGroup rely on 0 meaning the name is free.
    ''' </summary>
    Public Shared Function ExistUser(parIdOrUserName As Object, parDbName As String)

        Dim myId As Integer
        Dim myUserName As String
        Dim myStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn

        myReturn = 0

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            If TypeName(parIdOrUserName) = "String" Then
                myUserName = parIdOrUserName
                myStr = "SELECT Id FROM [User] WHERE UserName = '" & SqlText(myUserName) & "' "
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count = 0 Then
                    Return myReturn
                Else
                    myReturn = CInt(myList(0)("Id".ToUpper))
                End If
            Else
                myId = CInt(parIdOrUserName)
                myStr = "SELECT UserName FROM [User] WHERE Id = " & myId & " "
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count = 0 Then
                    Return myReturn
                Else
                    myReturn = CStr(myList(0)("UserName".ToUpper))
                End If
            End If

        Catch ex As Exception
            myReturn = -1
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> ExistUser -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Same two-way lookup on BenutzerGrp. A String Name gives its Id, and any other value gives
    ''' the group name for that Id. The result is 0 when nothing matches and -1 on an exception.
    ''' </summary>
    Public Shared Function ExistGroup(parIdOrGrpName As Object, parDbName As String)

        Dim myId As Integer
        Dim myGrpName As String
        Dim myStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn

        myReturn = 0

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            If TypeName(parIdOrGrpName) = "String" Then
                myGrpName = parIdOrGrpName
                myStr = "SELECT Id FROM BenutzerGrp WHERE Name = '" & SqlText(myGrpName) & "' "
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count = 0 Then
                    Return myReturn
                Else
                    myReturn = CInt(myList(0)("Id".ToUpper))
                End If
            Else
                myId = CInt(parIdOrGrpName)
                myStr = "SELECT Name FROM BenutzerGrp WHERE Id = " & myId & " "
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count = 0 Then
                    Return myReturn
                Else
                    myReturn = CStr(myList(0)("Name".ToUpper))
                End If
            End If

        Catch ex As Exception
            myReturn = -1
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> ExistGroup -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' True when the resolved user name equals "SUPERUSER", or when the user has a link row to the
    ''' group named "SUPERUSERS". For any other user the answer depends only on that group
    ''' membership.
    ''' </summary>
    Public Shared Function IsSuperUser(parIdOrUserName As Object, parDbName As String) As Boolean

        Dim myId As Integer
        Dim myUserName As String
        Dim myStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Boolean

        myReturn = False

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            If TypeName(parIdOrUserName) = "String" Then
                myUserName = parIdOrUserName
                ' An unknown name makes ExistUser return 0, so the membership query then runs with
                ' UserId 0. An unknown Id makes the name 0, converted to the text "0", which then
                ' fails the "SUPERUSER" comparison.
                myId = ExistUser(myUserName, DbName)
            Else
                myId = CInt(parIdOrUserName)
                myUserName = ExistUser(myId, DbName)
            End If

            'Der Superuser hat nicht generell Lese und Schreibrecht
            'Konfiguration in der Txt muss demnach aufgenommen werden 
            'Falls "SUPERUSER" dann wird muss keine Recht geprüft werden
            If myUserName = "SUPERUSER" Then
                myReturn = True
            Else
                ' If no SUPERUSERS group exists, its Id comes back as 0. The query then looks only
                ' for link rows with BenutzerGrpId 0.
                Dim myGrpId As Integer = ExistGroup("SUPERUSERS", DbName)
                myStr = "SELECT * FROM LNK_User_BenutzerGrp "
                myStr += "WHERE UserId = " & myId & " "
                myStr += "AND BenutzerGrpId = " & myGrpId
                Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                If myList.Count > 0 Then
                    myReturn = True
                End If
            End If

        Catch ex As Exception
            myReturn = False
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> IsSuperUser -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' True only when the user is linked to the group named "SUPERREADERS". There is no special
    ''' user name here, unlike IsSuperUser. A String argument is resolved to an Id first, and any
    ''' other value is used directly.
    ''' </summary>
    Public Shared Function IsSuperReader(parIdOrUserName As Object, parDbName As String) As Boolean

        Dim myId As Integer
        Dim myStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Boolean

        myReturn = False

        Try
            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If
            If TypeName(parIdOrUserName) = "String" Then
                myId = ExistUser(CStr(parIdOrUserName), DbName)
            Else
                myId = CInt(parIdOrUserName)
            End If
            Dim myGrpId As Integer = ExistGroup("SUPERREADERS", DbName)
            myStr = "SELECT * FROM LNK_User_BenutzerGrp "
            myStr += "WHERE UserId = " & myId & " "
            myStr += "AND BenutzerGrpId = " & myGrpId
            Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
            If myList.Count > 0 Then
                myReturn = True
            End If
        Catch ex As Exception
            myReturn = False
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> IsSuperReader -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Creates a user with an encrypted password and a CryptStr check value. It then creates the
    ''' user's single group and makes the user a member. Returns the new user Id, or 0 when the name
    ''' is already used by a user or a group, or when a step throws.
    ''' </summary>
    Public Shared Function NewUser(parBenutzername As String, parVollerName As String, parBeschreibung As String, parKennwort As String, parDbName As String) As Integer

        Dim myStr As String = ""
        Dim myId As Integer
        Dim myGroupId As Integer
        Dim myPWCryptStr As String
        Dim myUserCryptStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Integer

        myReturn = 0

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            ' Both checks are needed because the user will get a single group with the same name.
            ' A clash with either an existing user or an existing group returns 0 before anything
            ' is written.
            If CInt(ExistUser(parBenutzername, DbName)) <> 0 Then
                'Benutzer mit dem gleichen Namen gibt es bereits
                Return myReturn
            End If

            If CInt(ExistGroup(parBenutzername, DbName)) <> 0 Then
                Return myReturn
            End If

            ' The password is encrypted with the trimmed user name as key, and VerschluesselPW
            ' upper-cases that key. The stored value is the hex text that VerschluesselPW returns.
            myPWCryptStr = VerschluesselPW(parBenutzername.Trim, parKennwort.Trim)
            myStr = "INSERT INTO [User] ([UserName], VollName, Beschreibung, [Password]) "
            myStr += "VALUES ('" & SqlText(parBenutzername) & "', '" & SqlText(parVollerName) & "', '"
            myStr += SqlText(parBeschreibung) & "', '" & myPWCryptStr & "') "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            'Crypt des Users erstellen: siehe myUserCryptStr
            myId = ExistUser(parBenutzername, DbName)
            ' The new Id is read back by name after the INSERT, because the check value includes
            ' it. Crypt receives the Id, the user name and the encrypted password joined without
            ' separators. Example: Id 12 and name ABC give "12ABC" followed by the hex password.
            myUserCryptStr = Crypt(myId & parBenutzername & myPWCryptStr)

            myStr = "UPDATE [User] SET "
            myStr += "CryptStr = '" & myUserCryptStr & "' "
            myStr += "WHERE Id = " & myId & " "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            'Einzelgruppe erstellen
            myGroupId = NewGroup(parBenutzername, "Einzelgruppe für " & parBenutzername, True, DbName)

            'Benutzer der Einzelgruppe zuordnen
            FuegeZuGrpHinzu(myId, myGroupId, DbName)

            ' The single group is created with Einzelgruppe True. That makes NewGroup skip its
            ' user-name clash check, which the user just inserted would otherwise trip. The user
            ' then joins the group through FuegeZuGrpHinzu. Neither call's result is checked
            ' before the Id is returned.
            myReturn = myId

        Catch ex As Exception
            myReturn = 0
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> NewUser -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Updates the name, full name, description, password and check value of user parId. Returns
    ''' parId on success, and 0 when the user does not exist, the new name is taken, or a step
    ''' throws.
    ''' </summary>
    Public Shared Function EditUser(parId As Long, parBenutzername As String, parVollerName As String, parBeschreibung As String, parKennwort As String, parDbName As String) As Integer

        Dim myStr As String = ""
        Dim myOldUserName As Object
        Dim myUserCryptStr As String
        Dim myPWCryptStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Integer

        myReturn = 0

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            ' ExistUser with a numeric Id yields the name, or the Integer 0 for an unknown Id.
            ' CStr turns that 0 into "0", which explains the comparison with "0" below.
            myOldUserName = CStr(ExistUser(parId, DbName))

            'Wenn der User nicht existiert
            If myOldUserName = "0" Then
                Return myReturn
            End If

            'Wenn der Username geändert wurde, dann prüfen ob der neue Name nicht vergeben ist
            If myOldUserName <> parBenutzername Then
                ' A new name must be free both as a user name and as a group name, as in NewUser.
                ' An unchanged name skips this check, because the user's own row and single group
                ' would match it.
                If CInt(ExistUser(parBenutzername, DbName)) <> 0 OrElse CInt(ExistGroup(parBenutzername, DbName)) <> 0 Then
                    Return myReturn
                End If
            End If

            'User ändern
            myPWCryptStr = VerschluesselPW(parBenutzername.Trim, parKennwort.Trim)
            ' The password is always re-encrypted, because its key is the user name. After a
            ' rename, EntschluesselPW would otherwise be called with a key different from the one
            ' used to encrypt. The CryptStr check value is rebuilt from Id, trimmed name and
            ' encrypted password, the same parts NewUser uses.
            myUserCryptStr = Crypt(parId & parBenutzername.Trim & myPWCryptStr)

            myStr = "UPDATE [User] SET "
            myStr += "[UserName] = '" & SqlText(parBenutzername.Trim) & "', "
            myStr += "VollName = '" & SqlText(parVollerName) & "', "
            myStr += "Beschreibung = '" & SqlText(parBeschreibung) & "', "
            myStr += "[Password] = '" & myPWCryptStr & "', "
            myStr += "CryptStr = '" & myUserCryptStr & "' "
            myStr += "WHERE Id = " & parId & " "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            'Wenn der Benutzername geändert wurde, dann auch den Namen der Usergruppe ändern
            If myOldUserName <> parBenutzername.Trim Then
                ' The user's single group is found by its old name and renamed along with the
                ' user. This keeps the name pairing that DeleteUser, GetUserIdOfGrp and
                ' GetGrpIdOfUser rely on.
                myStr = "UPDATE BenutzerGrp SET "
                myStr += "[Name] = '" & SqlText(parBenutzername.Trim) & "' "
                myStr = myStr & "WHERE Name = '" & SqlText(myOldUserName) & "' "
                BPDBEngine.SetUpNonSELECT(DbName, myStr)
            End If

            myReturn = parId

        Catch ex As Exception
            myReturn = 0
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> EditUser -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Adds a user to a group by inserting a link row. It then reduces the rows for this pair to
    ''' one row that carries a check value. Returns True unless a statement throws.
    ''' </summary>
    Public Shared Function FuegeZuGrpHinzu(parUserId As Integer, parBenutzerGrpId As Integer, parDbName As String) As Boolean

        Dim myStr As String = ""
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Boolean

        myReturn = False

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            myStr = "INSERT INTO LNK_User_BenutzerGrp (UserId, BenutzerGrpId) "
            myStr += "VALUES (" & parUserId & ", " & parBenutzerGrpId & ") "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            ' Reading back all rows for the pair gives the new row's Id and also removes
            ' duplicates. The first row returned gets CryptStr = Crypt(Id & UserId & GroupId &
            ' "RABI"), and every further row is deleted. Example: user 5, group 9, rows 12 and 30.
            ' Row 12 gets Crypt("1259RABI") and row 30 is removed. There is no ORDER BY, so which
            ' row comes first is up to the database.
            myStr = "SELECT * FROM LNK_User_BenutzerGrp WHERE UserId = " & parUserId & " "
            myStr += "AND BenutzerGrpId = " & parBenutzerGrpId & " "
            Dim mylist As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
            If mylist.Count > 0 Then
                Dim first As Boolean = True
                For Each myHT In mylist
                    Dim myId As Integer = myHT("Id".ToUpper)
                    If first = True Then
                        Dim myCryptStr As String = Crypt(myId & parUserId & parBenutzerGrpId & "RABI")
                        myStr = "UPDATE LNK_User_BenutzerGrp SET CryptStr = '" & myCryptStr & "' "
                        myStr += "WHERE Id = " & myId
                        first = False
                    Else
                        myStr = "DELETE FROM LNK_User_BenutzerGrp "
                        myStr += "WHERE Id = " & myId
                    End If
                    BPDBEngine.SetUpNonSELECT(DbName, myStr)
                Next
            End If

            myReturn = True

        Catch ex As Exception
            myReturn = False
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> FuegeZuGrpHinzu -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Inserts a group row and returns its Id, or 0 when the name is taken or a step throws.
    ''' parEinzelgruppe marks a user's own single group.
    ''' </summary>
    Public Shared Function NewGroup(parGrpName As String, parBeschreibung As String, parEinzelgruppe As Boolean, parDbName As String) As Integer

        Dim myStr As String = ""
        Dim myGrpId As Integer
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Integer

        myReturn = 0

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            If CInt(ExistGroup(parGrpName, DbName)) <> 0 Then
                Return myReturn
            End If

            ' For ordinary groups the name must also not belong to a user, since users and their
            ' single groups share names. Single groups skip this check because their user already
            ' exists under that name.
            If parEinzelgruppe = False Then
                If CInt(ExistUser(parGrpName, DbName)) <> 0 Then
                    Return myReturn
                End If
            End If

            myStr = "INSERT INTO BenutzerGrp (Name, Beschreibung, Einzelgruppe) "
            myStr += "VALUES ('" & SqlText(parGrpName) & "', '" & SqlText(parBeschreibung) & "', "
            ' The Boolean is joined into the SQL text by string concatenation, so it appears there
            ' as its text form, True or False.
            myStr += parEinzelgruppe & ") "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            myReturn = CInt(ExistGroup(parGrpName, parDbName))

        Catch ex As Exception
            myReturn = 0
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> NewGroup -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Encrypts a password through the late-bound COM object "bp_crypto.cCrypt", using its RC2
    ''' algorithm constant. The key is the upper-cased user name, so names that differ only in case
    ''' produce the same result. The output is hex text, which is the form the [Password] column
    ''' stores and EntschluesselPW expects.
    ''' </summary>
    Public Shared Function VerschluesselPW(parUserName As String, parPassword As String) As String

        Dim myBPCrypt As Object
        Dim myHexPW As String

        myBPCrypt = CreateObject("bp_crypto.cCrypt")
        myHexPW = myBPCrypt.Encryption(2, myBPCrypt.CALG_RC2, parPassword, parUserName.ToUpper)

        ' There is no Try block here. An exception from CreateObject or Encryption goes up to the
        ' caller and skips this release.
        If Marshal.IsComObject(myBPCrypt) Then Marshal.ReleaseComObject(myBPCrypt)
        myBPCrypt = Nothing

        'Die RDO-Klasse übergibt den Hash-Schlüssel als String getrennt mit Komma
        'statt mit Trennzeichen lässt sich damit schwer arbeiten. BASIC war hier besser.
        myHexPW = FunktionenNET.StrToHex(myHexPW)

        Return myHexPW

    End Function

    ''' <summary>
    ''' Reverses VerschluesselPW. It turns the hex text back into a string, then decrypts it with
    ''' the same algorithm constant and the upper-cased user name as key. It must therefore be given
    ''' the name the password was stored under.
    ''' </summary>
    Public Shared Function EntschluesselPW(parUserName As String, parHexPassword As String) As String

        Dim myBPCrypt As Object
        Dim myPW As String

        myPW = FunktionenNET.HexToStr(parHexPassword)

        myBPCrypt = CreateObject("bp_crypto.cCrypt")

        myPW = myBPCrypt.Decryption(2, myBPCrypt.CALG_RC2, myPW, parUserName.ToUpper)

        If Marshal.IsComObject(myBPCrypt) Then Marshal.ReleaseComObject(myBPCrypt)
        myBPCrypt = Nothing

        Return myPW

    End Function

    ''' <summary>
    ''' Inserts a RechtModul entry under parParentId at position parLfdNr. It then shifts the
    ''' existing siblings at or after that position up by one. Returns the new Id, or 0 when the
    ''' Kuerzel already exists or a step throws.
    ''' </summary>
    Public Shared Function NewRight(parKuerzel As String, parBez As String, parParentId As Integer, parLfdNr As Integer, parDbName As String) As Integer

        Dim myStr As String
        Dim myId As Integer
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Integer

        myReturn = 0

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            ' Any non-zero result stops the insert. That covers an existing Kuerzel, and also the
            ' -1 that ExistRight returns when it fails.
            If CInt(ExistRight(parKuerzel, DbName)) <> 0 Then
                Return myReturn
            End If

            myStr = "INSERT INTO RechtModul (Kuerzel, Bez, ParentId, LfdNr) "
            myStr += "VALUES ('" & SqlText(parKuerzel) & "', '" & SqlText(parBez) & "', "
            myStr += parParentId & ", " & parLfdNr & ") "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            myId = CInt(ExistRight(parKuerzel, DbName))

            myStr = "SELECT Id FROM RechtModul "
            myStr += "WHERE ParentId = " & parParentId & " "
            myStr += "AND LfdNr >= " & parLfdNr & " "
            myStr += "AND Id <> " & myId & " "
            myStr += "ORDER BY LfdNr "
            Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)

            ' The siblings are renumbered from parLfdNr + 1 in LfdNr order, skipping the new
            ' entry. Example: siblings at 1, 2 and 3, with the new entry inserted at 2. The old 2
            ' becomes 3 and the old 3 becomes 4. Later gaps also close, so siblings at 2 and 5
            ' become 3 and 4.
            parLfdNr = parLfdNr + 1 'Damit es geht nach oben anzupassen

            For Each myDebugHT In myList
                Dim myDebugId As Integer = myDebugHT("Id".ToUpper)
                myStr = "UPDATE RechtModul SET LfdNr = " & parLfdNr & " WHERE Id = " & myDebugId & " "
                BPDBEngine.SetUpNonSELECT(DbName, myStr)
                parLfdNr = parLfdNr + 1
            Next

            myReturn = myId

        Catch ex As Exception
            myReturn = 0
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> NewRight -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Finds the user that owns a group by matching names: group Id, then group name, then the user
    ''' Id with that name. Example: group 9 named ABC gives the Id of user ABC. The result is 0 when
    ''' no user has the group's name, as for ordinary groups.
    ''' </summary>
    Public Shared Function GetUserIdOfGrp(parGrpId As Integer, parDbName As String) As Integer

        Dim myReturn As Integer

        myReturn = CInt(ExistUser(CStr(ExistGroup(parGrpId, parDbName)), parDbName))

        Return myReturn

    End Function

    ''' <summary>
    ''' Reverse of GetUserIdOfGrp: user Id, then user name, then the Id of the group with the same
    ''' name. This is normally the user's single group.
    ''' </summary>
    Public Shared Function GetGrpIdOfUser(parUserId As Integer, parDbName As String) As Integer

        Dim myReturn As Integer

        myReturn = CInt(ExistGroup(CStr(ExistUser(parUserId, parDbName)), parDbName))

        Return myReturn

    End Function

    ''' <summary>
    ''' Removes a user from a group by deleting every link row for the pair, duplicates included.
    ''' Returns True even when no row matched, and False only when the statement throws.
    ''' </summary>
    Public Shared Function LoescheVonGrp(parUserId As Integer, parBenutzerGrpId As Integer, parDbName As String) As Boolean

        Dim myStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Boolean

        myReturn = False

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            myStr = "DELETE FROM LNK_User_BenutzerGrp "
            myStr += "WHERE UserId = " & parUserId & " "
            myStr += "AND BenutzerGrpId = " & parBenutzerGrpId & " "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            myReturn = True

        Catch ex As Exception
            myReturn = False
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> LoescheVonGrp -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Withdraws a module right from a group by deleting every LNK_BenutzerGrp_RechtModul row for
    ''' the pair. Returns True even when none existed.
    ''' </summary>
    Public Shared Function NimmRecht(parBenutzerGrpId As Long, parRechtModulId As Long, parDbName As String) As Boolean

        Dim myStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Boolean

        myReturn = False

        Try

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            myStr = "DELETE FROM LNK_BenutzerGrp_RechtModul "
            myStr += "WHERE BenutzerGrpId = " & parBenutzerGrpId & " "
            myStr += "AND RechtModulId = " & parRechtModulId & " "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            myReturn = True

        Catch ex As Exception
            myReturn = False
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> NimmRecht -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Grants a module right to a group, following the same pattern as FuegeZuGrpHinzu. It inserts
    ''' a link row, then keeps the first row for the pair with its CryptStr set and deletes any
    ''' further rows. Example: group 3, right 8, new row Id 20 gives Crypt("2038RABI").
    ''' </summary>
    Public Shared Function GibRecht(parBenutzerGrpId As Long, parRechtModulId As Long, parDbName As String) As Boolean

        Dim myStr As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Boolean

        myReturn = False

        Try
            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If
            myStr = "INSERT INTO LNK_BenutzerGrp_RechtModul (BenutzerGrpId, RechtModulId) "
            myStr += "VALUES (" & parBenutzerGrpId & ", " & parRechtModulId & ") "
            BPDBEngine.SetUpNonSELECT(DbName, myStr)

            myStr = "SELECT * FROM LNK_BenutzerGrp_RechtModul WHERE BenutzerGrpId = " & parBenutzerGrpId & " "
            myStr += "AND RechtModulId = " & parRechtModulId & " "
            Dim mylist As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
            If mylist.Count > 0 Then
                Dim first As Boolean = True
                For Each myHT In mylist
                    Dim myId As Integer = myHT("Id".ToUpper)
                    If first = True Then
                        Dim myCryptStr As String = Crypt(myId & parBenutzerGrpId & parRechtModulId & "RABI")
                        myStr = "UPDATE LNK_BenutzerGrp_RechtModul SET CryptStr = '" & myCryptStr & "' "
                        myStr += "WHERE Id = " & myId
                        first = False
                    Else
                        myStr = "DELETE FROM LNK_BenutzerGrp_RechtModul "
                        myStr += "WHERE Id = " & myId
                    End If
                    BPDBEngine.SetUpNonSELECT(DbName, myStr)
                Next
            End If

            myReturn = True

        Catch ex As Exception
            myReturn = False
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> GibRecht -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    ''' <summary>
    ''' Sets or clears a group's file right on the pair (Typ, Kuerzel) in
    ''' LNK_BenutzerGrp_RechtDatei. An existing row is updated, a missing row is inserted, and all
    ''' rows are deleted when every flag ends up False. Each written row carries a CryptStr built
    ''' from its Id and flags. Returns True unless a statement throws.
    ''' </summary>
    Public Shared Function GibBerechtigung(parGroupId As Integer, parTyp As String, parKuerzel As String, parLesen As Boolean, parSchreiben As Boolean, parBesitzer As Boolean, parDbName As String) As Boolean

        Dim myStr As String
        Dim myGroupId As Integer
        Dim myTyp As String
        Dim myKuerzel As String
        Dim DbName As String = ModBpIniNET.WinPfad("LIZENZ") & "USER.BP3DB"
        Dim myReturn As Boolean

        myReturn = False

        Try

            myGroupId = parGroupId
            myTyp = parTyp
            myKuerzel = parKuerzel

            If parDbName.Trim <> "" Then
                DbName = parDbName
            End If

            myStr = "SELECT * FROM LNK_BenutzerGrp_RechtDatei "
            myStr += "WHERE LNK_BenutzerGrp_RechtDatei.BenutzerGrpId = " & myGroupId & " "
            myStr += "AND LNK_BenutzerGrp_RechtDatei.Typ = '" & SqlText(myTyp) & "' "
            myStr += "AND LNK_BenutzerGrp_RechtDatei.Kuerzel = '" & SqlText(myKuerzel) & "' "
            Dim myList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)

            'Wenn Besitzer, dann auch Schreibrecht
            If parBesitzer = True Then
                parSchreiben = True
            End If

            'Wenn Schreiben, dann auch Lesen
            If parSchreiben = True Then
                parLesen = True
            End If

            ' After the two implications, Besitzer alone becomes True, True, True for Lesen,
            ' Schreiben and Besitzer. Schreiben alone becomes True, True, False.
            If myList.Count > 0 Then

                ' In VB, Not binds more loosely than =, so each term reads Not (x = False), which
                ' is simply x. The branch runs when any flag is set, and after the implications
                ' that means exactly when Lesen is True. Only the first existing row is updated.
                If Not parLesen = False Or Not parSchreiben = False Or Not parBesitzer = False Then

                    Dim myId As Integer = myList(0)("Id".ToUpper)
                    ' The check value is the Id followed by the three flags as text, with True and
                    ' False replaced by Wahr and Falsch. Example: Id 7 with Lesen True, Schreiben
                    ' True and Besitzer False gives "7WahrWahrFalsch" before Crypt.
                    Dim myWert As String = myId & parLesen.ToString & parSchreiben.ToString & parBesitzer.ToString
                    myWert = myWert.Replace("True", "Wahr")
                    myWert = myWert.Replace("False", "Falsch")
                    Dim myCryptStr As String = Crypt(myWert)

                    myStr = "UPDATE LNK_BenutzerGrp_RechtDatei SET Lesen = " & parLesen.ToString & ", "
                    myStr += "Schreiben = " & parSchreiben.ToString & ", "
                    myStr += "Besitzer = " & parBesitzer.ToString & ", "
                    myStr += "CryptStr = '" & myCryptStr & "' "
                    myStr += "WHERE Id = " & myId
                    BPDBEngine.SetUpNonSELECT(DbName, myStr)

                Else

                    ' When all flags are False, every matching row is deleted, so clearing a right
                    ' also removes any duplicate rows.
                    For Each myHT In myList
                        Dim myId As Integer = myHT("Id".ToUpper)
                        myStr = "DELETE FROM LNK_BenutzerGrp_RechtDatei "
                        myStr += "WHERE Id = " & myId
                        BPDBEngine.SetUpNonSELECT(DbName, myStr)
                    Next

                End If
            Else
                ' With no existing row and no flag set, nothing is written. Otherwise the row is
                ' inserted and read back to obtain its Id for the check value.
                If Not parLesen = False Or Not parSchreiben = False Or Not parBesitzer = False Then

                    myStr = "INSERT INTO LNK_BenutzerGrp_RechtDatei (BenutzerGrpId, Typ, Kuerzel, Lesen, Schreiben, Besitzer) "
                    myStr += "VALUES (" & myGroupId & ", '" & SqlText(myTyp) & "', '"
                    myStr += SqlText(myKuerzel) & "', " & parLesen.ToString & ", " & parSchreiben.ToString & ", " & parBesitzer.ToString & ") "
                    BPDBEngine.SetUpNonSELECT(DbName, myStr)

                    myStr = "SELECT * FROM LNK_BenutzerGrp_RechtDatei "
                    myStr += "WHERE LNK_BenutzerGrp_RechtDatei.BenutzerGrpId = " & myGroupId & " "
                    myStr += "AND LNK_BenutzerGrp_RechtDatei.Typ = '" & SqlText(myTyp) & "' "
                    myStr += "AND LNK_BenutzerGrp_RechtDatei.Kuerzel = '" & SqlText(myKuerzel) & "' "
                    Dim myRecList As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DbName, myStr)
                    If myRecList.Count > 0 Then
                        Dim myHT As Hashtable = myRecList(0)
                        Dim myId As Integer = myHT("Id".ToUpper)
                        ' Here the flags come from the row just read back rather than from the
                        ' parameters. The Replace calls turn any True or False text in these
                        ' values into Wahr or Falsch, matching the format of the update branch.
                        Dim myWert As String = myId & myHT("Lesen".ToUpper).ToString & myHT("Schreiben".ToUpper).ToString & myHT("Besitzer".ToUpper).ToString
                        myWert = myWert.Replace("True", "Wahr")
                        myWert = myWert.Replace("False", "Falsch")
                        Dim myCryptStr As String = Crypt(myWert)
                        myStr = "UPDATE LNK_BenutzerGrp_RechtDatei SET "
                        myStr += "CryptStr = '" & myCryptStr & "' "
                        myStr += "WHERE Id = " & myId
                        BPDBEngine.SetUpNonSELECT(DbName, myStr)
                    End If

                End If
            End If

            myReturn = True

        Catch ex As Exception
            myReturn = False
            If modDebug.IsDesignNET = True Then MsgBox("clsBPNetUserVerwBasisFkt -> GibBerechtigung -> Exception:" & ex.Message)
        End Try

        Return myReturn

    End Function

    'Hochkommas für SQL-Textwerte verdoppeln
    Private Shared Function SqlText(parWert As Object) As String

        ' Nothing becomes an empty string. Any other value goes through CStr, and each apostrophe
        ' is doubled, so it's becomes it''s inside the quoted SQL literal.
        If parWert Is Nothing Then
            Return ""
        End If

        Return CStr(parWert).Replace("'", "''")

    End Function

End Class
