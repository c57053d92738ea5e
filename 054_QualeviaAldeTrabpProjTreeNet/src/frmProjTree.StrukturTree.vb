' Builds the form's selection tree twice in parallel: as a WinForms TreeView and as an outline in
' a C1FlexGrid. Every node is keyed by "ST" plus a structure ID or "PR" plus a project ID, and the
' same text sits in the tree node's Tag and the grid row's UserData. fill_Struktur reads all
' structure rows, nests them by ParentKey through the recursive fill_StrukturRek, then appends a
' catch-all "ST-1" entry. fill_ProjsUnderStruk must run after that, because it walks the finished
' tree, hangs readable projects under their structures and drops the empty catch-all again.
' buildTree_ProjekteOnly instead lists projects flat at the top level. Both project queries share
' the WHERE text from wHEREvonVars, which combines status, the Gesichert flag, the ProNr prefix
' chosen in the combo filled by fill_cmbProFilter, and structure-subtree limits from
' GetProHutWhereClause.
Partial Public Class frmProjTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Deklarationen"
    ''' <summary>
    ''' Mirrors the grid outline; node keys and Tag values follow the "ST"/"PR" prefix scheme, which
    ''' later code parses with Substring.
    ''' </summary>
    Friend WithEvents TreeAuswahl As System.Windows.Forms.TreeView
    Friend WithEvents NeuToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmbProFilter As System.Windows.Forms.ComboBox
    Friend WithEvents btnProFilter As System.Windows.Forms.Button
    ''' <summary>
    ''' Holds the same hierarchy as TreeAuswahl in column treeColumnInGrid; each row's UserData
    ''' equals the matching tree node's Tag, which is how FindRowInUserData links the two.
    ''' </summary>
    Friend WithEvents C1FlexGrid1 As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Receives the two filter-state images and the clear-structure image by key in
    ''' fill_imlBtnProFilter.
    ''' </summary>
    Friend WithEvents imlBtnProFilter As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator



#End Region

