' Handles messages from the bp_Runtime post system, opens selection dialogs, and runs the option
' and menu commands of the start form. clsPost_PostReceive routes each message by sender type, sub
' types, message type and tag. Some messages hand data to takeover routines; others refresh the
' project tree or the detail grid. Tree refreshes started by messages run on new threads, and
' fill_tvProjekteUndPos and SetNodeText switch back to the UI thread through Invoke before they
' touch tvProjekte. Settings go through Bechwin_Eintrag and Bechwin_Schreiben under GlobalAppName,
' and several handlers depend on the view flags bIsKostenschaetzungView, bIsZusammenfassungView
' and bIsProjektView.
Imports System.Runtime.InteropServices
Imports Kostenplanung.BpClsNative
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB
Imports bp_Runtime
Imports bp_Databasewrapper.GlobalVariablesAllg
Imports bp_Databasewrapper.GlobalConstants
Imports bp_Databasewrapper.CreateDatabaseOnlyBase
Imports bp_Databasewrapper.ConnectionFunctions

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Removes comparison-project columns from C1FlexGridClassicDetail. An empty argument drops
    ''' every column whose key starts with $GPSCHAETZVGL or $EPPROKENNWERT_AKTUELLE. Otherwise the
    ''' argument is a semicolon-separated list of column keys that are removed directly; for example
    ''' "A;B" removes the columns keyed A and B.
    ''' </summary>
    Private Sub vergleichsProjekteAusblenden(ByRef parGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon As String)

        With C1FlexGridClassicDetail
            If parGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon = "" Then
                ' Walks from the last column down to 0, so removing a column does not shift the
                ' indices that are still to be visited.
                For i As Integer = .Cols - 1 To 0 Step -1
                    Dim strColKey As String = .ColKey(i)
                    If strColKey.StartsWith("$GPSCHAETZVGL") Then
                        .ColumnCollection.Remove(strColKey)
                    End If
                    If strColKey.StartsWith("$EPPROKENNWERT_AKTUELLE") Then
                        .ColumnCollection.Remove(strColKey)
                    End If
                Next
            Else
                ' Each entry is used as a column key exactly as it stands, without trimming.
                Dim arrIDs() As String = parGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon.Split(";"c)
                For Each strColKey_GPSCHAETZVGL As String In arrIDs
                    .ColumnCollection.Remove(strColKey_GPSCHAETZVGL)
                Next

                ' The calculation columns are kept only while bVergleichsprojekteSindEingeblendet
                ' is set.
                If Not bVergleichsprojekteSindEingeblendet Then
                    For i As Integer = .Cols - 1 To 0 Step -1 'Berechnung nach DGM etc. rausnehmen; da die Vergleichsprojekte nicht mehr gefüllt werden
                        Dim strColKey As String = .ColKey(i)
                        If strColKey.StartsWith("$EPPROKENNWERT_AKTUELLE") Then
                            .ColumnCollection.Remove(strColKey)
                        End If
                    Next
                End If

            End If
            ' Called with Nothing arguments to recompute the lower split layout after the set of
            ' columns has changed.
            SplitConHorzUnten_Resize(Nothing, Nothing)

            ' Both averaging flags are stored as -1 for True and 0 for False, the usual VB numeric
            ' form of a Boolean.
            Bechwin_Schreiben(GlobalAppName, "takeMittelwertDerVergleichsprojekte", CInt(IIf(takeMittelwertDerVergleichsprojekte, -1, 0)))
            Bechwin_Schreiben(GlobalAppName, "takeAlsEPDerVergleichsprojekte", CInt(IIf(takeAlsEPDerVergleichsprojekte, -1, 0)))

        End With

    End Sub

    ''' <summary>
    ''' Starts ava.exe from the program folder returned by WinPfad with the arguments "1
    ''' WANT:POSAUSWAHL". It does not wait for the process or read any result from it.
    ''' </summary>
    Private Sub popmnuPositionEinfuegenAVA_Click(sender As Object, e As EventArgs) Handles popmnuPositionEinfuegenAVA.Click
        Dim strProgAVAEXE As String = ""
        Dim strCommandLine As String = ""

        strProgAVAEXE = WinPfad("PROGRAMM", False) & "ava.exe"
        strCommandLine = "1 WANT:POSAUSWAHL"

        If strProgAVAEXE <> "" Then
            ' A missing executable is reported in a system-modal message box that shows the full
            ' path, and nothing is started.
            If Not System.IO.File.Exists(strProgAVAEXE) Then
                MsgBox(Trt("Programm nicht verfügbar!") & vbLf & strProgAVAEXE, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt(GlobalAppName))
            Else
                Dim psi As New System.Diagnostics.ProcessStartInfo(strProgAVAEXE, strCommandLine)
                psi.UseShellExecute = True
                psi.WindowStyle = ProcessWindowStyle.Normal
                System.Diagnostics.Process.Start(psi)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reloads the project tree and reselects the project node named "P" &amp; id. Off the UI
    ''' thread it calls itself again synchronously through the fill_tvProjekteUndPosInvoke delegate
    ''' with the same two arguments.
    ''' </summary>
    Private Sub fill_tvProjekteUndPos(ByVal parProID As Integer, ByVal parVonFremdProg As Boolean)
        If Me.InvokeRequired Then

            Dim d As New fill_tvProjekteUndPosInvoke(AddressOf fill_tvProjekteUndPos)
            Me.Invoke(d, New Object() {parProID, parVonFremdProg})

        Else

            Dim lngProID As Integer = parProID

            ' When parVonFremdProg is True, the passed id is ignored and the project comes from
            ' the current selection. It is the selected node's grandparent in the estimate view,
            ' its parent in the summary view, or the node itself in the project view. The checks
            ' run in sequence, so if several flags are set, the last matching one wins.
            If parVonFremdProg Then
                Dim nodeCurr As TreeNode = Nothing
                If bIsKostenschaetzungView Then
                    nodeCurr = tvProjekte.SelectedNode.Parent.Parent
                End If
                If bIsZusammenfassungView Then
                    nodeCurr = tvProjekte.SelectedNode.Parent
                End If
                If bIsProjektView Then
                    nodeCurr = tvProjekte.SelectedNode
                End If

                ' Node names are a one-letter prefix plus the id, so dropping the first character
                ' yields the id; for example "P42" gives 42 through implicit conversion.
                lngProID = nodeCurr.Name.Substring(1)
            End If

            ' The rebuild discards the previous selection, which is why it is restored right
            ' after.
            fill_tvProjekte("")

            ' The string indexer returns Nothing for an unknown name, which clears the selection.
            ' Any exception is swallowed.
            Try
                tvProjekte.SelectedNode = tvProjekte.Nodes("P" & lngProID)
            Catch ex As Exception
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Thread entry point. Items 1 and 2 of the VB Collection (which is 1-based) are the id and the
    ''' parVonFremdProg flag.
    ''' </summary>
    Private Sub fill_tvProjekteUndPos2(ByVal obj As Object)
        Dim colLokal As Collection = obj
        fill_tvProjekteUndPos(colLokal.Item(1), colLokal.Item(2))
    End Sub

    ''' <summary>
    ''' Thread entry point that passes item 1 of the Collection, the menu item, to fill_MainMenu.
    ''' </summary>
    Private Sub fill_MainMenu2(ByVal obj As Object)
        Dim colLokal As Collection = obj
        fill_MainMenu(colLokal.Item(1))
    End Sub

    ''' <summary>
    ''' Sets the text of the top-level tree node named by item 1 to the text in item 2. Off the UI
    ''' thread it calls itself again through tvProjekte.Invoke.
    ''' </summary>
    Private Sub SetNodeText(ByVal params As Object)
        If tvProjekte.InvokeRequired Then
            Dim d As New MyDelSetNodeText(AddressOf SetNodeText)
            Me.tvProjekte.Invoke(d, New Object() {params})
        Else
            Dim colLokal As Collection = params
            Dim nodeName As String = colLokal.Item(1).ToString
            Dim nodeText As String = colLokal.Item(2).ToString
            Me.tvProjekte.Nodes(nodeName).Text = nodeText
        End If
    End Sub

    ''' <summary>
    ''' Sends the cursor kind as the last argument of a post from module kostenplanung to module
    ''' BPELESTARTER. The sender object is then released right away if it is a COM object, rather
    ''' than waiting for garbage collection.
    ''' </summary>
    Private Sub SetCursorForElementkatalog(ByVal parCursorArt As String)

        Dim clsPostSend As bp_Post = New bp_Post
        With clsPostSend
            .PostSend(enumPOST_SenderType.Modul, "kostenplanung", 0, enumPOST_ReceiverType.Modul, "BPELESTARTER", , , , , , , parCursorArt & "")
        End With
        If clsPostSend IsNot Nothing Then
            If Marshal.IsComObject(clsPostSend) Then Marshal.ReleaseComObject(clsPostSend)
            clsPostSend = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Handles every post message. The checks are independent If blocks, not ElseIf, so one message
    ''' can match several of them. Only the element-detail branch leaves early with Exit Sub.
    ''' bSendBack is ByRef so the handler can report back by setting it.
    ''' </summary>
    Private Sub clsPost_PostReceive(ByRef eSenderType As bp_Runtime.enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As bp_Runtime.enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As bp_Runtime.enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As bp_Runtime.enumCLIP_StorageArea, ByRef bSendBack As Boolean) Handles clsPost.PostReceive

        ' vTag is dereferenced with ToString here and in the blocks below, so every branch assumes
        ' the tag is not Nothing.
        If eSenderType = bp_Runtime.enumPOST_SenderType.Dokument Then
            If sSenderSubType = "LV" Then
                If eReceiverType = bp_Runtime.enumPOST_ReceiverType.Modul Then
                    If sReceiverSubType = "KOSNET" Then
                        If vTag.ToString = "TAKE_POSITIONEN_OLE" Then
                            TakeAVAPositionen()
                        End If
                    End If
                End If
            End If
        End If

        If eSenderType = enumPOST_SenderType.Modul Then
            ' The sender sub type is mapped to the catalogue reference passed on: ELEMENTENET
            ' becomes ELEKAT, and SIRADOSLIVE stays SIRADOSLIVE.
            If (sSenderSubType = "ELEMENTENET") Or (sSenderSubType = "SIRADOSLIVE") Then
                Dim eleKatBezug As String = ""
                If sSenderSubType = "ELEMENTENET" Then eleKatBezug = "ELEKAT"
                If sSenderSubType = "SIRADOSLIVE" Then eleKatBezug = "SIRADOSLIVE"

                If eReceiverType = enumPOST_ReceiverType.Modul Then
                    If sReceiverSubType = "kostenplanung" Then 'Eintritt, EleKat versucht Elementlisteninfos zu bekommen

                        ' An empty tag carries no element data and is ignored.
                        If vTag.ToString <> "" Then

                            ' While the element detail form is visible, it receives the data
                            ' instead of the main form. The handler then ends, so none of the
                            ' later checks run for this message.
                            If Not frmElementDetails Is Nothing AndAlso frmElementDetails.Visible Then
                                frmElementDetails.TakeEleKatNETElementeDetail(vTag.ToString, eleKatBezug)
                                Exit Sub
                            End If

                            TakeEleKatNETElemente(vTag.ToString, eleKatBezug)

                        End If
                    End If
                End If
            End If

            ' After a cost group is created or deleted, the menu built from
            ' mnuKostenschaetzungEigene is rebuilt on a new thread, with the menu item wrapped in
            ' a Collection.
            If sSenderSubType = "bpkogrpcrea" Then
                If eReceiverType = enumPOST_ReceiverType.Modul Then
                    If sReceiverSubType = "kostenplanung" Then
                        If (vTag.ToString = "kgdeleted") Or (vTag.ToString = "kgnew") Then
                            Dim oThread As New System.Threading.Thread(AddressOf fill_MainMenu2)
                            Dim collLokal As New Collection
                            collLokal.Add(mnuKostenschaetzungEigene)
                            oThread.Start(collLokal)
                        End If
                    End If
                End If

            End If
            ' DBDFinished sets the ByRef flag. Only when the current view is the element view is
            ' bSendBack set to answer the sender.
            If vTag.ToString = "TAKE_DBD_ONLINE_DATA" And sReceiverSubType = "KOSTENPLANUNG" Then
                Dim bAktuelleAnsichtIstElemente As Boolean = False
                DBDFinished(bAktuelleAnsichtIstElemente)
                If bAktuelleAnsichtIstElemente Then
                    bSendBack = True
                End If
            End If

        End If

        ' This block does not depend on the sender type, so it is evaluated after the module
        ' branches above have run.
        If eMessageType = enumPOST_MessageType.Config_Changing Then 'Änderungsbenachrichtigung in FremdDB; KOSNET wird benachrichtigt!

            If sSenderSubType = "KOSNET" Then
                ' The receiver type is compared to the raw value 0. Only a receiver sub type whose
                ' text after the KOSNETGUID: prefix equals GlobalAppGUID is handled; messages
                ' addressed to any other GUID are ignored.
                If eReceiverType = 0 Then
                    If sReceiverSubType.StartsWith("KOSNETGUID:") Then
                        If sReceiverSubType.Substring("KOSNETGUID:".Length) = GlobalAppGUID.ToString Then 'Die GUID muss übereinstimmen um fortzufahren

                            ' Reloads the current estimate and recalculates the grid through
                            ' mnuAktualisieren_Click. Errors are swallowed so that a failed
                            ' refresh does not interrupt message handling.
                            Try
                                Dim cKoBKBNetDetailCurr As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                                KoProjektAktuell.KoBKBNetAktuell.Laden()
                                mnuAktualisieren_Click(Nothing, Nothing)
                            Catch ex As Exception

                            End Try

                        End If
                    End If
                End If
            End If

            'Refresh des Projektbaumes bei Einfügen einer Position wenn Projekt geöffnet ist
            If sSenderSubType = "PRO_OCX" Then
                ' sDB_IDList is split on "|". Field 0 is the project id and field 3 is the
                ' database area, while the node id comes from lMessageID. For example,
                ' "12|0|0|Kostenplanung" gives project 12 and area KOSTENPLANUNG.
                If eReceiverType = 0 Then
                    If sReceiverSubType.ToString.ToUpper = "PRJ_TREE" Then
                        If vTag.ToString.ToUpper = "PRO_OCX_SAVED_REFRESH" Then
                            Dim arrDBIDs As String() = sDB_IDList.Split("|"c)
                            Dim bWeitermachenAuswertenNachNeuladen As Boolean = False
                            Dim strDB_Area As String = ""
                            Dim lngIDPOS As Integer = 0
                            ' Split always returns at least one element. A non-numeric or zero
                            ' project id leaves the parsed value at 0, so
                            ' bWeitermachenAuswertenNachNeuladen stays False.
                            If arrDBIDs.Count > 0 Then
                                Dim lngIDPRO As Integer = 0
                                Integer.TryParse(arrDBIDs(0), lngIDPRO)
                                If lngIDPRO <> 0 Then
                                    bWeitermachenAuswertenNachNeuladen = True
                                End If
                            End If
                            If arrDBIDs.Count > 1 Then
                                Dim lngIDZSM As Integer = 0
                                Integer.TryParse(arrDBIDs(1), lngIDZSM)
                                Dim lngIDBKB As Integer = lngIDZSM
                            End If
                            If arrDBIDs.Count > 2 Then
                                Dim lngIDLV As Integer = 0
                                Integer.TryParse(arrDBIDs(2), lngIDLV)
                                Dim lngIDElement As Integer = lngIDLV
                            End If
                            If arrDBIDs.Count > 3 Then
                                ' The area is upper-cased, so the area check below ignores case.
                                strDB_Area = arrDBIDs(3).ToUpper
                            End If
                            lngIDPOS = lMessageID
                            If strDB_Area = "KOSTENPLANUNG" Or strDB_Area = "ELEMENTKALKULATION" Then 'nur die Bereiche auswerten die im frmStart vorkommen. Achtung parStrBereich muss = Modulname im RT sein. Außer Zusammenfassung
                                If bWeitermachenAuswertenNachNeuladen Then
                                    ' The tree is rebuilt with parVonFremdProg False, so the node
                                    ' "P" & lngIDPOS is reselected. The new thread only waits for
                                    ' the Invoke back onto the UI thread.
                                    Dim oThread As New System.Threading.Thread(AddressOf fill_tvProjekteUndPos2)
                                    Dim collLokal As New Collection
                                    collLokal.Add(lngIDPOS)
                                    collLokal.Add(False)
                                    oThread.Start(collLokal)
                                Else
                                    ' Without a project id, only the text of node "P" & lngIDPOS
                                    ' is set to sDB_Source, again from a new thread.
                                    If lngIDPOS > 0 Then
                                        Dim oThread As New System.Threading.Thread(AddressOf SetNodeText)
                                        Dim collLokal As New Collection
                                        collLokal.Add("P" & lngIDPOS)
                                        collLokal.Add(sDB_Source)
                                        oThread.Start(collLokal)
                                    End If
                                    ' viewProjekt runs on the handler's thread right after the
                                    ' worker starts, without waiting for it.
                                    viewProjekt(tvProjekte.SelectedNode)
                                End If
                            Else
                                ' For other areas the same two cases apply, but the rebuild passes
                                ' True, so the project is taken from the current tree selection,
                                ' and no viewProjekt call follows.
                                If bWeitermachenAuswertenNachNeuladen Then
                                    Dim oThread As New System.Threading.Thread(AddressOf fill_tvProjekteUndPos2)
                                    Dim collLokal As New Collection
                                    collLokal.Add(lngIDPOS)
                                    collLokal.Add(True)
                                    oThread.Start(collLokal)
                                Else
                                    Try
                                        If lngIDPOS > 0 Then
                                            Dim oThread As New System.Threading.Thread(AddressOf SetNodeText)
                                            Dim collLokal As New Collection
                                            collLokal.Add("P" & lngIDPOS)
                                            collLokal.Add(sDB_Source)
                                            oThread.Start(collLokal)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Recalculates the current estimate and refills the grid, and does nothing outside the
    ''' estimate view. Both NewCalcAll calls, with the keys GPBUDGET and GPSCHAETZ, run before
    ''' fillFlex, so the grid is filled from the recalculated values.
    ''' </summary>
    Private Sub mnuAktualisieren_Click(sender As Object, e As EventArgs) Handles mnuAktualisieren.Click

        If Not bIsKostenschaetzungView Then
            Exit Sub
        End If
        Try
            ' StartCursorAnimation is paired with EndCursorAnimation in Finally, so the cursor is
            ' reset even after an error. Errors are shown only when bIstEntwicklungNET() returns
            ' True.
            StartCursorAnimation(False)

            Dim strAktKey As String = ""
            ' RowData of the current row holds the key of its detail in KoBKBNetDetailCol; that
            ' detail is passed to fillFlex.
            strAktKey = C1FlexGridClassicDetail.RowData(C1FlexGridClassicDetail.Row)
            Dim cKoBKBNetDetailCurr As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(strAktKey)

            KoProjektAktuell.KoBKBNetAktuell.NewCalcAll("GPBUDGET", True)
            KoProjektAktuell.KoBKBNetAktuell.NewCalcAll("GPSCHAETZ", True)

            fillFlex(True, cKoBKBNetDetailCurr, False)

        Catch ex As Exception
            If bIstEntwicklungNET() Then MsgBox("mnuAktualisieren_Click -> " & ex.Message, MsgBoxStyle.SystemModal, "bIstEntwicklungNET()")
        Finally
            EndCursorAnimation()
        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick projects that have BKB rows and returns the dialog's RetIDs. If the query
    ''' finds nothing, no dialog is shown and an empty string is returned. An empty type or ALLE
    ''' applies no filter; any other type keeps only BKB rows of that NachLBoderDIN value with
    ''' bVergl = 0.
    ''' </summary>
    Private Function projektAuswahlBKBAlt(ByVal parSchaetzTyp As String _
                                        , ByVal parMultiSelect As Boolean) As String

        Dim strRueckgabewert As String = ""
        Dim colOfHashtable As List(Of Hashtable)

        Dim strWhere As String = ""

        Dim cBaseProjektCurr As New cBaseProjekt

        Dim strSELECT As String = ""

        If Not (parSchaetzTyp = "" Or parSchaetzTyp = "ALLE") Then
            ' Single quotes are doubled so the type can sit inside the SQL literal; for example,
            ' O'B becomes 'O''B'.
            strWhere = "WHERE [BKB].[NachLBoderDIN] = '" & parSchaetzTyp.Replace("'", "''") & "' AND bVergl = 0"
        End If


        ' DISTINCT collapses a project with several BKB rows into one entry, ordered by project
        ' number.
        strSELECT = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez FROM [Projekt] INNER JOIN [BKB] ON [BKB].[ProjektID] = [Projekt].[ID] " & strWhere & "ORDER BY [Projekt].[ProNr]"

        colOfHashtable = BPDBEngine.SetUpSELECT(cBaseProjektCurr.FullDatabaseName, strSELECT)

        If colOfHashtable.Count > 0 Then

            Dim frmAuswahlDialog As New frmAuswahl With {
                .typeOfObjects = cBaseProjektCurr.GetType,
                .bWithMultilineSelect = parMultiSelect,
                .CollOfHashtable = colOfHashtable}

            frmAuswahlDialog.ShowDialog()

            strRueckgabewert = frmAuswahlDialog.RetIDs

        End If

        Return strRueckgabewert

    End Function

    ''' <summary>
    ''' Same dialog for projects with at least one Kalkulation row. strWhere stays empty, so no
    ''' filter is applied.
    ''' </summary>
    Private Function projektAuswahlKalkulationAlt(ByVal parMultiSelect As Boolean) As String

        Dim strRueckgabewert As String = ""
        Dim colOfHashtable As List(Of Hashtable)

        Dim strWhere As String = ""

        Dim cBaseProjektCurr As New cBaseProjekt

        Dim strSELECT As String = ""

        strSELECT = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez FROM [Projekt] INNER JOIN [Kalkulation] ON [Kalkulation].[ProjektId] = [Projekt].[ID] " & strWhere & "ORDER BY [Projekt].[ProNr]"

        colOfHashtable = BPDBEngine.SetUpSELECT(cBaseProjektCurr.FullDatabaseName, strSELECT)

        If colOfHashtable.Count > 0 Then

            Dim frmAuswahlDialog As New frmAuswahl With {
                .typeOfObjects = cBaseProjektCurr.GetType,
                .bWithMultilineSelect = parMultiSelect,
                .CollOfHashtable = colOfHashtable}

            frmAuswahlDialog.ShowDialog()

            strRueckgabewert = frmAuswahlDialog.RetIDs

        End If

        Return strRueckgabewert

    End Function

    ''' <summary>
    ''' Lists the Kalkulation rows of one project ordered by KalkNummer. The id is an Integer, so
    ''' only digits are inserted into the SQL.
    ''' </summary>
    Private Function kalkulationAltAuswahl(ByVal parProID As Integer,
                                        ByVal parMultiSelect As Boolean) As String

        Dim strRueckgabewert As String = ""
        Dim colOfHashtable As List(Of Hashtable)

        Dim cBaseKalkulationCurr As New cBaseKalkulation

        Dim strSELECT As String = ""
        strSELECT = "SELECT Id, KalkNummer, Bezeichnung, Datum FROM Kalkulation WHERE Kalkulation.ProjektId = " & parProID.ToString & " ORDER BY KalkNummer"

        colOfHashtable = BPDBEngine.SetUpSELECT(cBaseKalkulationCurr.FullDatabaseName, strSELECT)

        If colOfHashtable.Count > 0 Then

            Dim frmAuswahlDialog As New frmAuswahl With {
                        .typeOfObjects = cBaseKalkulationCurr.GetType,
                        .bWithMultilineSelect = parMultiSelect,
                        .CollOfHashtable = colOfHashtable}

            frmAuswahlDialog.ShowDialog()

            strRueckgabewert = frmAuswahlDialog.RetIDs

        End If

        Return strRueckgabewert

    End Function

    ''' <summary>
    ''' The selected node must be an estimate-type node, whose name starts with X. Its last child is
    ''' selected, and then the normal copy command runs on it.
    ''' </summary>
    Private Sub popmnuLetzteSchaetzungKopieren_Click(sender As Object, e As EventArgs) Handles popmnuLetzteSchaetzungKopieren.Click

        ' Substring(0, 1) needs a selected node with a non-empty name.
        If tvProjekte.SelectedNode.Name.Substring(0, 1) <> "X" Then
            MsgBox(Trt("Keine Schätzungsart aktiv!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Letzte Schätzung kopieren"))
            Exit Sub
        End If
        tvProjekte.SelectedNode = tvProjekte.SelectedNode.LastNode
        mnuKopiereAktSchaetzung_Click(Nothing, Nothing)


    End Sub
    ''' <summary>
    ''' Offers the children of the selected estimate-type node in a single-select dialog and copies
    ''' the chosen one. Each child name is a key into KoBKBNetCol. The objects are keyed "I" &amp;
    ''' ID for the dialog, and after the choice the child named "K" &amp; id is selected.
    ''' </summary>
    Private Sub popmnuSchaetzungKopieren_Click(sender As Object, e As EventArgs) Handles popmnuSchaetzungKopieren.Click
        If tvProjekte.SelectedNode.Name.Substring(0, 1) <> "X" Then
            MsgBox(Trt("Keine Schätzungsart markiert!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Schätzung kopieren"))
            Exit Sub
        End If

        Dim colOfSchaetzungen As New Collection
        For Each nodeCurr As TreeNode In tvProjekte.SelectedNode.Nodes
            Dim strKey As String = nodeCurr.Name
            Dim cKoBKBNetCurr As cKoBKBNet = KoProjektAktuell.KoBKBNetCol.Item(strKey)
            Dim keyToAdd As String = "I" & cKoBKBNetCurr.ID
            colOfSchaetzungen.Add(cKoBKBNetCurr, keyToAdd)
        Next

        If colOfSchaetzungen.Count > 0 Then
            Dim frmAuswahlSchaetzungen As New frmAuswahl With {
                .CollOfSingleDBObjects = colOfSchaetzungen,
                .typeOfObjects = GetType(cKoBKBNet),
                .bWithMultilineSelect = False}
            frmAuswahlSchaetzungen.ShowDialog()
            Dim lngAktBKBNetID As Integer = frmAuswahlSchaetzungen.RetID
            ' A RetID of 0 or less means nothing was chosen, and nothing is copied.
            If lngAktBKBNetID > 0 Then
                tvProjekte.SelectedNode = tvProjekte.SelectedNode.Nodes.Find("K" & lngAktBKBNetID.ToString, False)(0)
                mnuKopiereAktSchaetzung_Click(Nothing, Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Every SplitterMoving event is cancelled, so the user cannot drag this splitter.
    ''' </summary>
    Private Sub SplitConHorzUnten_SplitterMoving(sender As Object, e As SplitterCancelEventArgs) Handles SplitConHorzUnten.SplitterMoving
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Shows the options dialog, then reads the settings back. If the maximum number of recent
    ''' items or the tree's comparison-project setting has changed, it is applied through its
    ''' property, and a change to the latter also reloads the project tree. Missing entries default
    ''' to 10, 0, 0 and -1.
    ''' </summary>
    Private Sub mnuOptAllgOpt_Click(sender As Object, e As EventArgs) Handles mnuOptAllgOpt.Click

        Dim frmOptionenDialog As New frmOptionen
        frmOptionenDialog.chkNumerischeEingabehilfe.Checked = bShowNumericEditor
        frmOptionenDialog.ShowDialog()

        Dim maxLAAnzINI As Integer
        maxLAAnzINI = Bechwin_Eintrag(GlobalAppName, "MaxLASTFIVEAnz", "10")
        If _maxLetzteArbeiten <> maxLAAnzINI Then
            MaxLetzteArbeiten = maxLAAnzINI
        End If

        Dim bVergl As Boolean
        ' The stored value is converted to Boolean, so 0 gives False and any other number gives
        ' True.
        bVergl = Bechwin_Eintrag(GlobalAppName, "ShowVergleichsprojekte", 0)
        If bVergl <> ShowVergleichsprojekteImTVProjekt Then
            ShowVergleichsprojekteImTVProjekt = bVergl
            mnuAktualisierenProjektbaum_Click(Nothing, Nothing)
        End If

        ' These two settings are assigned on every close without a change check. The first writes
        ' the underscore field directly instead of going through a property.
        _EPAnpassenBeiEingabeGPSCHAETZ = Bechwin_Eintrag(GlobalAppName, "EPAnpassenBeiEingabeGPSCHAETZ", 0)

        AktuelleZeileHervorheben = Bechwin_Eintrag(GlobalAppName, "AktuelleZeileHervorheben", -1)

    End Sub

    ''' <summary>
    ''' The dialog edits C1FlexGridClassicDetail directly through QuellFlex. The column setup is
    ''' saved afterwards whether or not the dialog was confirmed.
    ''' </summary>
    Private Sub mnuOptDatenfelderEinstellen_Click(sender As Object, e As EventArgs) Handles mnuOptDatenfelderEinstellen.Click


        Dim frmDatenfelderEinstellenDialog As New frmDatenfelderEinstellen

        frmDatenfelderEinstellenDialog.QuellFlex = C1FlexGridClassicDetail
        frmDatenfelderEinstellenDialog.ShowDialog()

        SaveSetting_C1FlexGridClassicDetailSpalten()

    End Sub

    ''' <summary>
    ''' Flips bShowClassicStyle and applies the layout for the new value.
    ''' </summary>
    Private Sub TestRABIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestRAToolStripMenuItem.Click
        bShowClassicStyle = Not bShowClassicStyle
        changeStyle(bShowClassicStyle)

    End Sub
    ''' <summary>
    ''' Switches the form to the ribbon layout. It hides the classic menu, toolbar and status bar,
    ''' shows the ribbon and its status bar, and places SplitConMain by hand. Nothing is done while
    ''' the form is minimized.
    ''' </summary>
    Private Sub changeStyle(ByVal parClassic As Boolean)

        If Me.WindowState <> FormWindowState.Minimized Then
            MainMenu.Visible = False
            ToolBar.Visible = False
            StatusBar.Visible = False
            C1Ribbon1.Visible = True
            C1StatusBar.Visible = True

            Me.VisualStyle = getVisualStyleFromINI

            ' Docking is turned off so that Top and Height can be set explicitly, and the
            ' four-sided anchor keeps the container following later resizes. For example, client
            ' height 800, ribbon 150 and status bar 25 give a height of 625.
            SplitConMain.Dock = DockStyle.None
            SplitConMain.Top = C1Ribbon1.Top + C1Ribbon1.Height
            SplitConMain.Left = 0
            SplitConMain.Width = Me.ClientSize.Width
            SplitConMain.Height = (Me.ClientSize.Height - C1Ribbon1.Height - C1StatusBar.Height)
            SplitConMain.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

            Dim AktuelleBreiteObenLinks As Integer = 1
            ' A splitter distance of 1 pixel collapses the left panel almost completely.
            SplitConMain.SplitterDistance = AktuelleBreiteObenLinks

            ' Any error while setting the heading label colours is swallowed.
            Try
                lblUeberschriftGridDetail.BackColor = colorUeberschriftenLabelGridsBackColor
                lblUeberschriftGridDetail.ForeColor = colorUeberschriftenLabelGridsForeColor
                lblUeberschriftGridNachDINNR.BackColor = colorUeberschriftenLabelGridsBackColor
                lblUeberschriftGridNachDINNR.ForeColor = colorUeberschriftenLabelGridsForeColor
                lblUeberschriftGridVgl.BackColor = colorUeberschriftenLabelGridsBackColor
                lblUeberschriftGridVgl.ForeColor = colorUeberschriftenLabelGridsForeColor
                lblUeberschriftGridBudgetBuffer.BackColor = colorUeberschriftenLabelGridsBackColor
                lblUeberschriftGridBudgetBuffer.ForeColor = colorUeberschriftenLabelGridsForeColor
            Catch ex As Exception

            End Try


        End If

    End Sub

    Private Function getVisualStyleFromINI() As C1.Win.C1Ribbon.VisualStyle
        getVisualStyleFromINI = 0
    End Function

    Private Sub setVisualStyleInINI()

    End Sub

    Private Sub mnuAusSAP_Click(sender As Object, e As EventArgs) Handles mnuAusSAP.Click
        SAPImportZenvivo()
    End Sub

    ''' <summary>
    ''' Stores the number of frozen columns as text each time the user freezes columns.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_AfterFreezeColumn(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicDetail.AfterFreezeColumn
        Bechwin_Schreiben(GlobalAppName, "C1FlexGridClassicDetailFrozenCols", C1FlexGridClassicDetail.FrozenCols.ToString)
    End Sub

    ''' <summary>
    ''' The first activation after loading only clears locFromLoad and sets locFirstUserAction.
    ''' Later activations bring the form to the front through SetTopMost, unless IsDesignNET()
    ''' returns True.
    ''' </summary>
    Private Sub frmStart_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        If locFromLoad Then
            locFromLoad = False
            locFirstUserAction = True
            Exit Sub
        End If
        If Not IsDesignNET() Then
            SetTopMost(0)
        End If
    End Sub

    ''' <summary>
    ''' Setting TopMost and then clearing it brings the form to the front without leaving it above
    ''' other windows. With n &gt; 0, TopMost is set again every 10 ms, n times, while DoEvents
    ''' pumps messages; with 0, as called from Activated, the loop body does not run.
    ''' </summary>
    Private Sub SetTopMost(ByVal parDo10msXtimes As Integer)
        Me.TopMost = True
        For i As Integer = 1 To parDo10msXtimes
            System.Threading.Thread.Sleep(10)
            Me.TopMost = True
            System.Windows.Forms.Application.DoEvents()
        Next
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Only a Yes answer resets; No and Cancel do nothing. The stored column layout is cleared, and
    ''' in the estimate view the grid is rebuilt with init_Flex, refilled with the current detail,
    ''' and the stored current view is cleared.
    ''' </summary>
    Private Sub mnuAufStandardZuruecksetzen_Click(sender As Object, e As EventArgs) Handles mnuAufStandardZuruecksetzen.Click
        If MsgBox(Trt("Sollen die Spalteneinstellungen auf Standard zurückgesetzt werden?"), _
                  CType(MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, MsgBoxStyle), Trt("Spalten zurücksetzen")) = MsgBoxResult.Yes Then
            Bechwin_Schreiben(GlobalAppName, "C1FlexGridClassicDetailSpalten", "")
            If bIsKostenschaetzungView Then
                Dim cKoBKBNetDetailCurr As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                init_Flex()
                fillFlex(False, cKoBKBNetDetailCurr, True)
                Bechwin_Schreiben(GlobalAppName, "AktuelleAnsicht", "")
            End If
        End If
    End Sub


End Class
