' Fills two views of the same data, the TreeAuswahl tree and the C1FlexGrid1 grid, with projects
' and the LVs under each project. The data comes from one joined SELECT over Projekt and LVHeader.
' The rows are walked in project-number order, and a project row is emitted whenever the project
' number changes. Each project and each LV is shown only if UserHatLeseBerechtigungFromDic grants
' the read right. getLVImage picks each LV's grid icon from its status, RP_SZ and ProKosTyp. The
' second builder first calls fill_Struktur and then hangs projects under matching structure rows
' in the grid; the first builder keeps the grid flat at two levels.
Imports BPStrukturIdReturn
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon

Partial Public Class frmProjTree
    Inherits C1RibbonForm

#Region "Tree Build"

    ''' <summary>
    ''' Builds the tree and grid with projects at level 0 and their LVs at level 1, with no
    ''' structure rows. parStartMenuKonst chooses the status filter: 3400 or 3500 keeps LVs with
    ''' status above 1, 3600 keeps those above 2, and any other value applies no status filter.
    ''' </summary>
    Private Sub buildTree_ProjekteMitLVsOnly(parStartMenuKonst As Integer)
        ' Both flags stay False in this method, so every permitted row is added to both
        ' TreeAuswahl and C1FlexGrid1.
        Dim addProjectName As Boolean = False
        Dim addLVName As Boolean = False

        Dim standardBaseProjekt As New cBaseProjekt
        Dim myBaseProjekt As cBaseProjekt
        Dim sList As List(Of Hashtable) = Nothing

        ' Each column gets an upper-case alias, and those aliases are the keys used to read each
        ' row Hashtable below. WHERE (1 = 1) lets every later condition start with AND.
        Dim mySelect As String = "SELECT Projekt.ID AS PROJEKTID, Projekt.ProNr AS PROJEKTNR, Projekt.Probez AS PROJEKTBEZ, Projekt.StrukturID AS PROJEKTSTRUKTURID, Projekt.IsRVProj AS PROJEKTISRVPROJ, " & _
            "LVHeader.ProKosTyp AS LVHEADERPROKOSTYP, LVHeader.ProjektID AS LVHEADERPROJEKTID, LVHeader.ID AS LVHEADERID, LVHeader.LVNr AS LVHEADERLVNR, LVHeader.LVBezeichnung AS LVHEADERLVBEZEICHNUNG," & _
            " LVHeader.LVStatus AS LVHEADERLVSTATUS, LVHeader.RP_SZ AS LVHEADERRP_SZ " & _
            "FROM Projekt " & _
            "INNER JOIN LVHeader ON LVHeader.ProjektID = Projekt.ID " & _
            "WHERE (1 = 1) "

        If parStartMenuKonst = 3400 OrElse parStartMenuKonst = 3500 Then
            mySelect = mySelect & "AND (LVHeader.LVStatus > 1) "
        End If

        If parStartMenuKonst = 3600 Then
            mySelect = mySelect & "AND (LVHeader.LVStatus > 2) "
        End If

        ' The text from wHEREvonVars is placed between the status filters and ORDER BY, so it must
        ' be a fragment that is valid in that position.
        mySelect = mySelect & wHEREvonVars()
        ' Ordering by ProNr is required: the loop detects a new project only by comparing with the
        ' previous row's number, so one project's rows must be adjacent, or the project would get
        ' several nodes.
        mySelect = mySelect & "ORDER BY Projekt.ProNr, LVHeader.LVNr "

        Try
            myBaseProjekt = standardBaseProjekt
            ' Returns one Hashtable per joined row, so a project with three LVs appears in three
            ' consecutive rows.
            sList = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(myBaseProjekt.FullDatabaseName, mySelect)

            Dim lastProNr As String = ""
            Dim projectShown As Boolean = False
            For Each sHash As Hashtable In sList

                ' True on the first row of each project. It is also true on later rows of a
                ' project whose read right was denied, as long as lastProNr has not yet been set
                ' to that project.
                If lastProNr <> sHash("PROJEKTNR".ToUpper()).ToString Then

                    Dim userNeedsRightToSeeItem As Boolean
                    Dim pathBool As Boolean = False
                    Dim pathAdd As String = sHash("PROJEKTNR".ToUpper()).ToString
                    ' projectShown holds the result for the current project and gates every LV
                    ' added until the project number changes again.
                    userNeedsRightToSeeItem = modUserVerwLoginNET.UserHatLeseBerechtigungFromDic("PR", pathAdd, Nothing, pathBool)
                    projectShown = userNeedsRightToSeeItem

                    If userNeedsRightToSeeItem = True Then

                        Dim actProID As Integer = sHash("PROJEKTID".ToUpper())
                        Dim actProNr As String = sHash("PROJEKTNR".ToUpper()).ToString
                        Dim actProBez As String = ""
                        If Not IsDBNull(sHash("PROJEKTBEZ".ToUpper())) AndAlso Not sHash("PROJEKTBEZ".ToUpper()) Is Nothing Then
                            actProBez = sHash("PROJEKTBEZ".ToUpper()).ToString
                        End If
                        If Not IsDBNull(sHash("LVHEADERLVNR".ToUpper())) AndAlso Not sHash("LVHEADERLVNR".ToUpper()) Is Nothing Then
                            Dim actLVNr As String = sHash("LVHEADERLVNR".ToUpper()).ToString
                        End If

                        If addProjectName = False Then
                            ' The key and Tag "PR" plus the ID (e.g. "PR42") identify the node.
                            ' Image 4 is shown normally and image 3 when the node is selected.
                            Dim myNode As TreeNode = TreeAuswahl.Nodes.Add("PR" & actProID, actProNr & "   " & actProBez, 4, 3)
                            myNode.Tag = "PR" & CStr(actProID)
                        End If

                        If addLVName = False Then
                            ' Appends a level-0 grid row, and the following lines fill the last
                            ' row. The caption format "ProNr   ProBez" matches the tree node's
                            ' text.
                            C1FlexGrid1.Rows.AddNode(0)
                            C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = actProNr & "   " & actProBez
                            C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & CStr(actProID)
                            C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(4))
                        End If

                        ' lastProNr changes here only when the project is permitted. A denied
                        ' project is therefore re-checked on its next row unless the LV branch
                        ' below updates lastProNr.
                        lastProNr = actProNr
                    End If

                End If

                'jetzt LVs
                Dim userNeedsRightToSeeItem1 As Boolean
                Dim pathBool1 As Boolean = False
                ' The LV permission path joins the project and LV numbers, e.g. ProNr "P1" and
                ' LVNr "07" give "P1__07.BP3LV".
                Dim pathAdd1 As String = sHash("PROJEKTNR".ToUpper()).ToString & "__" & sHash("LVHEADERLVNR".ToUpper()).ToString & ".BP3LV"
                userNeedsRightToSeeItem1 = modUserVerwLoginNET.UserHatLeseBerechtigungFromDic("LV", pathAdd1, Nothing, pathBool1)

                If userNeedsRightToSeeItem1 = True Then

                    Dim actProID1 As Integer = sHash("PROJEKTID".ToUpper())
                    Dim actProNr1 As String = sHash("PROJEKTNR".ToUpper()).ToString
                    Dim actProBez1 As String = ""
                    If Not IsDBNull(sHash("PROJEKTBEZ".ToUpper())) AndAlso Not sHash("PROJEKTBEZ".ToUpper()) Is Nothing Then
                        actProBez1 = sHash("PROJEKTBEZ".ToUpper()).ToString
                    End If
                    Dim actLVNr As String = ""
                    If Not IsDBNull(sHash("LVHEADERLVNR".ToUpper())) AndAlso Not sHash("LVHEADERLVNR".ToUpper()) Is Nothing Then
                        actLVNr = sHash("LVHEADERLVNR".ToUpper()).ToString
                    End If

                    Dim actLVBez As String = ""
                    If Not IsDBNull(sHash("LVHEADERLVBEZEICHNUNG".ToUpper())) AndAlso Not sHash("LVHEADERLVBEZEICHNUNG".ToUpper()) Is Nothing Then
                        actLVBez = sHash("LVHEADERLVBEZEICHNUNG".ToUpper()).ToString
                    End If
                    Dim actLVID As Integer = sHash("LVHEADERID".ToUpper())
                    Dim actLVStatus As Short = 1
                    ' Missing or non-positive values fall back to status 1, RP_SZ 0 and ProKosTyp
                    ' 0, which map to getLVImage's default icon unless another field changes it.
                    If Not IsDBNull(sHash("LVHEADERLVSTATUS".ToUpper())) AndAlso sHash("LVHEADERLVSTATUS".ToUpper()) > 0 Then
                        actLVStatus = sHash("LVHEADERLVSTATUS".ToUpper())
                    End If
                    Dim actRP_SZ As Integer = 0
                    If Not IsDBNull(sHash("LVHEADERRP_SZ".ToUpper())) AndAlso sHash("LVHEADERRP_SZ".ToUpper()) > 0 Then
                        actRP_SZ = sHash("LVHEADERRP_SZ".ToUpper())
                    End If
                    Dim actProKosTyp As Short = 0
                    If Not IsDBNull(sHash("LVHEADERPROKOSTYP".ToUpper())) AndAlso sHash("LVHEADERPROKOSTYP".ToUpper()) > 0 Then
                        actProKosTyp = sHash("LVHEADERPROKOSTYP".ToUpper())
                    End If

                    ' An LV is attached only when its project is shown. Nodes(Count - 1) is then
                    ' the node just added for this project, because every permitted project change
                    ' appends exactly one root node.
                    If addProjectName = False AndAlso projectShown Then
                        Dim myNode1 As TreeNode = TreeAuswahl.Nodes(TreeAuswahl.Nodes.Count - 1).Nodes.Add("LV" & actLVID, actLVNr & "   " & actLVBez, 6, 5)
                        myNode1.Tag = "LV" & CStr(actLVID)
                    End If

                    If addLVName = False AndAlso projectShown Then
                        ' AddNode(1) appends a level-1 row, which becomes a child of the most
                        ' recent level-0 project row.
                        C1FlexGrid1.Rows.AddNode(1)
                        C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = actLVNr & "   " & actLVBez
                        C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "LV" & CStr(actLVID)
                        Dim myImg As Image = getLVImage(actLVStatus, actRP_SZ, actProKosTyp)
                        C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, myImg)
                    End If

                    ' This runs for a permitted LV even when its project was denied. Later rows of
                    ' that project then skip the project check, and projectShown stays False for
                    ' them.
                    lastProNr = actProNr1

                End If

            Next

        Catch ex As Exception
            ' Any failure shows only the message. Nodes and rows added before the failure stay in
            ' both views.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same query, filters and permission checks as buildTree_ProjekteMitLVsOnly. In the grid,
    ''' however, each project is placed as the last child of the structure row named by its
    ''' StrukturID, and its LVs go beneath it. TreeAuswahl is still filled flat, with projects at
    ''' the root.
    ''' </summary>
    Private Sub buildTree_ProjekteMitLVs(parStartMenuKonst As Integer)
        Dim addProjectName As Boolean = False
        Dim addLVName As Boolean = False
        Dim lastStruktureRow As Integer = 0

        Dim standardBaseProjekt As New cBaseProjekt
        Dim myBaseProjekt As cBaseProjekt
        Dim sList As List(Of Hashtable) = Nothing

        Dim mySelect As String = "SELECT Projekt.ID AS PROJEKTID, Projekt.ProNr AS PROJEKTNR, Projekt.Probez AS PROJEKTBEZ, Projekt.StrukturID AS PROJEKTSTRUKTURID, Projekt.IsRVProj AS PROJEKTISRVPROJ, " & _
            "LVHeader.ProKosTyp AS LVHEADERPROKOSTYP, LVHeader.ProjektID AS LVHEADERPROJEKTID, LVHeader.ID AS LVHEADERID, LVHeader.LVNr AS LVHEADERLVNR, LVHeader.LVBezeichnung AS LVHEADERLVBEZEICHNUNG," & _
            " LVHeader.LVStatus AS LVHEADERLVSTATUS, LVHeader.RP_SZ AS LVHEADERRP_SZ " & _
            "FROM Projekt " & _
            "INNER JOIN LVHeader ON LVHeader.ProjektID = Projekt.ID " & _
            "WHERE (1 = 1) "

        If parStartMenuKonst = 3400 OrElse parStartMenuKonst = 3500 Then
            mySelect = mySelect & "AND (LVHeader.LVStatus > 1) "
        End If

        If parStartMenuKonst = 3600 Then
            mySelect = mySelect & "AND (LVHeader.LVStatus > 2) "
        End If

        mySelect = mySelect & wHEREvonVars()
        mySelect = mySelect & "ORDER BY Projekt.ProNr, LVHeader.LVNr "

        Try
            ' fill_Struktur must run before the loop, because the loop looks up rows whose
            ' UserData is "ST" plus an ID.
            fill_Struktur(False)

            myBaseProjekt = standardBaseProjekt
            sList = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(myBaseProjekt.FullDatabaseName, mySelect)

            Dim lastProNr As String = ""
            Dim projectShown As Boolean = False
            For Each sHash As Hashtable In sList

                If lastProNr <> sHash("PROJEKTNR".ToUpper()).ToString Then

                    Dim userNeedsRightToSeeItem As Boolean
                    Dim pathBool As Boolean = False
                    Dim pathAdd As String = sHash("PROJEKTNR".ToUpper()).ToString
                    userNeedsRightToSeeItem = modUserVerwLoginNET.UserHatLeseBerechtigungFromDic("PR", pathAdd, Nothing, pathBool)
                    projectShown = userNeedsRightToSeeItem

                    If userNeedsRightToSeeItem = True Then

                        Dim actProID As Integer = sHash("PROJEKTID".ToUpper())
                        Dim actProNr As String = sHash("PROJEKTNR".ToUpper()).ToString
                        Dim actProBez As String = ""
                        If Not IsDBNull(sHash("PROJEKTBEZ".ToUpper())) AndAlso Not sHash("PROJEKTBEZ".ToUpper()) Is Nothing Then
                            actProBez = sHash("PROJEKTBEZ".ToUpper()).ToString
                        End If
                        If Not IsDBNull(sHash("LVHEADERLVNR".ToUpper())) AndAlso Not sHash("LVHEADERLVNR".ToUpper()) Is Nothing Then
                            Dim actLVNr As String = sHash("LVHEADERLVNR".ToUpper()).ToString
                        End If
                        Dim actStruktureID As Integer = 0
                        ' A missing or non-positive StrukturID stays 0, so the project goes under
                        ' the "ST-1" row.
                        If Not IsDBNull(sHash("PROJEKTSTRUKTURID".ToUpper())) AndAlso sHash("PROJEKTSTRUKTURID".ToUpper()) > 0 Then
                            actStruktureID = sHash("PROJEKTSTRUKTURID".ToUpper())
                        End If


                        If addProjectName = False Then
                            Dim myNode As TreeNode = TreeAuswahl.Nodes.Add("PR" & actProID, actProNr & "   " & actProBez, 4, 3)
                            myNode.Tag = "PR" & CStr(actProID)
                        End If

                        If addLVName = False Then
                            ' The "ST-1" row is the default parent. It is replaced below only when
                            ' a row for the project's own StrukturID is found.
                            Dim zeilenNr = FindRowInUserData(C1FlexGrid1, "ST-1")
                            Dim ZeilenIndex As C1.Win.C1FlexGrid.Row = C1FlexGrid1.Rows(zeilenNr)

                            If actStruktureID > 0 Then
                                Dim zeilenNrStrutIDnode = FindRowInUserData(C1FlexGrid1, "ST" & actStruktureID.ToString)
                                Dim ZeilenIndexStrutIDnode As C1.Win.C1FlexGrid.Row = Nothing
                                ' The lookup result is used only if it is a scrollable row index
                                ' (not a fixed header row and within Count). Otherwise the default
                                ' parent is kept, e.g. a StrukturID of 9 with no "ST9" row falls
                                ' back to "ST-1".
                                If zeilenNrStrutIDnode >= C1FlexGrid1.Rows.Fixed AndAlso zeilenNrStrutIDnode <= C1FlexGrid1.Rows.Count - 1 Then
                                    ZeilenIndexStrutIDnode = C1FlexGrid1.Rows(zeilenNrStrutIDnode)
                                End If
                                If Not ZeilenIndexStrutIDnode Is Nothing Then
                                    ZeilenIndex = ZeilenIndexStrutIDnode
                                End If
                            End If

                            If ZeilenIndex Is Nothing Then
                                C1FlexGrid1.Rows.AddNode(0)
                                C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = actProNr & "   " & actProBez
                                C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & CStr(actProID)
                                C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(4))
                                lastStruktureRow = C1FlexGrid1.Rows.Count - 1
                            Else
                                ' LastChild appends the project after any earlier projects of the
                                ' same structure, so projects under one structure keep the ProNr
                                ' order of the query.
                                Dim ZeilenIndexStrut As C1.Win.C1FlexGrid.Node = ZeilenIndex.Node.AddNode(NodeTypeEnum.LastChild, actProNr & "   " & actProBez)
                                ZeilenIndexStrut.Row.UserData = "PR" & CStr(actProID)
                                C1FlexGrid1.SetCellImage(ZeilenIndexStrut.Row.Index, treeColumnInGrid, ImageList1.Images(4))
                                ' lastStruktureRow is read by the LV branch below to find this
                                ' project's row.
                                lastStruktureRow = ZeilenIndexStrut.Row.Index
                            End If

                        End If

                        lastProNr = actProNr
                    End If

                End If

                'jetzt LVs
                Dim userNeedsRightToSeeItem1 As Boolean
                Dim pathBool1 As Boolean = False
                Dim pathAdd1 As String = sHash("PROJEKTNR".ToUpper()).ToString & "__" & sHash("LVHEADERLVNR".ToUpper()).ToString & ".BP3LV"
                userNeedsRightToSeeItem1 = modUserVerwLoginNET.UserHatLeseBerechtigungFromDic("LV", pathAdd1, Nothing, pathBool1)

                If userNeedsRightToSeeItem1 = True Then

                    Dim actProID1 As Integer = sHash("PROJEKTID".ToUpper())
                    Dim actProNr1 As String = sHash("PROJEKTNR".ToUpper()).ToString
                    Dim actProBez1 As String = ""
                    If Not IsDBNull(sHash("PROJEKTBEZ".ToUpper())) AndAlso Not sHash("PROJEKTBEZ".ToUpper()) Is Nothing Then
                        actProBez1 = sHash("PROJEKTBEZ".ToUpper()).ToString
                    End If
                    Dim actLVNr As String = ""
                    If Not IsDBNull(sHash("LVHEADERLVNR".ToUpper())) AndAlso Not sHash("LVHEADERLVNR".ToUpper()) Is Nothing Then
                        actLVNr = sHash("LVHEADERLVNR".ToUpper()).ToString
                    End If

                    Dim actLVBez As String = ""
                    If Not IsDBNull(sHash("LVHEADERLVBEZEICHNUNG".ToUpper())) AndAlso Not sHash("LVHEADERLVBEZEICHNUNG".ToUpper()) Is Nothing Then
                        actLVBez = sHash("LVHEADERLVBEZEICHNUNG".ToUpper()).ToString
                    End If
                    Dim actLVID As Integer = sHash("LVHEADERID".ToUpper())
                    Dim actLVStatus As Short = 1
                    If Not IsDBNull(sHash("LVHEADERLVSTATUS".ToUpper())) AndAlso sHash("LVHEADERLVSTATUS".ToUpper()) > 0 Then
                        actLVStatus = sHash("LVHEADERLVSTATUS".ToUpper())
                    End If
                    Dim actRP_SZ As Integer = 0
                    If Not IsDBNull(sHash("LVHEADERRP_SZ".ToUpper())) AndAlso sHash("LVHEADERRP_SZ".ToUpper()) > 0 Then
                        actRP_SZ = sHash("LVHEADERRP_SZ".ToUpper())
                    End If
                    Dim actProKosTyp As Short = 0
                    If Not IsDBNull(sHash("LVHEADERPROKOSTYP".ToUpper())) AndAlso sHash("LVHEADERPROKOSTYP".ToUpper()) > 0 Then
                        actProKosTyp = sHash("LVHEADERPROKOSTYP".ToUpper())
                    End If

                    If addProjectName = False AndAlso projectShown Then
                        Dim myNode1 As TreeNode = TreeAuswahl.Nodes(TreeAuswahl.Nodes.Count - 1).Nodes.Add("LV" & actLVID, actLVNr & "   " & actLVBez, 6, 5)
                        myNode1.Tag = "LV" & CStr(actLVID)
                    End If

                    If addLVName = False AndAlso projectShown Then

                        ' LVs are inserted after the project row as its last children, so the
                        ' project row's index does not shift while its own LVs are added. For
                        ' example, a project at row 5 receives LVs at rows 6, 7 and so on, and
                        ' lastStruktureRow stays 5.
                        Dim zeileIndex As Integer = lastStruktureRow
                        ' lastStruktureRow is set for every added project row. It starts at 0.
                        Dim ZeilenIndexStrut As C1.Win.C1FlexGrid.Node = C1FlexGrid1.Rows(zeileIndex).Node.AddNode(NodeTypeEnum.LastChild, actLVNr & "   " & actLVBez)
                        C1FlexGrid1.Rows(ZeilenIndexStrut.Row.Index).UserData = "LV" & CStr(actLVID)
                        Dim myImg As Image = getLVImage(actLVStatus, actRP_SZ, actProKosTyp)
                        C1FlexGrid1.SetCellImage(ZeilenIndexStrut.Row.Index, treeColumnInGrid, myImg)

                    End If

                    lastProNr = actProNr1

                End If

            Next

            ' Called only after every row has been placed, so it sees the grid's final structure.
            DeleteEmptyStruktures()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Maps an LV's data to an ImageList1 index: 6 by default, 8 for status 2, and 10 for status 3,
    ''' or 12 for status 3 with a non-zero RP_SZ.
    ''' </summary>
    Private Function getLVImage(parLVStatus As Short, parRP_SZ As Integer, parProKosTyp As Short) As Image
        Dim returnValue As Image = ImageList1.Images(6)
        Dim imageIndex As Integer = 6

        If parLVStatus = 2 Then imageIndex = 8
        If parLVStatus = 3 Then
            imageIndex = 10
            If parRP_SZ <> 0 Then imageIndex = 12
        End If
        ' ProKosTyp 1 overrides every status rule. For example, status 3 with RP_SZ 5 gives 12,
        ' but 14 once ProKosTyp is 1.
        If parProKosTyp = 1 Then imageIndex = 14
        ' If the index does not exist in ImageList1, the exception is swallowed and the image at
        ' index 6 read at the start is returned.
        Try
            returnValue = ImageList1.Images(imageIndex)
        Catch ex As Exception
        End Try
        Return returnValue
    End Function

End Class
