' Builds the project selection lists of the form from one SQL query for projects that have linked
' TBPROJOBJ rows. Each project the user may read is added once to the TreeAuswahl tree view and,
' if its .BP3OB object file exists, also to the tree in C1FlexGrid1. All three methods share the
' query, the loop that skips duplicate rows and the permission check; they differ only in where
' grid rows are placed. buildTree_ProjekteMitAuftraege and buildTree_ProjekteMitAuftraegeZahlungen
' first fill the structure rows, put each project under its structure row, and then remove empty
' structures. buildTree_ProjekteMitAuftraegeOnly appends every project at the top level instead.
#Region "Imports"
Option Strict Off
Imports System.Data.Odbc
Imports Qualevia.Allgemein.DB

#End Region

Partial Public Class frmProjTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Rows arrive sorted by ProNr, so a project matching several TBPROJOBJ rows shows up in
    ''' consecutive rows and is drawn once. Node keys follow the pattern "PR"&amp;ID for the project
    ''' and "DU"&amp;ID for its dummy child; for example, ID 42 gives "PR42" and "DU42".
    ''' </summary>
    Private Sub buildTree_ProjekteMitAuftraege()

        ' Neither flag is changed in this method, so both checks below pass for every permitted
        ' project.
        Dim blnErsterProjektDatensatz As Boolean = False
        Dim blnErsterStruktDatensatz As Boolean = False
        ' Used only to supply FullDatabaseName, the database the query runs against.
        Dim cbp As New cBaseProjekt
        Dim liste As List(Of Hashtable) = Nothing
        Dim strSQL As String


        ' The INNER JOIN keeps only projects with at least one TBPROJOBJ record and returns one
        ' row per such record. WHERE 1 = 1 is always true, so the text from wHEREvonVars is
        ' appended to an existing WHERE clause. The base text ends with a space so the appended
        ' part stays a separate token.
        strSQL = "SELECT Projekt.ID AS PROJEKTID, Projekt.ProNr AS PROJEKTNR, " & _
                 "Projekt.Probez AS PROJEKTBEZ, Projekt.StrukturID AS PROJEKTSTRUKTURID " & _
                 "FROM Projekt INNER JOIN TBPROJOBJ ON TBPROJOBJ.LIDPROJ = Projekt.ID WHERE 1 = 1 "

        strSQL &= wHEREvonVars()
        ' Sorting by ProNr places all rows of one project next to each other, which the loop
        ' relies on when it compares only with the previous project number.
        strSQL &= "ORDER BY Projekt.ProNr "

        Try

            ' Runs before the query so the "ST-1" row and the "ST"&StrukturID rows looked up below
            ' are already in the grid.
            fill_Struktur(False)

            ' Each Hashtable holds one result row, keyed by the upper-case column aliases of the
            ' SELECT.
            liste = BPDBEngine.SetUpSELECT(cbp.FullDatabaseName, strSQL)

            Dim alteProjektNr As String
            ' Starts empty so the first row always counts as a new project.
            alteProjektNr = ""

            For Each dataZeile As Hashtable In liste

                'Mehr als eine Zeile möglich, wenn mehrere Aufträge zum Projekt gefunden werden.
                'Daher zusätzlich prüfen, ob das Projekt schon gemalt wurde.

                If alteProjektNr <> dataZeile("PROJEKTNR".ToUpper()).ToString() Then

                    'Berechtigung überprüfen
                    If UserHatLeseBerechtigungFromDic("PR", dataZeile("PROJEKTNR".ToUpper()).ToString(), Nothing, False) Then
                        Dim projektID As Integer
                        Dim projektnr As String
                        Dim projektBez As String
                        Dim projektStrukturID As Integer

                        ' CInt assumes a non-null ID; only the description and the structure ID
                        ' are guarded against DBNull.
                        projektID = CInt(dataZeile("PROJEKTID".ToUpper()))
                        projektnr = dataZeile("PROJEKTNR".ToUpper()).ToString()
                        ' A NULL description becomes an empty string, so the display text is then
                        ' the number followed by three spaces.
                        projektBez = ""
                        If Not IsDBNull(dataZeile("PROJEKTBEZ".ToUpper())) AndAlso dataZeile("PROJEKTBEZ".ToUpper()) IsNot Nothing Then
                            projektBez = dataZeile("PROJEKTBEZ".ToUpper()).ToString()
                        End If
                        ' 0 means no structure. A NULL or non-positive StrukturID leaves it at 0
                        ' and skips the lookup below. AndAlso ensures CInt is applied only after
                        ' IsDBNull has ruled out NULL.
                        projektStrukturID = 0
                        If Not IsDBNull(dataZeile("PROJEKTSTRUKTURID".ToUpper())) AndAlso CInt(dataZeile("PROJEKTSTRUKTURID".ToUpper())) > 0 Then
                            projektStrukturID = CInt(dataZeile("PROJEKTSTRUKTURID".ToUpper()))
                        End If


                        If blnErsterProjektDatensatz = False Then
                            Dim node As System.Windows.Forms.TreeNode
                            ' Adds the project at the tree view root with key and Tag "PR"&ID,
                            ' image index 4 and selected image index 3. For example, ProNr "P100"
                            ' with description "Hall" shows as "P100   Hall".
                            node = Me.TreeAuswahl.Nodes.Add("PR" & projektID, projektnr & "   " & projektBez, 4, 3)
                            node.Tag = "PR" & projektID
                            ' The dummy child gives the node an expand glyph, and its key "DU"&ID
                            ' ties it to the project.
                            node.Nodes.Add("DU" & projektID, Chr(158) & "Dummyknoten Aufträge und Zahlungen", 4, 3)
                        End If

                        If blnErsterStruktDatensatz = False Then
                            ' The grid row is added only when a file named after the project
                            ' number with extension .BP3OB exists in the OBJEKT path. Otherwise
                            ' the project appears only in the tree view.
                            If UexistNet(WinPfad("OBJEKT", False) & projektnr & ".BP3OB", False, False) Then
                                Dim FO_index_ST1 As Integer
                                ' The row whose UserData is "ST-1" is the default parent for
                                ' projects without a matching structure row.
                                FO_index_ST1 = FindRowInUserData(C1FlexGrid1, "ST-1")
                                Dim FO_row_ST1 As C1.Win.C1FlexGrid.Row
                                FO_row_ST1 = C1FlexGrid1.Rows(FO_index_ST1)
                                ' Example: StrukturID 7 searches for UserData "ST7". Only an index
                                ' from Rows.Fixed to the last row is accepted, so a failed lookup
                                ' leaves strucRow Nothing and the "ST-1" row stays the parent.
                                If projektStrukturID > 0 Then
                                    Dim strucRowIndex As Integer
                                    Dim strucRow As C1.Win.C1FlexGrid.Row = Nothing
                                    ' Flexgrid-Index suchen, hier ist
                                    ' nicht die Grid-Rows.index -Reihenfolge von Bedeutung
                                    strucRowIndex = FindRowInUserData(C1FlexGrid1, "ST" & projektStrukturID.ToString)
                                    'Flexgrid-Zeile des Aufbaustrukturknotens ermitteln
                                    If strucRowIndex >= C1FlexGrid1.Rows.Fixed AndAlso strucRowIndex <= C1FlexGrid1.Rows.Count - 1 Then
                                        strucRow = C1FlexGrid1.Rows(strucRowIndex)
                                    End If

                                    If strucRow IsNot Nothing Then
                                        FO_row_ST1 = strucRow
                                    End If
                                End If

                                Dim strucRowNode As C1.Win.C1FlexGrid.Node
                                ' With no parent row, the project is appended as a level-0 node at
                                ' the end of the grid, so Rows.Count - 1 addresses the new row.
                                ' The row appended next with AddNode(1) lands directly beneath it
                                ' as its level-1 child.
                                If FO_row_ST1 Is Nothing Then
                                    strucRowNode = C1FlexGrid1.Rows.AddNode(0)
                                    Me.C1FlexGrid1.Item(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = projektnr & "   " & projektBez 'Projekt
                                    Me.C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & projektID
                                    Me.C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, Me.ImageList1.Images(4))

                                    ' Dummynode für Aufträge/Zahlungen eintragen
                                    C1FlexGrid1.Rows.AddNode(1)
                                    Me.C1FlexGrid1.Item(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = Chr(158) & "Dummyknoten Aufträge und Zahlungen"
                                    Me.C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "DU" & projektID
                                    Me.C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, Me.ImageList1.Images(4))
                                    ' Detaching the handler keeps BeforeCollapse from running for
                                    ' this programmatic collapse. It is re-attached immediately,
                                    ' so collapses by the user are handled again.
                                    RemoveHandler C1FlexGrid1.BeforeCollapse, AddressOf Me.C1FlexGrid1_BeforeCollapse
                                    strucRowNode.Expanded = False
                                    AddHandler C1FlexGrid1.BeforeCollapse, AddressOf Me.C1FlexGrid1_BeforeCollapse
                                Else

                                    Dim strucRowNode2 As C1.Win.C1FlexGrid.Node
                                    ' Otherwise the project becomes the last child of the chosen
                                    ' structure node. Because rows arrive sorted, projects under
                                    ' one structure stay in ProNr order.
                                    strucRowNode2 = FO_row_ST1.Node.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, projektnr & "   " & projektBez)
                                    strucRowNode2.Row.UserData = "PR" & projektID

                                    ' The index comes from the returned node because the new row
                                    ' sits inside the parent's subtree, not at the grid's end, so
                                    ' Rows.Count - 1 would point at the wrong row.
                                    Me.C1FlexGrid1.SetCellImage(strucRowNode2.Row.Index, treeColumnInGrid, Me.ImageList1.Images(4))

                                    Dim KI_Index_PR As Integer
                                    KI_Index_PR = strucRowNode2.Row.Index

                                    'Trotz DummyNode wieder eintragen, damit EreignisReihenfolge eingehalten wird!
                                    'Dummy-Node anfügen, da sonst Knoten nicht ausgeklappt werden kann!
                                    Dim strucNode3 As C1.Win.C1FlexGrid.Node
                                    strucNode3 = strucRowNode2.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, Chr(158) & "Dummyknoten Aufträge und Zahlungen")

                                    ' UserData is set through the returned node's row index for
                                    ' the same reason: the dummy row is inserted inside the tree.
                                    C1FlexGrid1.Rows(strucNode3.Row.Index).UserData = "DU" & projektID
                                    Me.C1FlexGrid1.SetCellImage(strucNode3.Row.Index, treeColumnInGrid, Me.ImageList1.Images(4))

                                    RemoveHandler C1FlexGrid1.BeforeCollapse, AddressOf Me.C1FlexGrid1_BeforeCollapse
                                    ' Collapsed so the dummy child stays hidden until the user
                                    ' expands the project.
                                    strucRowNode2.Expanded = False
                                    AddHandler C1FlexGrid1.BeforeCollapse, AddressOf Me.C1FlexGrid1_BeforeCollapse
                                End If


                            End If
                        End If

                        ' Updated only when the permission check passed, so each further row of a
                        ' denied project repeats the check instead of being skipped.
                        alteProjektNr = dataZeile("PROJEKTNR".ToUpper()).ToString()
                    End If

                End If
            Next

            ' Runs once after the loop, so structure rows that received no project can be removed
            ' in one pass. An exception inside the Try skips this call.
            DeleteEmptyStruktures()

        Catch ex As Exception
            ' Any failure, whether from the query, a conversion or a grid operation, ends the
            ' whole build, and nodes added before the error remain in both controls.
            MessageBox.Show(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Uses the same query, duplicate skipping and permission check as
    ''' buildTree_ProjekteMitAuftraege, but without fill_Struktur, the structure lookup or
    ''' DeleteEmptyStruktures. Every project with an existing .BP3OB file is appended at the grid's
    ''' top level.
    ''' </summary>
    Private Sub buildTree_ProjekteMitAuftraegeOnly()

        Dim blnErsterProjektDatensatz As Boolean = False
        Dim blnErsterStruktDatensatz As Boolean = False
        Dim cbp As New cBaseProjekt
        Dim liste As List(Of Hashtable) = Nothing
        Dim strSQL As String


        ' Same text as in the other two methods, so the ORDER BY again keeps a project's rows
        ' adjacent.
        strSQL = "SELECT Projekt.ID AS PROJEKTID, Projekt.ProNr AS PROJEKTNR, " & _
                  "Projekt.Probez AS PROJEKTBEZ, Projekt.StrukturID AS PROJEKTSTRUKTURID " & _
                  "FROM Projekt INNER JOIN TBPROJOBJ ON TBPROJOBJ.LIDPROJ = Projekt.ID WHERE 1 = 1 "

        strSQL &= wHEREvonVars()
        strSQL &= "ORDER BY Projekt.ProNr "

        Try

            ' No structure rows are filled first, so the rows added below follow whatever rows the
            ' grid already holds.
            liste = BPDBEngine.SetUpSELECT(cbp.FullDatabaseName, strSQL)

            Dim alteProjektNr As String
            alteProjektNr = ""

            For Each dataZeile As Hashtable In liste

                'Mehr als eine Zeile möglich, wenn mehrere Aufträge zum Projekt gefunden werden.
                'Daher zusätzlich prüfen, ob das Projekt schon gemalt wurde.

                If alteProjektNr <> dataZeile("PROJEKTNR".ToUpper()).ToString() Then

                    'Berechtigung überprüfen
                    If UserHatLeseBerechtigungFromDic("PR", dataZeile("PROJEKTNR".ToUpper()).ToString(), Nothing, False) Then
                        Dim projektID As Integer
                        Dim projektnr As String
                        Dim projektBez As String

                        ' StrukturID is not read here because grid placement never depends on it
                        ' in this variant.
                        projektID = CInt(dataZeile("PROJEKTID".ToUpper()))
                        projektnr = dataZeile("PROJEKTNR".ToUpper()).ToString()
                        projektBez = ""
                        If Not IsDBNull(dataZeile("PROJEKTBEZ".ToUpper())) AndAlso dataZeile("PROJEKTBEZ".ToUpper()) IsNot Nothing Then
                            projektBez = dataZeile("PROJEKTBEZ".ToUpper()).ToString()
                        End If

                        ' The flag stays False, so every permitted project gets a root node keyed
                        ' "PR"&ID with a "DU"&ID dummy child.
                        If blnErsterProjektDatensatz = False Then
                            Dim node As System.Windows.Forms.TreeNode
                            node = Me.TreeAuswahl.Nodes.Add("PR" & projektID, projektnr & "   " & projektBez, 4, 3)
                            node.Tag = "PR" & projektID
                            node.Nodes.Add("DU" & projektID, Chr(158) & "Dummyknoten Aufträge und Zahlungen", 4, 3)
                        End If

                        If blnErsterStruktDatensatz = False Then
                            If UexistNet(WinPfad("OBJEKT", False) & projektnr & ".BP3OB", False, False) Then


                                Dim strucRowNode As C1.Win.C1FlexGrid.Node
                                ' Appended at level 0, so Rows.Count - 1 is the new project row,
                                ' and the level-1 row appended next becomes its only child by
                                ' position.
                                strucRowNode = C1FlexGrid1.Rows.AddNode(0)
                                Me.C1FlexGrid1.Item(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = projektnr & "   " & projektBez 'Projekt
                                Me.C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & projektID
                                Me.C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, Me.ImageList1.Images(4))

                                ' Dummynode für Aufträge/Zahlungen eintragen
                                C1FlexGrid1.Rows.AddNode(1)
                                Me.C1FlexGrid1.Item(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = Chr(158) & "Dummyknoten Aufträge und Zahlungen"
                                Me.C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "DU" & projektID
                                Me.C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, Me.ImageList1.Images(4))

                                ' The handler is detached only around setting Expanded, so this
                                ' collapse does not trigger it.
                                RemoveHandler C1FlexGrid1.BeforeCollapse, AddressOf Me.C1FlexGrid1_BeforeCollapse
                                strucRowNode.Expanded = False
                                AddHandler C1FlexGrid1.BeforeCollapse, AddressOf Me.C1FlexGrid1_BeforeCollapse


                            End If
                        End If

                        ' Set only after a successful permission check, as in the other variants.
                        alteProjektNr = dataZeile("PROJEKTNR".ToUpper()).ToString()
                    End If

                End If
            Next

        Catch ex As Exception
            ' On error the loop stops, and rows already added stay in place.
            MessageBox.Show(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Performs the same steps as buildTree_ProjekteMitAuftraege in the same order; only the
    ''' comments differ. A change to the tree layout in one method needs the same change here.
    ''' </summary>
    Private Sub buildTree_ProjekteMitAuftraegeZahlungen()

        Dim blnErsterProjektDatensatz As Boolean = False
        Dim blnErsterStruktDatensatz As Boolean = False
        Dim cbp As New cBaseProjekt
        Dim liste As List(Of Hashtable) = Nothing
        Dim strSQL As String


        strSQL = "SELECT Projekt.ID AS PROJEKTID, Projekt.ProNr AS PROJEKTNR, " & _
                 "Projekt.Probez AS PROJEKTBEZ, Projekt.StrukturID AS PROJEKTSTRUKTURID " & _
                 "FROM Projekt INNER JOIN TBPROJOBJ ON TBPROJOBJ.LIDPROJ = Projekt.ID WHERE 1 = 1 "

        strSQL &= wHEREvonVars()
        strSQL &= "ORDER BY Projekt.ProNr "

        Try


            ' Must precede the loop, because the "ST" rows looked up for each project are created
            ' here.
            fill_Struktur(False)

            liste = BPDBEngine.SetUpSELECT(cbp.FullDatabaseName, strSQL)

            Dim alteProjektNr As String
            alteProjektNr = ""

            For Each dataZeile As Hashtable In liste

                'Mehr als eine Zeile möglich, wenn mehrere Aufträge zum Projekt gefunden werden.
                'Daher zusätzlich prüfen, ob das Projekt schon gemalt wurde.

                If alteProjektNr <> dataZeile("PROJEKTNR".ToUpper()).ToString() Then

                    'Berechtigung überprüfen
                    If UserHatLeseBerechtigungFromDic("PR", dataZeile("PROJEKTNR".ToUpper()).ToString(), Nothing, False) Then

                        Dim projektID As Integer
                        Dim projektnr As String
                        Dim projektBez As String
                        Dim projektStrukturID As Integer

                        ' CInt assumes the ID is never NULL.
                        projektID = CInt(dataZeile("PROJEKTID".ToUpper()))
                        projektnr = dataZeile("PROJEKTNR".ToUpper()).ToString()
                        projektBez = ""
                        If Not IsDBNull(dataZeile("PROJEKTBEZ".ToUpper())) AndAlso dataZeile("PROJEKTBEZ".ToUpper()) IsNot Nothing Then
                            projektBez = dataZeile("PROJEKTBEZ".ToUpper()).ToString()
                        End If
                        ' Example: a StrukturID of NULL, 0 or -3 leaves this at 0 and the project
                        ' under "ST-1", while StrukturID 12 leads to a search for "ST12".
                        projektStrukturID = 0
                        If Not IsDBNull(dataZeile("PROJEKTSTRUKTURID".ToUpper())) AndAlso CInt(dataZeile("PROJEKTSTRUKTURID".ToUpper())) > 0 Then
                            projektStrukturID = CInt(dataZeile("PROJEKTSTRUKTURID".ToUpper()))
                        End If

                        If blnErsterProjektDatensatz = False Then
                            Dim node As System.Windows.Forms.TreeNode
                            node = Me.TreeAuswahl.Nodes.Add("PR" & projektID, projektnr & "   " & projektBez, 4, 3)
                            node.Tag = "PR" & projektID
                            node.Nodes.Add("DU" & projektID, Chr(158) & "Dummyknoten Aufträge und Zahlungen", 4, 3)
                        End If


                        If blnErsterStruktDatensatz = False Then

                            ' Only projects whose .BP3OB file exists under the OBJEKT path get a
                            ' grid row.
                            If UexistNet(WinPfad("OBJEKT", False) & projektnr & ".BP3OB", False, False) Then

                                Dim FO_index_ST1 As Integer
                                FO_index_ST1 = FindRowInUserData(C1FlexGrid1, "ST-1")
                                Dim FO_row_ST1 As C1.Win.C1FlexGrid.Row
                                FO_row_ST1 = C1FlexGrid1.Rows(FO_index_ST1)

                                If projektStrukturID > 0 Then 'Projektstrukturknoten sichern
                                    Dim strucRowIndex As Integer
                                    Dim strucRow As C1.Win.C1FlexGrid.Row = Nothing
                                    ' Flexgrid-Index suchen, hier ist
                                    ' nicht die Grid-Rows.index -Reihenfolge von Bedeutung
                                    strucRowIndex = FindRowInUserData(C1FlexGrid1, "ST" & projektStrukturID.ToString)
                                    'Flexgrid-Zeile des Aufbaustrukturknotens ermitteln
                                    If strucRowIndex >= C1FlexGrid1.Rows.Fixed AndAlso strucRowIndex <= C1FlexGrid1.Rows.Count - 1 Then
                                        ' The range check stops an index outside the data rows
                                        ' from being used, so the "ST-1" row remains the parent.
                                        strucRow = C1FlexGrid1.Rows(strucRowIndex)
                                    End If

                                    If Not strucRow Is Nothing Then
                                        FO_row_ST1 = strucRow
                                    End If
                                End If


                                Dim strucRowNode As C1.Win.C1FlexGrid.Node
                                If FO_row_ST1 Is Nothing Then 'Knoten noch nicht vorhanden --> auf 1. Ebene anfügen
                                    ' Appending at the end makes Rows.Count - 1 the new row for
                                    ' the three assignments that follow.
                                    strucRowNode = C1FlexGrid1.Rows.AddNode(0)
                                    Me.C1FlexGrid1.Item(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = projektnr & "   " & projektBez 'Projekt
                                    Me.C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & projektID
                                    Me.C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, Me.ImageList1.Images(4))

                                    ' Dummynode für Aufträge/Zahlungen eintragen
                                    C1FlexGrid1.Rows.AddNode(1)
                                    Me.C1FlexGrid1.Item(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = Chr(158) & "Dummyknoten Aufträge und Zahlungen"
                                    Me.C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "DU" & projektID
                                    Me.C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, Me.ImageList1.Images(4))
                                    RemoveHandler C1FlexGrid1.BeforeCollapse, AddressOf Me.C1FlexGrid1_BeforeCollapse
                                    strucRowNode.Expanded = False
                                    AddHandler C1FlexGrid1.BeforeCollapse, AddressOf Me.C1FlexGrid1_BeforeCollapse
                                Else 'Knoten schon vorhanden

                                    Dim strucRowNode2 As C1.Win.C1FlexGrid.Node
                                    ' The new node is added as the last child, so projects under
                                    ' one structure keep the sorted ProNr order.
                                    strucRowNode2 = FO_row_ST1.Node.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, projektnr & "   " & projektBez)
                                    strucRowNode2.Row.UserData = "PR" & projektID

                                    ' The returned node's Row.Index is used because the row lies
                                    ' inside the parent's subtree, not at the grid's end.
                                    Me.C1FlexGrid1.SetCellImage(strucRowNode2.Row.Index, treeColumnInGrid, Me.ImageList1.Images(4))

                                    Dim KI_Index_PR As Integer
                                    KI_Index_PR = strucRowNode2.Row.Index

                                    'Trotz DummyNode wieder eintragen, damit EreignisReihenfolge eingehalten wird!
                                    'Dummy-Node anfügen, da sonst Knoten nicht ausgeklappt werden kann!
                                    Dim strucNode3 As C1.Win.C1FlexGrid.Node
                                    strucNode3 = strucRowNode2.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, Chr(158) & "Dummyknoten Aufträge und Zahlungen")

                                    C1FlexGrid1.Rows(strucNode3.Row.Index).UserData = "DU" & projektID
                                    Me.C1FlexGrid1.SetCellImage(strucNode3.Row.Index, treeColumnInGrid, Me.ImageList1.Images(4))

                                    ' Uses the same detach and re-attach pattern, so this collapse
                                    ' does not run the form's BeforeCollapse handler.
                                    RemoveHandler C1FlexGrid1.BeforeCollapse, AddressOf Me.C1FlexGrid1_BeforeCollapse
                                    strucRowNode2.Expanded = False
                                    AddHandler C1FlexGrid1.BeforeCollapse, AddressOf Me.C1FlexGrid1_BeforeCollapse
                                End If


                            End If
                        End If

                        alteProjektNr = dataZeile("PROJEKTNR".ToUpper()).ToString()
                    End If

                End If
            Next
            ' Runs once after every project is placed and is skipped if an exception occurred.
            DeleteEmptyStruktures()

        Catch ex As Exception
            ' The message box is the only error report, and the partly built trees are kept.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

End Class
