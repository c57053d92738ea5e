' Shows and edits a project tree in a C1FlexGrid, where each row's UserData is a two-letter kind
' prefix followed by a numeric ID: ST for hierarchy level, PR for project, AU for order, ZA for
' payment, DU for placeholder. Order rows, and in one tree mode also payment rows, are read from
' the project's own database file. They are added the first time a project row whose first child
' is a DU placeholder gets the BeforeCollapse event, and each element is filtered by read
' permission. The positioning helpers find a row by its UserData, expand all its ancestors and
' scroll it to the top. The toolbar handlers create projects or hierarchy levels, call
' fensterNeuaufbau and then reposition, using the field mvarInProjektIdToPositionTo that
' positionToProjekt reads. Typing in the tree column feeds a shared incremental search helper that
' is bound to this grid on Enter and stopped on Leave.
Imports OleDbStandIn
Imports Qualevia.AldeTra.BPCoreLibNET
Imports bp_CreateProjekt
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.BPSearchDialogNET

Partial Public Class frmProjTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm



    ''' <summary>
    ''' Fills a project row on demand. The placeholder child is removed and order rows (AU) are
    ''' added, plus payment rows (ZA) under each order in the payment tree mode. A project row that
    ''' was already filled has no DU child any more, so it is not loaded a second time.
    ''' </summary>
    Private Sub C1FlexGrid1_BeforeCollapse(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid1.BeforeCollapse
        Dim row As Integer

        row = e.Row
        Dim gridRow As C1.Win.C1FlexGrid.Row = Nothing

        ' Indexes outside the data rows (fixed header rows or past the end) skip everything,
        ' including the cursor and redraw reset at the end.
        If row >= C1FlexGrid1.Rows.Fixed AndAlso row <= C1FlexGrid1.Rows.Count - 1 Then
            gridRow = C1FlexGrid1.Rows(row)

            Dim userData As String
            ' Every data row must carry UserData of at least two characters, because the prefix
            ' checks below take Substring(0, 2) without a length test.
            userData = gridRow.UserData.ToString

            Dim HierMitFirma As Boolean = False
            ' Any failure while reading or converting the setting falls back to False. The value
            ' only changes the order label built by get_KoMa_AuftragNodeBez.
            Try
                HierMitFirma = CBool(Bechwin_Eintrag("Objekt.exe", "HierMitFirma", 0))
            Catch ex As Exception
                HierMitFirma = False
            End Try

            ' Checks the order-only tree mode. The payment mode below has its own copy of the same
            ' loading logic.
            If whatKindOfTree = TREE_PROJEKTE_MIT_AUFTRAG Then
                ' Loads only for a project row whose first child is still the DU placeholder. Any
                ' other row leaves the method at once, so Redraw and the cursor are not touched.
                If userData.Substring(0, 2) = "PR" AndAlso Not gridRow.Node.FirstChild Is Nothing _
                    AndAlso gridRow.Node.FirstChild.Row.UserData.ToString.Substring(0, 2) = "DU" Then

                    ' Redraw is switched off and the wait cursor shown while rows are inserted.
                    ' Both are restored only at the end of the method.
                    C1FlexGrid1.Redraw = False
                    Me.Cursor = Cursors.WaitCursor

                    ' The first child of the project row sits directly below it, so row + 1 is the
                    ' DU placeholder confirmed above.
                    C1FlexGrid1.Rows.Remove(row + 1)

                    Dim lIDPro As Integer
                    lIDPro = CInt(userData.Substring(2))
                    Dim tmpPro As New cBaseProjekt
                    tmpPro.ID = lIDPro
                    tmpPro.Laden()
                    ' If the project cannot be loaded (ID not above 0), no children are added, the
                    ' placeholder stays removed, and the row is left without children.
                    If tmpPro.ID > 0 Then
                        ' Each project has its own database file, made from the WinPfad folder,
                        ' the project number and the extension .BP3OB.
                        Dim tmpDBName As String = WinPfad("OBJEKT", False) & tmpPro.ProNr & ".BP3OB"

                        Dim aufDicList As List(Of Hashtable) = Nothing
                        Dim sql As String = ""
                        sql = "SELECT IDAuf, sAufNr, nUntNr, sAufBez, sSuchname "
                        sql &= "FROM tblAuftrag "
                        sql &= "ORDER BY sAufNr, nUntNr "
                        Try
                            ' A missing project file adds no children. Any exception inside this
                            ' block ends loading silently, and the rows added up to that point
                            ' stay in the tree.
                            If UexistNet(tmpDBName, False, False) Then
                                aufDicList = DB.BPDBEngine.SetUpSELECT(tmpDBName, sql)
                                For Each aufDic As Hashtable In aufDicList
                                    Dim idAuf As Integer = CInt(aufDic("IDAUF".ToUpper))
                                    Dim aufNr As String = ""
                                    ' Each text column may be missing or DBNull, and then becomes
                                    ' an empty string so the label and the permission key can
                                    ' still be built.
                                    If Not aufDic("SAUFNR".ToUpper) Is Nothing AndAlso Not IsDBNull(aufDic("SAUFNR".ToUpper)) Then
                                        aufNr = aufDic("SAUFNR".ToUpper).ToString
                                    End If
                                    Dim unterNr As String = ""
                                    If Not aufDic("NUNTNR".ToUpper) Is Nothing AndAlso Not IsDBNull(aufDic("NUNTNR".ToUpper)) Then
                                        unterNr = aufDic("NUNTNR".ToUpper).ToString
                                    End If
                                    Dim aufBez As String = ""
                                    If Not aufDic("SAUFBEZ".ToUpper) Is Nothing AndAlso Not IsDBNull(aufDic("SAUFBEZ".ToUpper)) Then
                                        aufBez = aufDic("SAUFBEZ".ToUpper).ToString
                                    End If
                                    Dim suchName As String = ""
                                    If Not aufDic("SSUCHNAME".ToUpper) Is Nothing AndAlso Not IsDBNull(aufDic("SSUCHNAME".ToUpper)) Then
                                        suchName = aufDic("SSUCHNAME".ToUpper).ToString
                                    End If

                                    ' The permission key joins the OhnePfad result of the database
                                    ' path with order number and sub number. For example, aufNr
                                    ' "100" and unterNr "2" append "__100.2".
                                    Dim elementname As String = OhnePfad(tmpDBName, False) _
                                        & "__" & aufNr & "." & unterNr

                                    ' Orders the user may not read are left out of the tree. In
                                    ' the payment mode this also hides all of that order's
                                    ' payments.
                                    If UserHatLeseBerechtigungFromDic("AU", elementname, Nothing, False) Then
                                        ' Each order is appended as the last child, so the tree
                                        ' keeps the query order by sAufNr, then nUntNr.
                                        Dim newNode As C1.Win.C1FlexGrid.Node = gridRow.Node.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, get_KoMa_AuftragNodeBez(aufNr, unterNr, aufBez, suchName, HierMitFirma))
                                        ' The "AU" prefix plus the order ID lets the other
                                        ' handlers recognise the row kind and find it by UserData.
                                        C1FlexGrid1.Rows(newNode.Row.Index).UserData = "AU" & idAuf
                                        C1FlexGrid1.Rows(newNode.Row.Index).HeightDisplay = _RowDisplayHeight
                                        C1FlexGrid1.SetCellImage(newNode.Row.Index, treeColumnInGrid, ImageList1.Images.Item(6))
                                    End If

                                Next
                            End If
                        Catch ex2 As Exception

                        End Try

                    End If

                Else
                    Exit Sub
                End If
            End If

            ' Payment tree mode. It does the same as the order block above, and for each visible
            ' order it also runs a second query on the same project file.
            If whatKindOfTree = TREE_PROJEKTE_MIT_AUFTRAG_ZAHLUNG Then
                If userData.Substring(0, 2) = "PR" AndAlso Not gridRow.Node.FirstChild Is Nothing _
                    AndAlso gridRow.Node.FirstChild.Row.UserData.ToString.Substring(0, 2) = "DU" Then

                    C1FlexGrid1.Redraw = False
                    Me.Cursor = Cursors.WaitCursor

                    C1FlexGrid1.Rows.Remove(row + 1)

                    Dim lIDPro As Integer
                    lIDPro = CInt(userData.Substring(2))
                    Dim tmpPro As New cBaseProjekt
                    tmpPro.ID = lIDPro
                    tmpPro.Laden()
                    If tmpPro.ID > 0 Then
                        Dim tmpDBName As String = WinPfad("OBJEKT", False) & tmpPro.ProNr & ".BP3OB"

                        Dim aufDicList As List(Of Hashtable) = Nothing
                        Dim sql As String = ""
                        sql = "SELECT IDAuf, sAufNr, nUntNr, sAufBez, sSuchname "
                        sql &= "FROM tblAuftrag "
                        sql &= "ORDER BY sAufNr, nUntNr "
                        Try
                            If UexistNet(tmpDBName, False, False) Then
                                aufDicList = DB.BPDBEngine.SetUpSELECT(tmpDBName, sql)
                                For Each aufDic As Hashtable In aufDicList
                                    Dim idAuf As Integer = CInt(aufDic("IDAUF".ToUpper))
                                    Dim aufNr As String = ""
                                    If Not aufDic("SAUFNR".ToUpper) Is Nothing AndAlso Not IsDBNull(aufDic("SAUFNR".ToUpper)) Then
                                        aufNr = aufDic("SAUFNR".ToUpper).ToString
                                    End If
                                    Dim unterNr As String = ""
                                    If Not aufDic("NUNTNR".ToUpper) Is Nothing AndAlso Not IsDBNull(aufDic("NUNTNR".ToUpper)) Then
                                        unterNr = aufDic("NUNTNR".ToUpper).ToString
                                    End If
                                    Dim aufBez As String = ""
                                    If Not aufDic("SAUFBEZ".ToUpper) Is Nothing AndAlso Not IsDBNull(aufDic("SAUFBEZ".ToUpper)) Then
                                        aufBez = aufDic("SAUFBEZ".ToUpper).ToString
                                    End If
                                    Dim suchName As String = ""
                                    If Not aufDic("SSUCHNAME".ToUpper) Is Nothing AndAlso Not IsDBNull(aufDic("SSUCHNAME".ToUpper)) Then
                                        suchName = aufDic("SSUCHNAME".ToUpper).ToString
                                    End If

                                    Dim elementname As String = OhnePfad(tmpDBName, False) _
                                        & "__" & aufNr & "." & unterNr

                                    If UserHatLeseBerechtigungFromDic("AU", elementname, Nothing, False) Then
                                        Dim newNode As C1.Win.C1FlexGrid.Node = gridRow.Node.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, get_KoMa_AuftragNodeBez(aufNr, unterNr, aufBez, suchName, HierMitFirma))
                                        C1FlexGrid1.Rows(newNode.Row.Index).UserData = "AU" & idAuf
                                        C1FlexGrid1.Rows(newNode.Row.Index).HeightDisplay = _RowDisplayHeight
                                        C1FlexGrid1.SetCellImage(newNode.Row.Index, treeColumnInGrid, ImageList1.Images.Item(6))

                                        Dim zahDicList As List(Of Hashtable) = Nothing
                                        ' Selects only the payments of the current order, ordered
                                        ' by nAZNr. idAuf is an integer, so it is concatenated
                                        ' straight into the SQL.
                                        sql = "SELECT lIDZahl, IdAufZahl, sKZAZ, nAZNr, sAZBez "
                                        sql &= "FROM tblZahlung "
                                        sql &= "WHERE IdAufZahl = " & idAuf & " "
                                        sql &= "ORDER BY nAZNr "

                                        ' There is no null check on the result here. An exception
                                        ' from this query or its loop ends the whole project's
                                        ' loading through the outer Catch.
                                        zahDicList = DB.BPDBEngine.SetUpSELECT(tmpDBName, sql)

                                        For Each zahDic As Hashtable In zahDicList
                                            Dim idZahl As Integer = CInt(zahDic("LIDZAHL".ToUpper))
                                            Dim kzAz As String = ""
                                            If Not zahDic("SKZAZ".ToUpper) Is Nothing AndAlso Not IsDBNull(zahDic("SKZAZ".ToUpper)) Then
                                                kzAz = zahDic("SKZAZ".ToUpper).ToString
                                            End If
                                            Dim nAzNr As String = ""
                                            If Not zahDic("NAZNR".ToUpper) Is Nothing AndAlso Not IsDBNull(zahDic("NAZNR".ToUpper)) Then
                                                nAzNr = zahDic("NAZNR".ToUpper).ToString
                                            End If
                                            Dim azBez As String = ""
                                            If Not zahDic("SAZBEZ".ToUpper) Is Nothing AndAlso Not IsDBNull(zahDic("SAZBEZ".ToUpper)) Then
                                                azBez = zahDic("SAZBEZ".ToUpper).ToString
                                            End If

                                            ' The payment key extends the order key. For example,
                                            ' kzAz "K" and nAzNr "3" append "__K.3".
                                            elementname = OhnePfad(tmpDBName, False) _
                                                & "__" & aufNr & "." & unterNr _
                                                & "__" & kzAz & "." & nAzNr
                                            If UserHatLeseBerechtigungFromDic("ZA", elementname, Nothing, False) Then
                                                ' The payment label is kzAz, a space, nAzNr, three
                                                ' spaces, then azBez. Payment rows get no image and
                                                ' use their own row height.
                                                Dim subNode As C1.Win.C1FlexGrid.Node = newNode.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, kzAz & " " & nAzNr & "   " & azBez)
                                                C1FlexGrid1.Rows(subNode.Row.Index).UserData = "ZA" & idZahl
                                                C1FlexGrid1.Rows(subNode.Row.Index).HeightDisplay = _RowDisplayHeightZA
                                            End If
                                        Next

                                    End If

                                Next
                            End If
                        Catch ex2 As Exception

                        End Try

                    End If

                Else
                    Exit Sub
                End If
            End If

            ' Reached after a successful load, and also when neither tree mode matched or the
            ' project could not be loaded. Either way, the cursor and redraw are reset.
            Me.Cursor = Cursors.Default
            C1FlexGrid1.Redraw = True

        End If

    End Sub

    ''' <summary>
    ''' Sets Expanded to False on the node of every row, leaves included, so that the whole tree
    ''' ends up collapsed.
    ''' </summary>
    Private Sub collapseAll()
        For Each gridRow As C1.Win.C1FlexGrid.Row In C1FlexGrid1.Rows
            gridRow.Node.Expanded = False
        Next
    End Sub

    ''' <summary>
    ''' Selects the project held in mvarInProjektIdToPositionTo, or else the last project returned
    ''' by WriteReadLastProjekt, and makes its row visible.
    ''' </summary>
    Private Sub positionToProjekt()
        Dim i As Integer


        ' A value of 0 means no explicit target was set, so the last project is used instead.
        If mvarInProjektIdToPositionTo = 0 Then
            Dim proNr As String = ""
            WriteReadLastProjekt(proNr, False, "", 0, Date.MinValue)
            ' A value such as "ID_42" gives ID 42 directly. If the part after "ID_" does not
            ' parse, the target falls back to 0 and nothing is selected.
            If proNr.StartsWith("ID_") Then
                If Not Integer.TryParse(proNr.Substring("ID_".Length), mvarInProjektIdToPositionTo) Then
                    mvarInProjektIdToPositionTo = 0
                End If
            Else
                ' Any other value is treated as a project number. The ID is set only if loading
                ' finds the project.
                Dim projekt As New cBaseProjekt
                projekt.ProNr = proNr
                projekt.Laden()
                If projekt.ID > 0 Then
                    mvarInProjektIdToPositionTo = projekt.ID
                End If
            End If
        End If

        ' Targets are located through the "PR" UserData of their row. A project that is not in the
        ' current tree, for example one filtered out, leaves the selection unchanged.
        If mvarInProjektIdToPositionTo > 0 Then
            i = FindRowInUserData(C1FlexGrid1, "PR" & mvarInProjektIdToPositionTo.ToString)

            With C1FlexGrid1
                If i >= .Rows.Fixed AndAlso i <= .Rows.Count - 1 Then
                    Dim gridRow As C1.Win.C1FlexGrid.Row = .Rows(i)
                    Dim node As C1.Win.C1FlexGrid.Node = gridRow.Node
                    .Row = gridRow.Index

                    ' Expands every ancestor up to the root. Otherwise the selected row could sit
                    ' inside a collapsed branch and stay hidden.
                    While Not node.Parent Is Nothing
                        node.Parent.Expanded = True
                        node = node.Parent
                    End While

                    ' Scrolls so that the selected row is the first visible data row.
                    .TopRow = .Row

                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Works like the second half of positionToProjekt, but for any UserData key such as "ST12". A
    ''' key that is not found changes nothing.
    ''' </summary>
    Private Sub positionToNode(parUserData As String)
        Dim i As Integer

        i = FindRowInUserData(C1FlexGrid1, parUserData)

        With C1FlexGrid1
            If i >= .Rows.Fixed AndAlso i <= .Rows.Count - 1 Then
                Dim gridRow As C1.Win.C1FlexGrid.Row = .Rows(i)
                Dim node As C1.Win.C1FlexGrid.Node = gridRow.Node
                .Row = gridRow.Index

                While Not node.Parent Is Nothing
                    node.Parent.Expanded = True
                    node = node.Parent
                End While

                .TopRow = .Row

            End If
        End With
    End Sub


    ''' <summary>
    ''' Creates a project inside the hierarchy level around the current selection, copies the new
    ''' permissions into the permission dictionary, and rebuilds the tree focused on the new
    ''' project.
    ''' </summary>
    Private Sub NeuToolStripButton_Click(sender As Object, e As EventArgs) Handles NeuToolStripButton.Click
        Dim _StrukFilterId As Integer
        _StrukFilterId = getStrukturID()
        ' A structure ID of 0 means no hierarchy level could be found for the selection. The write
        ' check is then skipped, and 0 is passed on to project creation.
        If _StrukFilterId > 0 Then
            If Not UserHatSchreibBerechtigungFromDic("ST", _StrukFilterId.ToString, Nothing) Then
                MsgBox(Trt("Sie haben keine Schreibberechtigung auf diese Hierarchiestruktur."), MsgBoxStyle.OkOnly Or MsgBoxStyle.SystemModal, Trt("Projekt anlegen"))
                Exit Sub
            End If
        End If


        Dim creaProjNet As New bp_CreateProjekt.clsCreaProjClass
        creaProjNet.StrukFilterID = _StrukFilterId
        ' A returned ID of 0 or less counts as cancelled or failed, and the tree is then not
        ' rebuilt.
        Dim newProId As Integer = creaProjNet.CreateProjekt(_StrukFilterId)
        Dim berSet As Boolean
        ' This flag must be read before the object may be released as a COM object on the next
        ' line.
        berSet = creaProjNet.bSetBerechtigungenInDic
        If System.Runtime.InteropServices.Marshal.IsComObject(creaProjNet) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(creaProjNet)
        If newProId > 0 Then
            ' Permissions for the new project number are read with GetBerechtigungen and stored by
            ' SetBerechtigungenInDic. This way the later UserHat...FromDic checks also see the new
            ' project.
            If berSet Then
                Dim proToSetBer As New cBaseProjekt
                proToSetBer.ID = newProId
                proToSetBer.Laden()
                If proToSetBer.ID > 0 Then
                    Dim proNr As String = proToSetBer.ProNr
                    Dim lese As Boolean = False
                    Dim edit As Boolean = False
                    Dim admin As Boolean = False
                    GetBerechtigungen(lLoggedInUserId, "PR", proNr, lese, edit, admin, False)
                    SetBerechtigungenInDic("PR", proNr, lese, edit, admin, Nothing)
                End If
            End If
        End If

        ' Setting the field before the rebuild makes positionToProjekt target the new project ID
        ' instead of the last one used.
        If newProId > 0 Then
            mvarInProjektIdToPositionTo = newProId
            fensterNeuaufbau()
        End If
    End Sub
    ''' <summary>
    ''' Walks up from the selected row to the nearest ST row and returns its ID. It returns 0 if
    ''' there is none, if that level shows the translated "Projektorganisation" label, or if its ID
    ''' is not positive. For example, a project under "ST12" returns 12.
    ''' </summary>
    Private Function getStrukturID() As Integer
        Dim _StrukFilterId As Integer = 0

        With C1FlexGrid1
            If .Row >= .Rows.Fixed AndAlso .Row <= .Rows.Count - 1 Then
                Dim gridRow As C1.Win.C1FlexGrid.Row = .Rows(.Row)

                ' The climb stops at an ST row or at a root node. A root that is not ST fails the
                ' check below and gives 0.
                Do Until gridRow Is Nothing OrElse gridRow.UserData.ToString.Substring(0, 2) = "ST"
                    If gridRow.Node.Parent Is Nothing Then
                        Exit Do
                    End If
                    gridRow = gridRow.Node.Parent.Row
                Loop

                If Not gridRow Is Nothing AndAlso gridRow.UserData.ToString.Substring(0, 2) = "ST" Then
                    If gridRow(treeColumnInGrid).ToString <> Trt("Projektorganisation") Then
                        Dim tmp As Integer = CInt(gridRow.UserData.ToString.Substring(2))
                        If tmp > 0 Then
                            _StrukFilterId = tmp
                        End If
                    End If
                End If

            End If
        End With

        Return _StrukFilterId
    End Function

    ''' <summary>
    ''' Binds the shared search helper to this grid each time it gets focus. The buffer starts empty
    ''' and the helper's timer is running.
    ''' </summary>
    Private Sub C1FlexGrid1_Enter(sender As Object, e As EventArgs) Handles C1FlexGrid1.Enter
        clsSearchInFlex.FlexGrid = C1FlexGrid1
        clsSearchInFlex.ClearBuffer()
        clsSearchInFlex.FromBeginning = False
        clsSearchInFlex.StartTimer()
    End Sub
    Private Sub C1FlexGrid1_Leave(sender As Object, e As EventArgs) Handles C1FlexGrid1.Leave
        clsSearchInFlex.EndTimer()
    End Sub
    ''' <summary>
    ''' Incremental search: typed characters collect in the helper's buffer, and each key press
    ''' selects the next match.
    ''' </summary>
    Private Sub C1FlexGrid1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles C1FlexGrid1.KeyPress
        ' The helper is shared between grids, so it is pointed back at this grid if another grid
        ' took it over.
        If Not clsSearchInFlex.FlexGrid Is Nothing AndAlso clsSearchInFlex.FlexGrid.Name <> "C1FlexGrid1" Then
            clsSearchInFlex.FlexGrid = C1FlexGrid1
        End If

        Dim i As Integer

        With C1FlexGrid1
            ' Only keys typed while the tree column is current are used for searching.
            If .Col = treeColumnInGrid Then
                clsSearchInFlex.Buffer &= e.KeyChar.ToString
                ' The buffer is cleared only once typing has paused for the timer's interval.
                clsSearchInFlex.StartTimer()

                i = clsSearchInFlex.Search(False)
                ' Only a result above 0 is selected. The row is scrolled into view before it
                ' becomes the current row.
                If i > 0 Then
                    Flex_MakeRowVisibleNewGrid(C1FlexGrid1, i)
                    .Row = i
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Gives the grid focus once the form appears. Clearing the selection length stops the filter
    ''' combo's text from showing as selected.
    ''' </summary>
    Private Sub frmProjTree_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        C1FlexGrid1.Focus()
        cmbProFilter.SelectionLength = 0
    End Sub

    Private Sub ToolStripButtonSearch_Click(sender As Object, e As EventArgs) Handles ToolStripButtonSearch.Click
        ' The dialog object is created once and reused, so later clicks get the same instance.
        If _SearchDialog Is Nothing Then
            _SearchDialog = New clsBPSearch
        End If
        _SearchDialog.ShowSearchDialog(Me, C1FlexGrid1, Trt("Projektbaum durchsuchen"), "", "", True, False, True, True, EnumMatchTyp.Enthaelt, 0, False)
    End Sub


    ''' <summary>
    ''' Sets the structure filter field to -1 and then rebuilds the window.
    ''' </summary>
    Private Sub btnDelStrukturfilter_Click(sender As Object, e As EventArgs) Handles btnDelStrukturfilter.Click
        mvarInStrukturIDFilter = -1
        fensterNeuaufbau()
    End Sub

    ''' <summary>
    ''' Inserts a new hierarchy level as a sibling of the selected ST row, either just after it or
    ''' just before it. It gets an LFDNR between its neighbours and is then selected.
    ''' </summary>
    Private Sub ToolStripButtonNeueHierarchie_Click(sender As Object, e As EventArgs) Handles ToolStripButtonNeueHierarchie.Click
        With C1FlexGrid1
            ' Without the PH_STRUKEDIT right, the handler ends here.
            If Not UserHatRechtNET(lLoggedInUserId, "PH_STRUKEDIT", True, Trt("Hierarchien berarbeiten")) Then
                Exit Sub
            End If

            If .Row >= .Rows.Fixed AndAlso .Row <= .Rows.Count - 1 Then
                Dim i As Integer = .Row
                Dim row As C1.Win.C1FlexGrid.Row = .Rows(i)
                Dim node As C1.Win.C1FlexGrid.Node = row.Node
                Dim userData As String = CStr(CType(row, C1.Win.C1FlexGrid.RowCol).UserData)
                If userData Is Nothing Then
                    Exit Sub
                End If

                ' Only hierarchy rows (ST) are accepted as the insert position.
                If userData.Substring(0, 2) <> "ST" Then
                    MsgBox(Trt("Positionieren Sie sich auf eine Hierarchiestufe auf der eingefügt werden soll!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Hinweis"))
                    Exit Sub
                End If

                ' Root-level ST rows are refused, because the new level needs the parent's ID as
                ' its ParentKey. The first data row and any other root row each get their own
                ' message.
                If node.Parent Is Nothing Then
                    If row.Index = .Rows.Fixed Then
                        MsgBox(Trt("Auf Projekthierarchie können nur Unter-Hierarchien erzeugt werden!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Hinweis"))
                        Exit Sub
                    Else
                        MsgBox(Trt("Auf der Hierarchie 'Nicht zugeordnete Projekte' können keine Hierarchien erzeugt werden!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Hinweis"))
                        Exit Sub
                    End If
                End If

                Dim newForm As New frmNeueHierarchie
                newForm.BinNeueHierarchieEinfuegen = True
                newForm.ShowDialog(Me)

                ' This is safe here because root rows were rejected above, so node.Parent exists.
                Dim parentUserData As String = CStr(CType(node.Parent.Row, C1.Win.C1FlexGrid.RowCol).UserData)

                If newForm.OkPressed Then
                    Dim id As Integer = CInt(userData.Substring(2))

                    Dim projStruk As New cBaseProjektverwaltung
                    projStruk.ID = id
                    projStruk.Laden()
                    If projStruk.ID > 0 Then
                        ' Default sort numbers: after the current level it is LFDNR + 1, before it
                        ' it is half the current LFDNR. For example, 3 becomes 4 or 1.5.
                        Dim vorAktuellerEinfuegen As Boolean = newForm.VorAktuellerHierarchieEinfuegen
                        Dim lfdnr As Double = projStruk.LFDNR
                        Dim strukbez As String = newForm.HierarchieBez
                        Dim parentKey As Integer = CInt(parentUserData.Substring(2))
                        Dim tiefe As Short = CShort(node.Level)
                        Dim dblLfdNr As Double = lfdnr + 1
                        If vorAktuellerEinfuegen = True Then
                            dblLfdNr = Math.Round(CDbl(0 + lfdnr) / 2, 6, MidpointRounding.AwayFromZero)
                        End If

                        'Den nächstliegenden freien LFDNR herausfinden
                        Dim sql As String = ""
                        ' Finds the closest sibling under the same parent: the next higher LFDNR,
                        ' or the next lower one when inserting before. Str is used so that the
                        ' decimal point in the SQL is always a period, whatever the culture.
                        sql = "SELECT MIN(LFDNR) AS NEXTLFDNR FROM Projektverwaltung WHERE ParentKey = " & parentKey & " AND LFDNR > " & Str(lfdnr)
                        If vorAktuellerEinfuegen = True Then
                            sql = "SELECT MAX(LFDNR) AS NEXTLFDNR FROM Projektverwaltung WHERE ParentKey = " & parentKey & " AND LFDNR < " & Str(lfdnr)
                        End If
                        Dim reclist As List(Of Hashtable) = Nothing
                        reclist = DB.BPDBEngine.SetUpSELECT((New cBaseProjekt).FullDatabaseName, sql)
                        If Not reclist Is Nothing AndAlso reclist.Count > 0 Then
                            Dim recDic As Hashtable = reclist.Item(0)
                            If Not IsDBNull(recDic.Item("NEXTLFDNR".ToUpper)) Then
                                Dim nextLfdNr As Double = CDbl(recDic.Item("NEXTLFDNR".ToUpper))
                                ' When such a sibling exists, the midpoint between the two is
                                ' used, rounded to 6 decimals. For example, 3 and 4 give 3.5, and
                                ' inserting before 3 with a sibling at 2 gives 2.5.
                                If nextLfdNr > 0 Then
                                    dblLfdNr = Math.Round((lfdnr + nextLfdNr) / 2, 6, MidpointRounding.AwayFromZero)
                                End If
                            End If
                        End If

                        Dim projHierachie As New cBaseProjektverwaltung
                        projHierachie.StrukturBez = strukbez
                        projHierachie.ParentKey = parentKey
                        projHierachie.StrukturTiefe = tiefe
                        projHierachie.LFDNR = dblLfdNr
                        projHierachie.ProjektVorhanden = False
                        projHierachie.Aktualisierung = Date.Now
                        projHierachie.LastUser = lLoggedInUserId

                        ' A level with the same name in this position stops the insert before
                        ' anything is saved.
                        If projHierachie.Exist > 0 Then
                            MsgBox(Trt("Hiererchiebezeichnung schon vorhanden in dieser Stufe.") & vbNewLine &
                                   Trt("Weiteres anlegen nicht möglich"),
                                   MsgBoxStyle.OkOnly Or MsgBoxStyle.SystemModal, Trt("Hinweis"))
                            Exit Sub
                        End If
                        projHierachie.Speichern()

                        Dim userDataToPosTo As String = ""
                        ' An empty key is passed to positionToNode when saving did not yield an
                        ' ID.
                        If projHierachie.ID > 0 Then
                            userDataToPosTo = "ST" & projHierachie.ID.ToString
                        End If

                        ' The window is rebuilt before positioning, so that the new ST row exists
                        ' in the grid when positionToNode searches for it.
                        fensterNeuaufbau()
                        positionToNode(userDataToPosTo)
                    End If

                End If
            End If
        End With
    End Sub
End Class
