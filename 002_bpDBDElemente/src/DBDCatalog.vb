' Manages DBD-BIM connection settings in shared fields that are exposed only through read-only
' shared properties. A registry scan decides whether an offline service is installed, and sets its
' URL and client-setup flag. An INI read through Calletra_Eintrag sets the offline or online
' choice and the decrypted online and offline credentials. Each public setter writes its values
' with Calletra_Schreiben, encrypting the credentials first, and then calls SetDBDBIMInfoVariables
' so the properties match what was stored. Until SetDBDBIMInfoVariables runs once, the properties
' keep their initial False and empty-string values. CtlgID and CtlgCode are independent
' per-instance values.
Imports System.Windows.Forms
Imports Qualevia.Allgemein.Base

<ComClass()> Public Class DBDCatalog

#Region "Eigenschaften"

    Private _ctlgID As String
    Public Property CtlgID() As String
        Get
            CtlgID = _ctlgID
        End Get
        Set(ByVal value As String)
            _ctlgID = value
        End Set
    End Property


    Private _ctlgCode As String
    Public Property CtlgCode() As String
        Get
            CtlgCode = _ctlgCode
        End Get
        Set(ByVal value As String)
            _ctlgCode = value
        End Set
    End Property

#End Region

#Region "öffentliche Eigenschaften"

    ''' <summary>
    ''' Only GetDBDBIMInfoFromRegistry sets this, and only to True; nothing here sets it back to
    ''' False, so it stays True for the rest of the process once a matching registry entry has been
    ''' seen.
    ''' </summary>
    Private Shared _DBDBIMOfflineAvailable As Boolean = False

    Public Shared ReadOnly Property DBDBIMOfflineAvailable() As Boolean
        Get
            DBDBIMOfflineAvailable = _DBDBIMOfflineAvailable
        End Get
    End Property


    Private Shared _DBDBIMOfflineIsToUse As Boolean = False
    Public Shared ReadOnly Property DBDBIMOfflineIsToUse() As Boolean
        Get
            Return _DBDBIMOfflineIsToUse
        End Get
    End Property

    ''' <summary>
    ''' This is always the negation of the INI flag, so exactly one of online and offline is
    ''' reported as in use.
    ''' </summary>
    Public Shared ReadOnly Property DBDBIMOnlineIsToUse() As Boolean
        Get
            Return Not _DBDBIMOfflineIsToUse
        End Get
    End Property

    Private Shared _DBDBIMOfflineClientSetupInstallation As Boolean = False
    Public Shared ReadOnly Property DBDBIMOfflineClientSetupInstallation() As Boolean
        Get
            Return _DBDBIMOfflineClientSetupInstallation
        End Get
    End Property

    Private Shared _DBDBIMOfflineUser As String = ""
    Public Shared ReadOnly Property DBDBIMOfflineUser() As String
        Get
            Return _DBDBIMOfflineUser
        End Get
    End Property

    Private Shared _DBDBIMOfflineUserPW As String = ""
    Public Shared ReadOnly Property DBDBIMOfflineUserPW() As String
        Get
            Return _DBDBIMOfflineUserPW
        End Get
    End Property

    Private Shared _DBDBIMOfflineServiceURL As String = ""
    Public Shared ReadOnly Property DBDBIMOfflineServiceUrl() As String
        Get
            Return _DBDBIMOfflineServiceURL
        End Get
    End Property

    Private Shared _DBDBIMOnlineUser As String = ""
    Public Shared ReadOnly Property DBDBIMOnlineUser() As String
        Get
            Return _DBDBIMOnlineUser
        End Get
    End Property

    Private Shared _DBDBIMOnlineUserPW As String = ""
    Public Shared ReadOnly Property DBDBIMOnlineUserPW() As String
        Get
            Return _DBDBIMOnlineUserPW
        End Get
    End Property
#End Region

#Region "Öffentliche Routinen"
    ''' <summary>
    ''' Shows the login dialog modally, with a title naming online or offline mode. The ByRef
    ''' outputs are assigned only when the dialog reports Ok, and name and password are trimmed. On
    ''' cancel they keep the caller's values and the function returns False. The form is disposed in
    ''' both cases.
    ''' </summary>
    Public Shared Function AskForDBDBIMLoginData(ByVal parINOffline As Boolean, ByRef parOUTUserName As String, ByRef parOUTUserPW As String, ByRef parOUTSaveData As Boolean) As Boolean
        Dim bRet As Boolean = False
        Dim myHeader As String = "DBD-BIM online login"
        If parINOffline Then
            myHeader = "DBD-BIM offline login"
        End If
        Dim frmBIMLogin As New frmDBDBIMLogin

        frmBIMLogin.Text = myHeader
        frmBIMLogin.ShowDialog()

        If frmBIMLogin.Ok = True Then
            parOUTUserName = frmBIMLogin.UserName.Trim()
            parOUTUserPW = frmBIMLogin.UserPW.Trim()
            parOUTSaveData = frmBIMLogin.DatenMerken
            bRet = True
        End If
        frmBIMLogin.Dispose()

        Return bRet
    End Function

    ''' <summary>
    ''' Refreshes all shared settings, registry first and then INI. Only the INI result is returned,
    ''' so a registry failure is not reported to the caller.
    ''' </summary>
    Public Shared Function SetDBDBIMInfoVariables() As Boolean
        GetDBDBIMInfoFromRegistry()
        Return GetDBDBIMInfoFromAldeTraINI()
    End Function

    ''' <summary>
    ''' Writes "1" for offline or "0" for online, then reloads the cache. An exception from the
    ''' write makes the function return False.
    ''' </summary>
    Public Shared Function SetDBDBIMOfflineToUse(ByVal parUseOffline As Boolean) As Boolean
        Dim bRet As Boolean = True

        Try
            Dim myEntryValueOffline As String = "1"
            Dim myEntryValueOnline As String = "0"
            Dim mySectionName As String
            Dim myEntryName As String

            If parUseOffline = True Then
                mySectionName = "DBD-BIM"
                myEntryName = "UseOffline"
                ' Only the argument order matters here: section "DBD-BIM", entry "UseOffline", the
                ' same pair GetDBDBIMInfoFromAldeTraINI reads back.
                Calletra_Schreiben(mySectionName, myEntryName, myEntryValueOffline)
            Else
                ' The variable names are swapped compared with the offline branch, but the call
                ' passes them in section-then-entry order, so "0" goes to the same
                ' DBD-BIM/UseOffline pair.
                myEntryName = "DBD-BIM"
                mySectionName = "UseOffline"
                Calletra_Schreiben(myEntryName, mySectionName, myEntryValueOnline)
            End If

            SetDBDBIMInfoVariables()

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Both values are encrypted before any write, so an encryption failure leaves the INI
    ''' unchanged. If the second write fails, the encrypted name is already stored. Any exception
    ''' makes the function return False.
    ''' </summary>
    Public Shared Function SetDBDBIMOnlineUserInfo(ByVal parUserName As String, ByVal parUserPW As String) As Boolean
        Dim bRet As Boolean = True

        Try
            Dim myClsCrypt As New clsBPEnDeCrypt
            Dim myEncUserPW As String = myClsCrypt.EncryptData(parUserPW)
            Dim myEncUserName As String = myClsCrypt.EncryptData(parUserName)

            Dim mySectionName As String = "DBD-BIM"
            Dim myEntryName As String = "OnlineUser"
            Calletra_Schreiben(mySectionName, myEntryName, myEncUserName)

            ' The names are swapped again, but the call still passes section "DBD-BIM" and then
            ' entry "OnlinePW".
            myEntryName = "DBD-BIM"
            mySectionName = "OnlinePW"
            Calletra_Schreiben(myEntryName, mySectionName, myEncUserPW)

            SetDBDBIMInfoVariables()

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Follows the same steps as SetDBDBIMOnlineUserInfo but writes the OfflineUser and OfflinePW
    ''' entries, which GetDBDBIMInfoFromAldeTraINI decrypts into the offline fields.
    ''' </summary>
    Public Shared Function SetDBDBIMOfflineUserInfo(ByVal parUserName As String, ByVal parUserPW As String) As Boolean
        Dim bRet As Boolean = True

        Try
            Dim myClsCrypt As New clsBPEnDeCrypt
            Dim myEncUserPW As String = myClsCrypt.EncryptData(parUserPW)
            Dim myEncUserName As String = myClsCrypt.EncryptData(parUserName)

            Dim mySectionName As String = "DBD-BIM"
            Dim myEntryName As String = "OfflineUser"
            Calletra_Schreiben(mySectionName, myEntryName, myEncUserName)

            myEntryName = "DBD-BIM"
            mySectionName = "OfflinePW"
            Calletra_Schreiben(myEntryName, mySectionName, myEncUserPW)

            SetDBDBIMInfoVariables()

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet
    End Function

