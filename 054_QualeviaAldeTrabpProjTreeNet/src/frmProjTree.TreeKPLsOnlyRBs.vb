' Fills the form's project navigation (the C1FlexGrid and, in one method, the TreeAuswahl tree)
' from database queries. Each method appends the shared WHEREvonVars filter to its SELECT, reads
' the result as a list of Hashtables, and checks every row with UserHatLeseBerechtigungFromDic
' before adding anything. Each added grid row gets a UserData tag made of a prefix ("PR", "DI",
' "KO") and an id or name, which FindRowInUserData and other code use to find it.
' buildTree_ProjekteMitRBs needs fill_Struktur to run first, so that the structure rows exist to
' nest projects under, and DeleteEmptyStruktures then prunes them. Any exception ends the build
' with a message box, and rows added before it stay.
Imports System
Imports System.Runtime
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Collections
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports BP3KBauwerkParameterListeNET
Imports BPStrukturIdReturnNET
Imports BPCoreLibNET
Imports Qualevia.Allgemein.DB
Imports Qualevia.AldeTra.BP3KMengenNET
Imports Qualevia.AldeTra.BPSearchDialogNET

Partial Public Class frmProjTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Builds a three-level grid of project, then standard (NachLBoderDIN), then BKBNet entry, in a
    ''' single pass over the query rows. It adds a parent row only when the value changes, so it
    ''' depends on the ORDER BY clause to keep each project's rows, and each standard's rows within
    ''' a project, next to each other.
    ''' </summary>
    Private Sub buildTree_ProjekteMitKPLsOnly()
        ' With this set to True, every TreeAuswahl branch below is skipped and only the grid
        ' branches run, because bGridOnly becomes False.
        Dim b_griddebug As Boolean = True
        Dim bGridOnly As Boolean = Not (b_griddebug)       'An bei Kostenkalk
        Dim oProj As New cBaseProjekt
        Dim myList As List(Of Hashtable) = Nothing

        Dim sql As String

        ' The INNER JOIN returns one row per BKBNet entry, so a project with no entry never
        ' appears here.
        sql = "SELECT Projekt.ID AS PROJEKTID, " &
                    "Projekt.ProNr AS PROJEKTNR, " &
                    "Projekt.Probez AS PROJEKTBEZ, " &
                    "Projekt.StrukturID, " &
                    "BKBNet.ID AS BKBNETID, " &
                    "BKBNet.NachLBoderDIN AS BKBNETNACHLBODERDIN, " &
                    "BKBNet.LfdNr AS BKBNETLFDNR, " &
                    "BKBNet.Bezeichnung AS BKBNETBEZEICHNUNG, " &
                    "BKBNet.AktiveSchaetzung AS BKBNETAKTIVESCHAETZUNG, " &
                    "BKBNet.Phase AS BKBNETPHASE, " &
                    "BKBNet.bVergl AS BKBNETBVERGL " &
                  "FROM Projekt INNER JOIN BKBNet " &
                    "ON BKBNet.ProjektID = Projekt.ID " &
                   "WHERE (1 = 1) "
        sql = sql & WHEREvonVars()
        ' The ordering puts projects first, then their standards; within a standard it sorts by
        ' bVergl and then LfdNr, which is the order the entry rows are appended in.
        sql = sql & "ORDER BY Projekt.ProNr, BKBNet.NachLBoderDIN, BKBNet.bVergl, BKBNet.LfdNr "
        Try
            ' Values are looked up by upper-cased column name, so the aliases in the SELECT are
            ' the keys used below.
            myList = BPDBEngine.SetUpSELECT(oProj.FullDatabaseName, sql)

            Dim oldprojnr As String = ""
            Dim oldPrDinName As String = ""
            ' oldprojnr and oldPrDinName carry the last project and group that were shown from one
            ' row to the next. They decide whether a row opens a new parent or only adds an entry.
            For Each oneRow As Hashtable In myList
                ' The project row is added only on the first row of each project number. The
                ' remaining rows of that project skip this block.
                If oldprojnr <> oneRow("PROJEKTNR".ToUpper).ToString Then
                    ' If read access is denied, oldprojnr keeps the previous value, so the
                    ' standard block below also skips every row of this project.
                    If UserHatLeseBerechtigungFromDic("PR", oneRow("PROJEKTNR".ToUpper).ToString, Nothing, False) Then
                        Dim projid As Integer = oneRow("PROJEKTID".ToUpper)
                        Dim projNr As String = oneRow("PROJEKTNR".ToUpper).ToString
                        Dim projBez As String = ""
                        ' Both DBNull and Nothing leave the description empty, so the label is
                        ' just the number followed by three spaces.
                        If Not IsDBNull(oneRow("PROJEKTBEZ".ToUpper)) AndAlso oneRow("PROJEKTBEZ".ToUpper) IsNot Nothing Then projBez = oneRow("PROJEKTBEZ".ToUpper).ToString
                        Dim bkbnetNachLboderDIN As String = ""
                        If Not IsDBNull(oneRow("BKBNETNACHLBODERDIN".ToUpper)) AndAlso oneRow("BKBNETNACHLBODERDIN".ToUpper) IsNot Nothing Then bkbnetNachLboderDIN = oneRow("BKBNETNACHLBODERDIN".ToUpper).ToString

                        If Not b_griddebug Then
                            Me.TreeAuswahl.Nodes.Add("PR" & projid, projNr & "   " & projBez, 4, 3).Tag = "PR" & projid
                        End If

                        If Not bGridOnly Then
                            ' AddNode(0) appends a top-level node row at the end of the grid.
                            ' Rows.Count - 1 is therefore the row just added, and the following
                            ' lines fill it in.
                            C1FlexGrid1.Rows.AddNode(0)
                            C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = projNr & "   " & projBez
                            C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & projid
                            C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(4))
                        End If

                        oldprojnr = projNr
                        ' Cleared, so the next check sees the first standard of this project as a
                        ' new group, also when its name is empty.
                        oldPrDinName = ""
                    End If
                End If

                ' The group key is the project number joined to the standard name, for example
                ' "P100" & "DIN93" gives "P100DIN93". It is compared with oldPrDinName, which was
                ' cleared for the project last shown or set to such a key; rows of a project not
                ' shown get no standard row.
                If oldprojnr = oneRow("PROJEKTNR".ToUpper).ToString AndAlso oldPrDinName <> oneRow("PROJEKTNR".ToUpper).ToString & oneRow("BKBNETNACHLBODERDIN".ToUpper).ToString Then

                    'macht mher sinn, den USER über das BP3KS abzufragen
                    If UserHatLeseBerechtigungFromDic("PR", oneRow("PROJEKTNR".ToUpper).ToString & ".BP3KS", Nothing, False) Then
                        Dim projid As Integer = oneRow("PROJEKTID".ToUpper)
                        Dim projNr As String = oneRow("PROJEKTNR".ToUpper).ToString
                        Dim projBez As String = ""
                        If Not IsDBNull(oneRow("PROJEKTBEZ".ToUpper)) AndAlso oneRow("PROJEKTBEZ".ToUpper) IsNot Nothing Then projBez = oneRow("PROJEKTBEZ".ToUpper).ToString
                        Dim bkbnetNachLboderDIN As String = ""
                        If Not IsDBNull(oneRow("BKBNETNACHLBODERDIN".ToUpper)) AndAlso oneRow("BKBNETNACHLBODERDIN".ToUpper) IsNot Nothing Then bkbnetNachLboderDIN = oneRow("BKBNETNACHLBODERDIN".ToUpper).ToString


                        If Not b_griddebug Then
                            ' The node is added under the last project node, which is the one
                            ' added for this project by the block above.
                            Me.TreeAuswahl.Nodes(Me.TreeAuswahl.Nodes.Count - 1).Nodes.Add("DI" & projid & bkbnetNachLboderDIN, cKoKostenGrpHead.GetAnzeigeNameFromName(bkbnetNachLboderDIN), 4, 3).Tag = "DI" & bkbnetNachLboderDIN
                        End If

                        If Not bGridOnly Then
                            ' Level 1 places the standard under the project row appended just
                            ' before it.
                            C1FlexGrid1.Rows.AddNode(1)
                            C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = cKoKostenGrpHead.GetAnzeigeNameFromName(bkbnetNachLboderDIN)
                            ' The tag holds only the prefix and the standard name, without the
                            ' project id.
                            C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "DI" & bkbnetNachLboderDIN

                            ' Image index by standard name. For example, "DIN81" selects image 3
                            ' of ImageList2, and any name not listed, including an empty one,
                            ' selects 1.
                            Dim imageIndex As Integer = 1
                            Select Case bkbnetNachLboderDIN
                                Case "AKS"
                                    imageIndex = 0
                                Case "DIN06"
                                    imageIndex = 2
                                Case "DIN81"
                                    imageIndex = 3
                                Case "DIN93"
                                    imageIndex = 4
                                Case "$_ELEMENTE_$"
                                    imageIndex = 5
                                Case "LB"
                                    imageIndex = 6
                                Case Else
                                    imageIndex = 1
                            End Select

                            C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList2.Images(imageIndex))
                        End If

                        oldprojnr = projNr
                        oldPrDinName = projNr & bkbnetNachLboderDIN
                    End If
                End If

                ' Every row passing both checks adds one entry row, without comparing against the
                ' previous row. Both checks are repeated here because the first two blocks may
                ' have been skipped for this row.
                If UserHatLeseBerechtigungFromDic("PR", oneRow("PROJEKTNR".ToUpper).ToString, Nothing, False) AndAlso UserHatLeseBerechtigungFromDic("PR", oneRow("PROJEKTNR".ToUpper).ToString & ".BP3KS", Nothing, False) Then
                    Dim projid As Integer = oneRow("PROJEKTID".ToUpper)
                    Dim projNr As String = oneRow("PROJEKTNR".ToUpper).ToString
                    Dim projBez As String = ""
                    If Not IsDBNull(oneRow("PROJEKTBEZ".ToUpper)) AndAlso oneRow("PROJEKTBEZ".ToUpper) IsNot Nothing Then projBez = oneRow("PROJEKTBEZ".ToUpper).ToString
                    Dim bkbnetNachLboderDIN As String = ""
                    If Not IsDBNull(oneRow("BKBNETNACHLBODERDIN".ToUpper)) AndAlso oneRow("BKBNETNACHLBODERDIN".ToUpper) IsNot Nothing Then bkbnetNachLboderDIN = oneRow("BKBNETNACHLBODERDIN".ToUpper).ToString
                    Dim bkbnetBezeichnung As String = ""
                    If Not IsDBNull(oneRow("BKBNETBEZEICHNUNG".ToUpper)) AndAlso oneRow("BKBNETBEZEICHNUNG".ToUpper) IsNot Nothing Then bkbnetBezeichnung = oneRow("BKBNETBEZEICHNUNG".ToUpper).ToString
                    ' LfdNr defaults to 1 when the column is null, which gives the image for the
                    ' first estimate.
                    Dim bkbnetLfdNr As Integer = 1
                    If Not IsDBNull(oneRow("BKBNETLFDNR".ToUpper)) AndAlso oneRow("BKBNETLFDNR".ToUpper) IsNot Nothing Then bkbnetLfdNr = oneRow("BKBNETLFDNR".ToUpper)
                    Dim bkbnetISActiv As Boolean = False
                    If Not IsDBNull(oneRow("BKBNETAKTIVESCHAETZUNG".ToUpper)) AndAlso oneRow("BKBNETAKTIVESCHAETZUNG".ToUpper) IsNot Nothing Then bkbnetISActiv = oneRow("BKBNETAKTIVESCHAETZUNG".ToUpper)
                    Dim bkbnetIstVergl As Boolean = False
                    If Not IsDBNull(oneRow("BKBNETBVERGL".ToUpper)) AndAlso oneRow("BKBNETBVERGL".ToUpper) IsNot Nothing Then bkbnetIstVergl = oneRow("BKBNETBVERGL".ToUpper)
                    ' A null BKBNet ID makes this conversion throw, which ends the whole build
                    ' through the Catch below.
                    Dim bkbnetid As Integer = oneRow("BKBNETID".ToUpper)

                    If Not b_griddebug Then
                        ' These lookups take the last project node and its last child, so they
                        ' expect the two blocks above to have added them.
                        Dim lastProjNode As TreeNode = Me.TreeAuswahl.Nodes(Me.TreeAuswahl.Nodes.Count - 1)
                        Dim lastDINNode As TreeNode = lastProjNode.Nodes(lastProjNode.Nodes.Count - 1)
                        lastDINNode.Nodes.Add("KO" & bkbnetid, bkbnetBezeichnung, 4, 3)
                        lastDINNode.Tag = "KO" & bkbnetid
                    End If

                    If Not bGridOnly Then
                        ' Level 2 nests the entry under the standard row appended most recently.
                        C1FlexGrid1.Rows.AddNode(2)
                        C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = bkbnetBezeichnung
                        C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "KO" & bkbnetid
                        ' LfdNr 1 to 9 maps to images 7 to 15 (for example, 3 gives 9), and any
                        ' other number gives 30.
                        Dim imageIndex As Integer = 1
                        Select Case bkbnetLfdNr
                            Case 1 : imageIndex = 7
                            Case 2 : imageIndex = 8
                            Case 3 : imageIndex = 9
                            Case 4 : imageIndex = 10
                            Case 5 : imageIndex = 11
                            Case 6 : imageIndex = 12
                            Case 7 : imageIndex = 13
                            Case 8 : imageIndex = 14
                            Case 9 : imageIndex = 15
                            Case Else : imageIndex = 30
                        End Select

                        ' The two flags override the number image in this order, so an entry that
                        ' is both active and marked as a comparison shows image 29, not 16.
                        If bkbnetISActiv Then
                            imageIndex = 16
                        End If
                        If bkbnetIstVergl Then
                            imageIndex = 29
                        End If

                        C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList2.Images(imageIndex))
                    End If

                    ' Keeping the group key in step here means the next row of the same project
                    ' and standard does not add a second standard row.
                    oldprojnr = projNr
                    oldPrDinName = projNr & bkbnetNachLboderDIN
                End If
            Next

        Catch ex As Exception
            ' The error text is shown and the method returns. The grid keeps the rows built up to
            ' the failing row.
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Places each project that has TabProRb rows under its structure node in the grid, using the
    ''' structure tree that fill_Struktur builds.
    ''' </summary>
    Private Sub buildTree_ProjekteMitRBs()
        Dim oProj As New cBaseProjekt
        Dim myList As List(Of Hashtable) = Nothing

        Dim sql As String

        ' The join gives one row for each TabProRb row, and the loop adds one project node for
        ' each row returned.
        sql = "SELECT Projekt.ID AS PROJEKTID, " &
                    "Projekt.ProNr AS PROJEKTNR, " &
                    "Projekt.Probez AS PROJEKTBEZ, " &
                    "Projekt.StrukturID, " &
                    "TabProRb.ProjektID AS TABPRORBPROJEKTID " &
                  "FROM Projekt INNER JOIN TabProRb " &
                    "ON TabProRb.ProjektID = Projekt.ID " &
                   "WHERE (1 = 1) "
        sql = sql & WHEREvonVars()
        sql = sql & "ORDER BY Projekt.ProNr "

        Try
            'HIer muss die strukturansicht erst aufgebaut werden, weil sonst FindRowInUserData keine struktur findent.
            fill_Struktur(False)

            ' The query runs after fill_Struktur, so the structure rows already exist when the
            ' first project is placed.
            myList = BPDBEngine.SetUpSELECT(oProj.FullDatabaseName, sql)

            For Each oneRow As Hashtable In myList

                If UserHatLeseBerechtigungFromDic("PR", oneRow("PROJEKTNR".ToUpper).ToString, Nothing, False) Then
                    ' A project is shown only if both the project and its ".BP3RB" item under "RB"
                    ' grant read access.
                    If UserHatLeseBerechtigungFromDic("RB", oneRow("PROJEKTNR".ToUpper).ToString & ".BP3RB", Nothing, False) Then
                        Dim projid As Integer = oneRow("PROJEKTID".ToUpper)
                        Dim projNr As String = oneRow("PROJEKTNR".ToUpper).ToString
                        Dim projBez As String = ""
                        If Not IsDBNull(oneRow("PROJEKTBEZ".ToUpper)) AndAlso oneRow("PROJEKTBEZ".ToUpper) IsNot Nothing Then projBez = oneRow("PROJEKTBEZ".ToUpper).ToString

                        ' A null or non-positive StrukturID leaves 0, which keeps the project
                        ' under the "ST-1" row. The IsDBNull check runs first, so CInt never sees
                        ' a DBNull.
                        Dim struktid As Integer = 0
                        If Not IsDBNull(oneRow("STRUKTURID".ToUpper)) AndAlso CInt(oneRow("STRUKTURID".ToUpper)) > 0 Then struktid = oneRow("STRUKTURID".ToUpper)


                        ' The row tagged "ST-1" is the default parent, used when the project has
                        ' no structure or its structure row is not found.
                        Dim rowIndexOfStruct = FindRowInUserData(Me.C1FlexGrid1, "ST-1")
                        Dim oRow As C1.Win.C1FlexGrid.Row = C1FlexGrid1.Rows(rowIndexOfStruct)

                        ' For example, StrukturID 12 looks for the row tagged "ST12" and uses it
                        ' as the parent if it exists.
                        If struktid > 0 Then
                            Dim rowIndexOfInStrut2 = FindRowInUserData(Me.C1FlexGrid1, "ST" & struktid.ToString)
                            Dim oRowinStrut2 As C1.Win.C1FlexGrid.Row = C1FlexGrid1.Rows(rowIndexOfInStrut2)
                            If oRowinStrut2 IsNot Nothing Then
                                oRow = oRowinStrut2
                            End If
                        End If

                        'Jetzt den passenden Knoten in der Struktur finden und entsprechend hinzufügen.

                        Dim nde As C1.Win.C1FlexGrid.Node = oRow.Node.AddNode(C1.Win.C1FlexGrid.NodeTypeEnum.LastChild, projNr & "   " & projBez)
                        ' The new node's row index is read from the node itself, because the row
                        ' is inserted inside the parent's subtree and not at the end of the grid.
                        C1FlexGrid1.Rows(nde.Row.Index).UserData = "PR" & projid
                        C1FlexGrid1.SetCellImage(nde.Row.Index, treeColumnInGrid, ImageList1.Images(4))
                    End If
                End If
            Next

            ' Runs after all projects are placed, so only structure rows that received no project
            ' remain to be removed.
            DeleteEmptyStruktures()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a flat list of projects that have TabProRb rows. Each project goes into both
    ''' TreeAuswahl and the grid at top level, with no structure nesting.
    ''' </summary>
    Private Sub buildTree_ProjekteMitRBsOnly()
        Dim oProj As New cBaseProjekt
        Dim myList As List(Of Hashtable) = Nothing

        Dim sql As String

        sql = "SELECT Projekt.ID AS PROJEKTID, " &
                    "Projekt.ProNr AS PROJEKTNR, " &
                    "Projekt.Probez AS PROJEKTBEZ, " &
                    "Projekt.StrukturID, " &
                    "TabProRb.ProjektID AS TABPRORBPROJEKTID " &
                  "FROM Projekt INNER JOIN TabProRb " &
                    "ON TabProRb.ProjektID = Projekt.ID " &
                   "WHERE (1 = 1) "
        ' The query is the same as in buildTree_ProjekteMitRBs, but no fill_Struktur call comes
        ' first, because no structure rows are needed here.
        sql = sql & WHEREvonVars()
        sql = sql & "ORDER BY Projekt.ProNr "

        Try
            myList = BPDBEngine.SetUpSELECT(oProj.FullDatabaseName, sql)

            For Each oneRow As Hashtable In myList

                If UserHatLeseBerechtigungFromDic("PR", oneRow("PROJEKTNR".ToUpper).ToString, Nothing, False) Then
                    If UserHatLeseBerechtigungFromDic("RB", oneRow("PROJEKTNR".ToUpper).ToString & ".BP3RB", Nothing, False) Then
                        Dim projid As Integer = oneRow("PROJEKTID".ToUpper)
                        Dim projNr As String = oneRow("PROJEKTNR".ToUpper).ToString
                        Dim projBez As String = ""
                        If Not IsDBNull(oneRow("PROJEKTBEZ".ToUpper)) AndAlso oneRow("PROJEKTBEZ".ToUpper) IsNot Nothing Then projBez = oneRow("PROJEKTBEZ".ToUpper).ToString
                        ' The tree node uses "PR" and the project id as both key and Tag. Image 4
                        ' is the normal image and image 3 the selected one.
                        Me.TreeAuswahl.Nodes.Add("PR" & projid, projNr & "   " & projBez, 4, 3).Tag = "PR" & projid
                        ' Each project becomes a level-0 grid row appended at the end, so
                        ' Rows.Count - 1 addresses it on the next lines.
                        C1FlexGrid1.Rows.AddNode(0)
                        C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = projNr & "   " & projBez
                        C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & projid
                        C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(4))
                    End If
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

End Class