#Region "Methoden für Strukturbaum Deklarationen"
#Region "fill_Struktur(bSortNachHier)"
    ' Struktur fülen
    ' Wegen LfdNr. weiss immer, welcher Struktur ausgewählt (und man kann auch leicht nach oben oder unten schieben)
    Private Function fill_Struktur(ByVal bSortNachHier As Boolean) As Boolean

        ' Alle Struktur-Records lesen
        '----------------------------
        Dim clsStruk As New cBaseProjekt
        Dim StrukturRecordColl As List(Of Hashtable) = Nothing

        Dim bProInfoOK As Boolean
        Dim SqlString As String

        ' Login
        bProInfoOK = modUserVerwLoginNET.LoginOkNET("")

        ' All Records lesen
        '------------------
        ' Wenn nach hier Sortieren, dann nach StrukturBez sortieren, anstatt nach Lfd. Nr.
        SqlString = "SELECT ID, StrukturBez, ParentKey FROM Projektverwaltung "
        ' Sorting by StrukturBez gives alphabetical siblings, otherwise LfdNr keeps the stored
        ' order; fill_StrukturRek keeps the list order when it picks siblings, so this choice
        ' decides sibling order in both views.
        If bSortNachHier Then
            SqlString = SqlString & "ORDER BY StrukturBez "
        Else
            SqlString = SqlString & "ORDER BY LfdNr "
        End If
        ' A failing query shows the message and returns False before any node or row is added.
        Try
            StrukturRecordColl = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(clsStruk.FullDatabaseName, SqlString)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try

        ' Normal die Struktur (und Projekte) anzeigen
        '---------------------------------------------
        archivID = read_Archiv_Id()
        ' archivID has to be set first because the child branch of fill_StrukturRek skips that
        ' structure. Parent ID 0 with no parent node makes only records whose ParentKey is 0 into
        ' roots; the level -1 is not used there, since root rows are added at level 0.
        fill_StrukturRek(StrukturRecordColl, Nothing, 0, -1)

        ' Ebene für nicht zugewiesene Projekte -1 anfügen
        TreeAuswahl.Nodes.Add("ST-1", Trt("Nicht zugeordnete Projekte"), 1, 0).Tag = "ST-1"
        ' Grid counterpart of the catch-all tree node added just before, appended at level 0 as
        ' the last row. Its key "ST-1" parses to -1, which is not above 0, so
        ' fill_ProjsUnderOneNodesStruk routes unassigned projects here, and fill_ProjsUnderStruk
        ' trims the row if nothing follows it.
        C1FlexGrid1.Rows.AddNode(0)
        C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = Trt("Nicht zugeordnete Projekte")
        C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "ST-1"
        C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(1))
        Return True

    End Function


    ''' <summary>
    ''' Returns Vers_ArchivID from the first ProVers row only, because both branches return inside
    ''' the loop; 0 comes back when there are no rows or that value is DBNull. There is no Try here,
    ''' so a query error reaches the caller.
    ''' </summary>
    Private Function read_Archiv_Id() As Integer
        Dim projVersInfoBase As New cBaseProjekt
        Dim projVersCollection As List(Of Hashtable)
        Dim SqlString As String

        ' All Records lesen
        SqlString = "SELECT Vers_ArchivID FROM ProVers"
        projVersCollection = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(projVersInfoBase.FullDatabaseName, SqlString)

        Dim objArchivID As Object

        ' Eintrag in ProVers lesen
        '-------------------------
        For Each curProHashtable As Hashtable In projVersCollection
            objArchivID = curProHashtable.Item("Vers_ArchivID".ToUpper)

            ' Kontrollieren, ob Archiv eingetragen
            '-------------------------------------
            If IsDBNull(objArchivID) Then
                Return 0
            Else
                Return CInt(curProHashtable.Item("Vers_ArchivID".ToUpper))
            End If
        Next
        Return 0

    End Function

    ' Füllt den Baum mit den Nodes, für deren Aufbau er "Node" bekommt
    Private Function fill_StrukturRek(ByVal parCollectionOfStruk As List(Of Hashtable), ByVal parParentNode As TreeNode, ByVal parParentID As Integer, ByVal parParentRowLevel As Integer) As Boolean

        ' Each call scans the whole record list for rows whose ParentKey equals parParentID, adds
        ' them as roots (when parParentNode is Nothing) or as children, and recurses with each new
        ' node's ID. Grid rows are always appended at the end, but because the recursion is
        ' depth-first, each structure's descendants land directly after its own row, so the flat
        ' grid order matches the tree. Always returns True.
        Dim SingleStrukturInfo As New List(Of Hashtable)
        Dim parentNode As TreeNode = parParentNode
        Dim currentNodeKey As Integer = 0
        Dim currentStrukturBez As String = ""

        ' StrukturInfos sammlen, die unter selber ParentStruktur stehen
        '--------------------------------------------------------------
        SingleStrukturInfo.Clear()
        ' ParentKey must be numeric on every row, since CInt of DBNull throws and that exception
        ' is not caught in this method.
        For Each StrukturInfo As Hashtable In parCollectionOfStruk
            ' Aus Gesamtheit alle auf diesem Level (Parent) herausholen
            If CInt(StrukturInfo.Item("ParentKey".ToUpper)) = parParentID Then
                SingleStrukturInfo.Add(StrukturInfo)
            End If
        Next

        ' Struktur als Knoten eintragen
        '------------------------------
        If parentNode Is Nothing Then
            ' Root branch: the archive ID is not compared here, only in the child branch below.
            For Each currentStrukturRecord As Hashtable In SingleStrukturInfo

                ' Struktur-Info eintragen
                '------------------------
                currentStrukturBez = IIf(IsDBNull(currentStrukturRecord.Item("StrukturBez".ToUpper)), "", currentStrukturRecord.Item("StrukturBez".ToUpper).ToString).ToString
                currentNodeKey = CInt(currentStrukturRecord.Item("ID".ToUpper))
                ' The key lets Nodes.Find and RemoveByKey locate the node; e.g. ID 12 gives key
                ' and Tag "ST12".
                parentNode = TreeAuswahl.Nodes.Add("ST" & currentNodeKey, currentStrukturBez)

                ' Eintrag für Grid
                C1FlexGrid1.Rows.AddNode(0)
                C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = currentStrukturBez
                C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "ST" & currentNodeKey
                C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(1))

                ' Knoten aufklappen wollen
                '-------------------------
                If UserHatLeseBerechtigungFromDic("ST", currentNodeKey.ToString, Nothing, False) Then
                    parentNode.SelectedImageIndex = 0
                    parentNode.ImageIndex = 1

                    parentNode.Tag = "ST" & currentNodeKey.ToString
                Else
                    parentNode.SelectedImageIndex = 2
                    parentNode.ImageIndex = 2

                    parentNode.Tag = "ST" & currentNodeKey.ToString
                End If


                ' Schauen, ob es untergeordnete Strukturen gibt
                '----------------------------------------------
                parentNode.Expand()
                ' The level handed down is read from the last grid row, which at this point is
                ' still the row just added for this node.
                fill_StrukturRek(parCollectionOfStruk, parentNode, currentNodeKey, C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).Node.Level)
            Next

        Else
            ' Sich selber als Parent übergeben
            For Each currentStrukturHahstable As Hashtable In SingleStrukturInfo

                ' Struktur-Info eintragen
                '------------------------
                If CInt(currentStrukturHahstable.Item("ID".ToUpper)) <> archivID Then
                    currentStrukturBez = IIf(IsDBNull(currentStrukturHahstable.Item("StrukturBez".ToUpper)), "", currentStrukturHahstable.Item("StrukturBez".ToUpper).ToString).ToString
                    currentNodeKey = CInt(currentStrukturHahstable.Item("ID".ToUpper))

                    Dim AddedNode As TreeNode = Nothing
                    AddedNode = parentNode.Nodes.Add("ST" & currentNodeKey, currentStrukturBez)
                    ' Eintrag für Grid
                    C1FlexGrid1.Rows.AddNode(parParentRowLevel + 1)
                    C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = currentStrukturBez
                    C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "ST" & currentNodeKey
                    C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(1))

                    ' Knoten aufklappen wollen
                    '-------------------------
                    If UserHatLeseBerechtigungFromDic("ST", currentNodeKey.ToString, Nothing, False) Then
                        AddedNode.SelectedImageIndex = 0
                        AddedNode.ImageIndex = 1

                        AddedNode.Tag = "ST" & currentNodeKey.ToString
                    Else
                        AddedNode.SelectedImageIndex = 2
                        AddedNode.ImageIndex = 2

                        AddedNode.Tag = "ST" & currentNodeKey.ToString
                    End If

                    ' Schauen, ob es untergeordnete Strukturen gibt
                    '----------------------------------------------
                    AddedNode.Expand()
                    ' Same hand-over as in the root branch: the last row is this node's row before
                    ' the recursion appends more.
                    fill_StrukturRek(parCollectionOfStruk, AddedNode, currentNodeKey, C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).Node.Level)

                End If
            Next
        End If

        fill_StrukturRek = True
    End Function

    ''' <summary>
    ''' Needs the tree built by fill_Struktur, because it reads the filtered projects once and
    ''' distributes them over the existing structure nodes. Any exception is shown in a message box,
    ''' and nodes added up to that point stay.
    ''' </summary>
    Private Sub fill_ProjsUnderStruk()

        Dim projInfoBase As New cBaseProjekt
        Dim projsUnderStrukColl As List(Of Hashtable) = Nothing
        Dim SqlString As String

        ' (1 = 1) lets wHEREvonVars append fragments that all start with AND.
        SqlString = "SELECT ID, ProNr, Probez, StrukturID FROM Projekt WHERE (1 = 1) "
        SqlString = SqlString & wHEREvonVars()
        Dim orderString As String = "ORDER BY ProNr"
        SqlString = SqlString & orderString

        Try
            ' Projekte lesen, die schon mal einer Struktur zugewiesen sind
            '-------------------------------------------------------------
            projsUnderStrukColl = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(projInfoBase.FullDatabaseName, SqlString)
            ' Starts at the root nodes of TreeAuswahl and descends from there.
            fill_ProjsUnderOneNodesStruk(TreeAuswahl.Nodes, projsUnderStrukColl, C1FlexGrid1.Nodes)

            ' Ebene für nicht zugewiesene Projekte -1 falls noch keine Projekte da hineingeraten sind, wieder entfernen
            '-------------------------------------------------------------------------------------------------------------
            Dim treeNodeUnassignedProjs As TreeNode = TreeAuswahl.Nodes.Find("ST-1", False)(0)
            ' Find with False searches only the root level; the catch-all tree node is removed
            ' when no project was placed under it.
            If treeNodeUnassignedProjs IsNot Nothing Then
                If treeNodeUnassignedProjs.Nodes.Count = 0 Then
                    TreeAuswahl.Nodes.RemoveByKey("ST-1")
                End If
            End If

            ' Noch kontrollieren, ob da überhaupt Rows eingefügt worden sind .... wenn nicht, ist es nur ein struk-Grid, ohne Projekte!
            '--------------------------------------------------------------------------------------------------------------------------
            Dim lastRowStrukUnassiedProjs As Integer = FindRowInUserData(C1FlexGrid1, "ST-1")
            ' If the "ST-1" row is still the very last row, no unassigned project rows were
            ' appended after it, and lowering Rows.Count by one cuts it off. For example, 20 rows
            ' with "ST-1" at index 19 give Count 19. Assigned projects were moved up beside their
            ' parents, so they do not keep the row from being last.
            If lastRowStrukUnassiedProjs = C1FlexGrid1.Rows.Count - 1 Then C1FlexGrid1.Rows.Count = lastRowStrukUnassiedProjs

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ' Füllt den Projektbaum mit den Projekten, für deren Struktur "Node" bekommen hat
    Private Sub fill_ProjsUnderOneNodesStruk(ByVal parNodeStrukturCollection As TreeNodeCollection, ByVal parProjsRecords As List(Of Hashtable), ByVal parNodeStrukturArrayGrid() As C1.Win.C1FlexGrid.Node)

        ' Für die Strukturen ermitteln, ob eines seiner direkten Projekte dort (oder mehrfach) eingetragen werden muss
        '-------------------------------------------------------------------------------------------------------------
        For Each strukturEintragName As TreeNode In parNodeStrukturCollection
            ' Sicherstellen, dass es sich wirklich um Strukturen handelt
            If strukturEintragName.Tag.ToString.Substring(0, 2) = "ST" Then
                ' Den Baum konstruieren (inkl. Grid)
                '-----------------------------------
                Dim rowNumWhereParent As Integer = FindRowInUserData(C1FlexGrid1, strukturEintragName.Tag.ToString)
                ' For each node tagged "ST" at this level, the matching grid row is found by
                ' UserData, and that grid node becomes the parent for project rows. Nodes tagged
                ' "PR" fail the prefix test, so only structures are handled and recursed into.
                Dim parentNodeC1Grid As C1.Win.C1FlexGrid.Node = C1FlexGrid1.Rows(rowNumWhereParent).Node
                ' The ID is the text after the prefix: "ST12" gives 12 and "ST-1" gives -1, which
                ' the test below sends to the unassigned branch.
                Dim currentStrukturID As Integer = CInt(strukturEintragName.Tag.ToString.Substring(2))
                Dim projIDInProjekteTabel As Integer

                ' Sind Projekte (aus der Tabelle) einer Struktur zugewiesen?
                If currentStrukturID > 0 Then

                    ' Sind alle Projekte bereits einer Struktur zugewiesen?
                    For Each currentProHashtable As Hashtable In parProjsRecords

                        ' Hat das Projekt einer Struktur zugehört
                        If Not IsDBNull(currentProHashtable.Item("StrukturID".ToUpper)) AndAlso currentProHashtable.Item("StrukturID".ToUpper) IsNot Nothing Then
                            ' Every structure scans the full project list, so each project ends up
                            ' under the node whose ID matches its StrukturID, in the query's ProNr
                            ' order.
                            projIDInProjekteTabel = CInt(currentProHashtable.Item("StrukturID".ToUpper))

                            ' Soll es in die aktuelle Struktur angejangt werden?
                            If currentStrukturID = projIDInProjekteTabel Then

                                ' Hat User Leseberechtigung auf dieses Projekt?
                                If UserHatLeseBerechtigungFromDic("PR", currentProHashtable.Item("ProNr".ToUpper).ToString, Nothing, False) Then

                                    ' Also, holen der Einträge
                                    Dim curProjID As Integer = CInt(currentProHashtable.Item("ID".ToUpper))
                                    Dim proNr As String = currentProHashtable.Item("ProNr".ToUpper).ToString
                                    Dim Probez As String = ""
                                    If Not IsDBNull(currentProHashtable.Item("ProBez".ToUpper)) Then Probez = currentProHashtable.Item("ProBez".ToUpper).ToString

                                    ' In Baum eintragen, Zeigen und Aufklappen
                                    Dim kindNode As TreeNode = strukturEintragName.Nodes.Add("PR" & curProjID, proNr & "   " & Probez, 4, 3)
                                    ' Projects use tree images 4 (normal) and 3 (selected), with a
                                    ' "PR" key and Tag.
                                    kindNode.Tag = "PR" & curProjID

                                    ' Grid bauen, verschieben und Icon setzen (row.Move braucht zur Anzahl zu verschiebenden die Children aller Parents
                                    Dim kindNodeC1Grid As C1.Win.C1FlexGrid.Node = C1FlexGrid1.Rows.AddNode(parentNodeC1Grid.Level + 1)
                                    C1FlexGrid1((C1FlexGrid1.Rows.Count - 1), treeColumnInGrid) = proNr & "   " & Probez
                                    C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & curProjID
                                    C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(4))

                                    ' AddNode always appends at the end of the grid, so the row is
                                    ' moved to just below everything the parent already holds,
                                    ' sub-structures included. Example: parent at row 5 with three
                                    ' descendant rows (6 to 8) gives target 5 + 3 + 1 = 9, so each
                                    ' later project lands after the earlier ones.
                                    Dim AnzahlKinderEltern As Integer = getAllChildrenCountOfNode(C1FlexGrid1, parentNodeC1Grid)
                                    kindNodeC1Grid.Row.Move(parentNodeC1Grid.Row.Index + AnzahlKinderEltern + 1)

                                End If
                            End If
                        End If
                    Next

                Else
                    ' Hier sind die unzugeordneten drin---------------
                    For Each OneProRecord As Hashtable In parProjsRecords
                        ' Catch-all branch: takes projects whose StrukturID is DBNull, Nothing or
                        ' 0. Rows are appended without Move, which places them correctly only
                        ' because the "ST-1" row is the last grid row at this point.
                        If IsDBNull(OneProRecord.Item("StrukturID".ToUpper)) OrElse _
                           OneProRecord.Item("StrukturID".ToUpper) Is Nothing OrElse _
                           CInt(OneProRecord.Item("StrukturID".ToUpper)) = 0 Then

                            ' Hat User Leseberechtigung auf dieses Projekt?
                            If UserHatLeseBerechtigungFromDic("PR", OneProRecord.Item("ProNr".ToUpper).ToString, Nothing, False) Then

                                ' Also, holen der Einträge
                                Dim curProjID As Integer = CInt(OneProRecord.Item("ID".ToUpper))
                                Dim proNr As String = OneProRecord.Item("ProNr".ToUpper).ToString
                                Dim Probez As String = ""
                                If Not IsDBNull(OneProRecord.Item("ProBez".ToUpper)) Then Probez = OneProRecord.Item("ProBez".ToUpper).ToString

                                ' In Baum eintragen, Zeigen und Aufklappen
                                Dim kindNode As TreeNode = strukturEintragName.Nodes.Add("PR" & curProjID, proNr & "   " & Probez, 4, 3)
                                kindNode.Tag = "PR" & curProjID

                                ' Grid bauen und Icon setzen
                                C1FlexGrid1.Rows.AddNode(parentNodeC1Grid.Level + 1)
                                C1FlexGrid1((C1FlexGrid1.Rows.Count - 1), treeColumnInGrid) = proNr & "   " & Probez
                                C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & curProjID
                                C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(4))
                            End If
                        End If
                    Next
                    '---------------------------------------------

                End If

                ' Descends into this structure's child nodes. Project nodes just added are skipped
                ' by the prefix test, and sub-structures are handled the same way. Tag.ToString
                ' needs a Tag on every node, which all builders in this file set.
                fill_ProjsUnderOneNodesStruk(strukturEintragName.Nodes, parProjsRecords, parentNodeC1Grid.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts all descendants, not just direct children: Children gives the direct count, and each
    ''' child adds its own total recursively. Example: two children, one of them holding three,
    ''' gives 2 + 3 = 5. A leaf gives 0.
    ''' </summary>
    Private Function getAllChildrenCountOfNode(ByVal parC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal parParentNode As C1.Win.C1FlexGrid.Node) As Integer

        ' Hat der Struktur-Node Kinder?
        '------------------------------
        Dim retNodeCount As Integer = 0

        If parParentNode.Children > 0 Then
            retNodeCount += parParentNode.Children
            For Each currentNode As C1.Win.C1FlexGrid.Node In parParentNode.Nodes
                retNodeCount += getAllChildrenCountOfNode(parC1FlexGrid, currentNode)
            Next
        End If

        Return retNodeCount
    End Function

    ''' <summary>
    ''' Linear scan that returns the first row whose UserData text equals the key, or -1 when none
    ''' does.
    ''' </summary>
    Private Function FindRowInUserData(ByVal parC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal parString As String) As Integer
        Dim retInt As Integer = -1

        For iLoop As Integer = 0 To (parC1FlexGrid.Rows.Count - 1)
            If parC1FlexGrid.Rows.Item(iLoop).UserData.ToString = parString Then
                retInt = iLoop
                Exit For
            End If
        Next
        Return retInt

    End Function

#End Region

#End Region

#Region "Methoden für Projektbaum"


    ''' <summary>
    ''' Builds the flat variant: every readable project becomes a root node and a level-0 grid row
    ''' in ProNr order, with the same "PR" keys as the structured tree. The New button is disabled
    ''' once the project count reaches mvarInMaxAnzProjs, and a value of 0 or less means no limit;
    ''' e.g. with a limit of 50, the 50th project disables it.
    ''' </summary>
    Private Sub buildTree_ProjekteOnly()

        ' Knopf Disablen, wenn eine Maximalzahl von Projekten im Ini eingetragen ist
        NeuToolStripButton.Enabled = True
        Dim InProjektAnzahl As Integer = lGetProjektAnzahl()
        If mvarInMaxAnzProjs > 0 AndAlso InProjektAnzahl >= mvarInMaxAnzProjs Then
            NeuToolStripButton.Enabled = False
        End If
        ToolStripSeparator3.Enabled = True
        NeuToolStripButton.Visible = True

        ToolStripSeparator3.Visible = True

        Dim projInfoBase As New cBaseProjekt
        Dim AllProRecordsColl As List(Of Hashtable) = Nothing
        Dim oTreenode As TreeNode
        Dim SqlString As String

        SqlString = "SELECT ID, ProNr, Probez, StrukturID FROM Projekt WHERE (1 = 1) "

        SqlString = SqlString & wHEREvonVars()

        SqlString = SqlString & "ORDER BY ProNr"


        ' Projektinfos sammlen
        '---------------------
        Try
            ' A query error shows a message; rows added before an exception stay in place.
            AllProRecordsColl = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(projInfoBase.FullDatabaseName, SqlString)

            ' Projektinfos in Baum einordnen
            '-------------------------------
            For Each projRec As Hashtable In AllProRecordsColl
                ' Projects without read permission are left out of both views entirely.
                If UserHatLeseBerechtigungFromDic("PR", projRec.Item("ProNr".ToUpper).ToString, Nothing, False) Then

                    ' Holen der Projekteinträge
                    '--------------------------
                    Dim curProjID As Integer = CInt(projRec.Item("ID".ToUpper))
                    Dim proNr As String = CStr(projRec.Item("ProNr".ToUpper).ToString)
                    Dim Probez As String = ""
                    If Not IsDBNull(projRec.Item("ProBez".ToUpper)) Then Probez = projRec.Item("ProBez".ToUpper).ToString


                    oTreenode = TreeAuswahl.Nodes.Add("PR" & curProjID, proNr & "   " & Probez, 4, 3)
                    oTreenode.Tag = "PR" & curProjID

                    ' Zusätzlich noch Eintrag in Grid!
                    C1FlexGrid1.Rows.AddNode(0)
                    C1FlexGrid1((C1FlexGrid1.Rows.Count - 1), treeColumnInGrid) = proNr & "   " & Probez

                    C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & curProjID
                    C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(4))

                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Each fragment starts with AND to follow the callers' "WHERE (1 = 1)", and the text always
    ''' ends with a space so their ORDER BY can be appended directly.
    ''' </summary>
    Private Function wHEREvonVars() As String
        Dim whereString = ""

        ' Build up sql
        '-------------
        ' 1. Ausschluss-Bedingungen
        '--------------------------
        If mvarInShowGeschlosseneProjekte = False Then
            ' Rows with Projektstatus 0 are hidden unless mvarInShowGeschlosseneProjekte is set.
            whereString += "AND NOT (Projektstatus = 0) "
        End If

        ' Student mode shows only Gesichert = -1; otherwise only 0 or NULL, so the two sets never
        ' overlap.
        If mvarInIsStudent Then
            whereString += " AND ([Projekt].[Gesichert] = -1) "
        Else
            whereString += " AND ([Projekt].[Gesichert] = 0 OR [Projekt].[Gesichert] IS NULL) "
        End If

        ' 2. Filter-bedingungen, Filter ist nicht gesetzt, wenn erster Eitrag in Combo angewählt ist
        '------------------------------------------------------------------------------------------
        If Not InProNrFilter = "" And Not InProNrFilter.StartsWith("---") Then
            ' Prefix match on ProNr, with single quotes doubled so the text stays inside the
            ' literal; e.g. AB'1 becomes 'AB''1%'. An empty filter or a "---" entry instead resets
            ' the combo to its first item, so building the query also changes the UI.
            whereString = whereString & "AND [Projekt].[ProNr] LIKE '" & InProNrFilter.Replace("'", "''") & "%' "
        Else
            cmbProFilter.SelectedIndex = 0
        End If

        ' 3. Bedingungen, die reininterpretiert werden und OR-sind bei aus Vorhandenen für Anzeigeerbindung zu bedienende
        '-----------------------------------------------------------------------------------------------------------------
        If Not whatKindOfTree = TREE_STRUKTUREN_MIT_PROJEKTEN Then
            ' Structure-subtree limits apply only outside the structure-with-projects tree and
            ' only for a filter value of 0 or more.
            If InStrukturIDFilter > -1 Then ' nur für einfache Baumstruktur...

                Dim isFull As Boolean = mvarInShowUnassignedProjekts

                ' isFull makes GetProHutWhereClause add StrukturId 0, so unassigned projects
                ' match; without it, the line below excludes NULL and 0 explicitly.
                whereString = whereString & "AND " & GetProHutWhereClause(InStrukturIDFilter, isFull)

                ' Keeps a space between this fragment and the next one.
                If Not whereString.EndsWith(" ") Then whereString += " "
                If Not isFull Then whereString = whereString & "AND (NOT (StrukturID IS NULL) AND (StrukturID <> 0)) "

            End If
        End If

        wHEREvonVars = whereString
    End Function

    ''' <summary>
    ''' Rebuilds the combo with a fixed first "--- ... ---" entry meaning no filter, followed by the
    ''' stored filters split on Chr(158), with blank ones dropped. parPositionToStr selects a
    ''' matching entry or appends it. Any active selection switches the button to the
    ''' "btnprofilter_gelb" image and the combo to the highlight colour.
    ''' </summary>
    Private Sub fill_cmbProFilter(ByVal parPositionToStr As String, ByVal parNoSelectIndexChanged As Boolean)

        cmbProFilter.Items.Clear()
        cmbProFilter.Items.Add("--- " & Trt("Kein Projektfilter") & " ---")
        Dim InFilterListe() As String = Bechwin_Eintrag("Projektfilter", "ALLGEMEIN", "").Split(Chr(158))

        For Each ProFilter As String In InFilterListe
            If Not ProFilter.Trim = "" Then
                cmbProFilter.Items.Add(ProFilter.Trim)
            End If
        Next ProFilter

        btnProFilter.ImageKey = "btnprofilter_weiss"
        cmbProFilter.BackColor = Color.White

        ' With parNoSelectIndexChanged, the handler is detached only while resetting to index 0;
        ' the selections made further down run with the handler attached again.
        If parNoSelectIndexChanged Then RemoveHandler cmbProFilter.SelectedIndexChanged, AddressOf Me.cmbProFilter_SelectedIndexChanged
        cmbProFilter.SelectedIndex = 0
        If parNoSelectIndexChanged Then AddHandler cmbProFilter.SelectedIndexChanged, AddressOf Me.cmbProFilter_SelectedIndexChanged
        cmbProFilter.BackColor = Color.White

        If Not parPositionToStr = "" Then

            ' Besten Fitt in Combo suchen
            '----------------------------
            For iLoop As Integer = 0 To cmbProFilter.Items.Count - 1
                If cmbProFilter.Items(iLoop).ToString = parPositionToStr Then
                    cmbProFilter.SelectedIndex = iLoop
                    btnProFilter.ImageKey = "btnprofilter_gelb"
                    cmbProFilter.BackColor = Color.FromArgb(255, 255, 168)
                    Exit For
                End If
            Next iLoop

            ' Wenn nicht im Combo drin, und Wunsch ist, dass er sich etwas gemerkt hat, hinzufügen, anzeigen und selektieren
            '--------------------------------------------------------------------------------------------------------------
            If Not parPositionToStr.StartsWith("---") And cmbProFilter.SelectedIndex = 0 Then

                ' Reached when nothing matched (index still 0); e.g. a remembered "P12" missing
                ' from the stored list is appended as the last item and selected.
                cmbProFilter.Items.Add(parPositionToStr)
                cmbProFilter.SelectedIndex = cmbProFilter.Items.Count - 1
                btnProFilter.ImageKey = "btnprofilter_gelb"
                cmbProFilter.BackColor = Color.FromArgb(255, 255, 168)

            End If

            ' UI's zurücksetzen, wenn user "---" gewollt hat
            '------------------------------------------------
            If cmbProFilter.SelectedIndex = 0 Then
                ' Index 0 remains only when parPositionToStr starts with "---", so the default
                ' look is restored.
                btnProFilter.ImageKey = "btnprofilter_weiss"
                cmbProFilter.BackColor = Color.White
            End If
        End If

        ' Wenn in INI NurAktivStatus <> 0 -> Filter aktiv
        '--------------------------------
        If Bechwin_Eintrag("Projektfilter", "NurAktivStatus", 0) <> "0" Then
            ' A nonzero NurAktivStatus setting marks the filter as active, whatever the combo
            ' shows.
            btnProFilter.ImageKey = "btnprofilter_gelb"
            cmbProFilter.BackColor = Color.FromArgb(255, 255, 168)
        End If

    End Sub

    Private Sub fill_imlBtnProFilter()

        ' Clearing first lets repeated calls add the same keys without duplicates.
        Me.imlBtnProFilter.Images.Clear()

        Me.imlBtnProFilter.Images.Add("btnprofilter_weiss", My.Resources.Resources.btnprofilter_weiss)
        Me.imlBtnProFilter.Images.Add("btnprofilter_gelb", My.Resources.Resources.btnprofilter_gelb)
        Me.imlBtnProFilter.Images.Add("btnclearstrukturfilter", My.Resources.Resources.btnclearstrukturfilter)

    End Sub

    ''' <summary>
    ''' Wraps the sub-structure IDs from modProjektHut.GetAllSubStrukIds in an IN clause, appending
    ''' ", 0" when parMitStruIdIst_0 is set. If that call returned "3, 7", the flag would give
    ''' "([Projekt].[StrukturId] IN (3, 7, 0)) ". An empty ID list without the flag yields an empty
    ''' string.
    ''' </summary>
    Public Function GetProHutWhereClause(ByVal parStrukId As Integer, ByVal parMitStruIdIst_0 As Boolean) As String
        Dim allSubStrukIds As String = ""
        Dim ProHutWhereClause As String = ""

        allSubStrukIds = modProjektHut.GetAllSubStrukIds(parStrukId, False, Nothing)

        If parMitStruIdIst_0 Then allSubStrukIds = allSubStrukIds & ", 0"

        If Not allSubStrukIds.Trim = "" Then
            ProHutWhereClause = "([Projekt].[StrukturId] IN (" & allSubStrukIds & ")) "
        Else
            ProHutWhereClause = ""
        End If

        Return ProHutWhereClause
    End Function

#End Region

End Class
