' Resolves project-structure nodes into project IDs and names, and hands a project and structure
' over to the project management program. GetProHutWhereClause builds an IN filter on
' Projekt.StrukturId from the node plus every descendant that GetAllSubStrukIds collects
' recursively, and GetProjIDsFromStruk runs that filter and joins the matching IDs.
' lGetHutStrukturIdFromCommand parses a command line into the shared fields lHutStrukturId and
' bComeFromHut. StartProjektHut later reads these fields and builds its own argument in the same
' PRJ:/STRUKTURID: format.
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB
Imports System.Collections.Generic
Imports System.Windows.Forms

Public Module modProjektHut
    ''' <summary>
    ''' Set by lGetHutStrukturIdFromCommand; when StartProjektHut is called with
    ''' parPruefComeFromHut, it proceeds only if this is True.
    ''' </summary>
    Public bComeFromHut As Boolean = False
    ''' <summary>
    ''' Structure ID from the last parsed command, -1 if none was found; StartProjektHut sends it as
    ''' STRUKTURID.
    ''' </summary>
    Public lHutStrukturId As Integer = 0

    ''' <summary>
    ''' Returns the IDs of all projects under parStrukId and its sub-structures, joined by parTrenn;
    ''' IDs 3 and 4 with ";" give "3;4". With bMitStruIdIst_0, projects with StrukturId 0 are
    ''' included too. On an exception the IDs gathered so far (or "") are returned, and the message
    ''' appears only in design mode.
    ''' </summary>
    Public Function GetProjIDsFromStruk(parStrukId As Integer, parTrenn As String, bMitStruIdIst_0 As Boolean) As String
        Dim l_ProjIds As String = ""
        Dim l_WhereClause As String = ""
        Dim lProHuten As List(Of Hashtable)
        Dim strSQL As String = ""

        Try
            l_WhereClause = GetProHutWhereClause(parStrukId, bMitStruIdIst_0)
            strSQL = "SELECT ID FROM " & "Projekt" & _
                        " WHERE " & l_WhereClause
            lProHuten = BPDBEngine.SetUpSELECT(New cBaseProjekt().FullDatabaseName, strSQL)
            If lProHuten.Count > 0 Then
                For Each lProHut As Hashtable In lProHuten
                    If l_ProjIds = "" Then
                        l_ProjIds = lProHut("ID").ToString
                    Else
                        l_ProjIds = l_ProjIds & parTrenn & lProHut("ID").ToString
                    End If

                Next
            End If
        Catch ex As Exception
            If IsDesignNET() Then
                MsgBox("Fehler aufgetreten in 'GetProjIDsFromStruk': " & ex.Message)
            End If
        Finally

        End Try

        Return l_ProjIds
    End Function

    Public Function GetHutBezeichnung(parStrukId As Integer) As String
        Dim lRet As String = ""

        ' The last successfully loaded ID and its name survive between calls, so repeated lookups
        ' of the same ID skip the database.
        Static lLastStrukId As Integer = 0
        Static lLastBez As String = ""
        Dim lstrukturObj As cBaseProjektverwaltung


        If parStrukId <= 0 Then
            Return lRet
        End If

        If parStrukId = lLastStrukId Then
            Return lLastBez
        Else
            lstrukturObj = New cBaseProjektverwaltung
            lstrukturObj.ID = parStrukId
            lstrukturObj.Laden()
            ' An ID not above 0 after Laden counts as not found: "" is returned and the cache
            ' keeps its previous entry.
            If lstrukturObj.ID > 0 Then
                lRet = lstrukturObj.StrukturBez
                lLastBez = lRet
                lLastStrukId = lstrukturObj.ID
            End If
        End If
        Return lRet
    End Function
    ''' <summary>
    ''' Parses the upper-cased command, so "PRJ:a100 STRUKTURID:12 COMEFROM:HUT" gives 12,
    ''' parProNr2Pos "A100" and bComeFromHut True. The result is also stored in lHutStrukturId and
    ''' is -1 when no STRUKTURID: value is present. parProNr2Pos stays unchanged when PRJ: is
    ''' missing or empty.
    ''' </summary>
    Public Function lGetHutStrukturIdFromCommand(parCommand As String, ByRef parProNr2Pos As String) As Integer
        Dim lCommand2Show As String = ""
        Dim ltemp As Integer
        Dim lStartStr As Integer
        Dim lEndStr As Integer

        On Error Resume Next
        lHutStrukturId = -1
        If Err.Number <> 0 Then
            lHutStrukturId = 0
        End If
        ' The appended blank ends the last token, so a value at the very end of the command is
        ' still found by the search for the next blank.
        lCommand2Show = parCommand.ToUpper & " "
        If lHutStrukturId = -1 Then
            ltemp = InStr(lCommand2Show, "STRUKTURID" & ":", CompareMethod.Binary)
            If ltemp > 0 Then
                lStartStr = ltemp + Len("STRUKTURID" & ":")
                lEndStr = InStr(lStartStr, lCommand2Show, " ", CompareMethod.Binary)
                If lEndStr > lStartStr Then
                    ltemp = CInt(Mid$(lCommand2Show, lStartStr, lEndStr - lStartStr))
                    lHutStrukturId = ltemp
                End If
            End If
        End If
        ' This is reset on every call, so it reflects only the most recent command.
        If InStr(lCommand2Show.ToUpper, "COMEFROM" & ":" & "HUT", CompareMethod.Binary) > 0 Then
            bComeFromHut = True
        Else
            bComeFromHut = False
        End If

        ltemp = 0
        lStartStr = 0
        lEndStr = 0
        ltemp = InStr(lCommand2Show, "PRJ" & ":", CompareMethod.Binary)
        If ltemp > 0 Then
            lStartStr = ltemp + Len("PRJ" & ":")
            lEndStr = InStr(lStartStr, lCommand2Show, " ", CompareMethod.Binary)
            If lEndStr > lStartStr Then
                parProNr2Pos = Mid$(lCommand2Show, lStartStr, lEndStr - lStartStr)
            End If
        End If

        Return lHutStrukturId
    End Function

    Private mbProjektHutStarten As Boolean

    ''' <summary>
    ''' Asks the project management program to reload its view for parProNr and lHutStrukturId with
    ''' a POST_ReloadHut message. When bRasch is still False after the post, Projektverwaltung.exe
    ''' is started with the same argument.
    ''' </summary>
    Public Sub StartProjektHut(parProNr As String, parPruefComeFromHut As Boolean)
        Dim strArgument As String
        Dim lPostMgr As bp_Runtime.bp_Post
        Dim bRasch As Boolean

        'eigentl. nicht unbedingt nötig, aber da sonst die Gefahr besteht,
        'dass die Projektverwaltung häufiger geöffnet ist
        If parPruefComeFromHut And Not bComeFromHut Then
            Exit Sub
        End If
        ' Blocks re-entry while the DoEvents calls below let other UI events call this again.
        If mbProjektHutStarten Then
            Exit Sub
        End If
        mbProjektHutStarten = True
        strArgument = "PRJ:" & parProNr & " STRUKTURID:" & lHutStrukturId

        lPostMgr = New bp_Runtime.bp_Post
        Call lPostMgr.PostSend(Nothing, "", 0, Nothing, "PRJHUT", 0,
                               bp_Runtime.enumPOST_MessageType.POST_ReloadHut, 0, False,
                               strArgument, "", "REFRESH", Nothing, bRasch, False)
        Application.DoEvents()
        If Not lPostMgr Is Nothing Then
            Call System.Runtime.InteropServices.Marshal.ReleaseComObject(lPostMgr)
            lPostMgr = Nothing
        End If

        If Not bRasch Then
            Process.Start(WinPfad("PROGRAMM", False) & "Projektverwaltung.exe", strArgument)
        End If
        Application.DoEvents()
        mbProjektHutStarten = False

    End Sub

    ''' <summary>
    ''' Collects parStrukturID and its descendants depth first, so 5 with children 7 (child 9) and 8
    ''' gives "5, 7, 9, 8". The static strIDs is shared by the recursive calls and is reset only by
    ''' the outer call. The structures are loaded once, ordered by ParentKey and LfdNr, and then
    ''' passed down so that nested calls run no further queries.
    ''' </summary>
    Public Function GetAllSubStrukIds(parStrukturID As Integer, ByVal parInRekursion As Boolean, ByVal parCollOfAllStrukturen As Collection) As String
        Static strIDs As String = ""
        Dim collOfAllStrukturen As Collection
        Dim objStruktur As cBaseProjektverwaltung

        collOfAllStrukturen = parCollOfAllStrukturen
        If Not parInRekursion Then
            strIDs = CStr(parStrukturID) & ", "
        End If

        Try
            If collOfAllStrukturen Is Nothing Then
                objStruktur = New cBaseProjektverwaltung
                collOfAllStrukturen = BPDBEngine.GetObjectResultColl(objStruktur.FullDatabaseName, GetType(cBaseProjektverwaltung), "", "ParentKey, LfdNr", Nothing, Nothing)
            End If
            For Each objStruktur In collOfAllStrukturen
                If parStrukturID = objStruktur.ParentKey Then
                    strIDs = strIDs & objStruktur.ID.ToString & ", "
                    GetAllSubStrukIds(objStruktur.ID, True, collOfAllStrukturen)
                End If
            Next
        Catch ex As Exception
            If IsDesignNET() Then
                MsgBox("Fehler aufgetreten in 'GetAllSubStrukIds': " & ex.Message)
            End If
        Finally
        End Try

        ' Only the outermost call trims the trailing ", ", so nested calls keep appending to a
        ' consistent list.
        If Not parInRekursion AndAlso strIDs.EndsWith(", ") Then
            strIDs = strIDs.Substring(0, strIDs.Length - 2)
        End If
        Return strIDs
    End Function
    ''' <summary>
    ''' Ermittelt alle Unterstrukturen zur Struktur parStrukId 
    ''' und erzeugt eine SQL-Where-Bedingung,
    ''' mit der alle Proekte der Struktur ermittelt werden können
    ''' Es wird über die Projekte selbst gesucht, z.B. erwischt man
    ''' bei 'Gelöschte Hutprojekte' auch gelöschte Unter-Hut-Projekte
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetProHutWhereClause(parStrukId As Integer, parMitStruIdIst_0 As Boolean) As String
        Dim strIDs As String = ""
        Dim strWhere As String = ""

        strIDs = GetAllSubStrukIds(parStrukId, False, Nothing)

        ' Adding 0 also matches projects without a structure, giving for example
        ' "([Projekt].[StrukturId] IN (5, 7, 9, 8, 0)) ".
        If parMitStruIdIst_0 Then
            strIDs = strIDs & ", " & "0"
        End If
        If strIDs.Trim <> "" Then
            strWhere = "([Projekt].[StrukturId]" & " IN (" & strIDs & ")) "
        Else
            strWhere = ""
        End If
        Return strWhere
    End Function

End Module