#End Region

#Region "Private Routinen"
    ''' <summary>
    ''' Loads the offline choice and four decrypted credentials from the DBD-BIM section. Each
    ''' decryption has its own Try, so one unreadable or undecryptable entry resets only that field
    ''' to an empty string while the others still load.
    ''' </summary>
    Private Shared Function GetDBDBIMInfoFromAldeTraINI() As Boolean
        Dim bRet As Boolean = True

        Try
            Dim myEntryName As String
            Dim mySectionName As String
            ' This is read before the credentials. If it throws, the outer Catch returns False and
            ' none of the credential fields are refreshed.
            _DBDBIMOfflineIsToUse = Calletra_Eintrag("DBD-BIM", "UseOffline", "0")

            Dim myClsCrypt As New clsBPEnDeCrypt

            Try
                mySectionName = "DBD-BIM"
                myEntryName = "OfflineUser"
                _DBDBIMOfflineUser = myClsCrypt.DecryptData(Calletra_Eintrag(mySectionName, myEntryName, ""))
            Catch ex As Exception
                _DBDBIMOfflineUser = ""
            End Try

            Try
                myEntryName = "DBD-BIM"
                mySectionName = "OfflinePW"
                _DBDBIMOfflineUserPW = myClsCrypt.DecryptData(Calletra_Eintrag(myEntryName, mySectionName, ""))
            Catch ex As Exception
                _DBDBIMOfflineUserPW = ""
            End Try

            Try
                mySectionName = "DBD-BIM"
                myEntryName = "OnlineUser"
                _DBDBIMOnlineUser = myClsCrypt.DecryptData(Calletra_Eintrag(mySectionName, myEntryName, ""))
            Catch ex As Exception
                _DBDBIMOnlineUser = ""
            End Try

            Try
                myEntryName = "DBD-BIM"
                mySectionName = "OnlinePW"
                _DBDBIMOnlineUserPW = myClsCrypt.DecryptData(Calletra_Eintrag(myEntryName, mySectionName, ""))
            Catch ex As Exception
                _DBDBIMOnlineUserPW = ""
            End Try

            myClsCrypt = Nothing

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Scans every subkey of HKLM SOFTWARE\DBD.API\BIM\V2 for one whose Caption contains "DBD-BIM"
    ''' in any letter case and whose Url is non-empty; for example, a caption of "Local dbd-bim"
    ''' matches. Each match marks offline as available and overwrites the URL, so with several
    ''' matches the last subkey enumerated wins. A missing base key leaves all fields untouched and
    ''' the function still returns True.
    ''' </summary>
    Private Shared Function GetDBDBIMInfoFromRegistry() As Boolean
        Dim bRet As Boolean = True

        Try
            Dim clsReg As Microsoft.Win32.RegistryKey = Nothing
            Dim myKey As String = "SOFTWARE\DBD.API\BIM\V2"
            clsReg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(myKey)
            Using clsReg
            If Not clsReg Is Nothing Then
                Dim names As String() = clsReg.GetSubKeyNames()
                'Read all the subkey names
                If Not names Is Nothing Then
                    Dim name As String
                    For Each name In names
                        If name.Trim() <> "" Then
                            Dim clsReg1 As Microsoft.Win32.RegistryKey = Nothing
                            clsReg1 = clsReg.OpenSubKey(name)
                            Using clsReg1
                            If Not clsReg1 Is Nothing Then
                                Dim mystandard As Object = ""
                                Dim myCaption As Object = ""
                                Dim myCatalog As Object = ""
                                Dim myAdressString As Object = ""
                                Dim myIsClientSetup As Object = ""

                                mystandard = clsReg1.GetValue("Standard")
                                myCaption = clsReg1.GetValue("Caption")
                                myCatalog = clsReg1.GetValue("CatalogName")
                                myAdressString = clsReg1.GetValue("Url")
                                myIsClientSetup = clsReg1.GetValue("IsClientSetup")

                                If Not myCaption Is Nothing Then
                                    If myCaption.ToString.ToUpper.StartsWith("DBD-BIM") OrElse myCaption.ToString.ToUpper.Contains("DBD-BIM") Then
                                        If Not myAdressString Is Nothing Then
                                            If myAdressString.ToString() <> "" Then
                                                _DBDBIMOfflineAvailable = True
                                                _DBDBIMOfflineServiceURL = myAdressString.ToString()
                                                If Not myIsClientSetup Is Nothing Then
                                                    ' CBool accepts a DWORD such as 1 or text such as
                                                    ' "True". A value it cannot convert throws to the
                                                    ' outer Catch, which returns False and stops the
                                                    ' scan of the remaining subkeys. If the value is
                                                    ' absent, the flag keeps its previous setting.
                                                    _DBDBIMOfflineClientSetupInstallation = CBool(myIsClientSetup)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            End Using
                        End If
                    Next
                End If
            End If
            End Using


        Catch ex As Exception
            bRet = False
        End Try


        Return bRet
    End Function

#End Region


End Class
