' Fills the C1FlexGrid1 outline with projects and their cost records from a join of Projekt and
' BKBNet, placing each project under its structure row and showing only what the user may read.
' buildTree_ProjekteMitKPLs first loads the structure rows through fill_Struktur, then runs one
' query sorted by project, group, comparison flag and running number. It walks the rows while
' remembering the last project and group key seen. Each row can add up to three levels: a project
' row, a group row under it and a record row under the group, with rowPrjInGrid and rowKstInGrid
' carrying the parent rows between iterations. DeleteEmptyStruktures runs last to drop structure
' rows that received no projects.
Imports BPStrukturIdReturn
Imports Bauplan
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports BPCoreLib
Imports BPSearchDialogNET

Partial Public Class frmProjTree

    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Relies on the query order: a project or group row is added only when the project number or
    ''' the project-plus-group key differs from the previous row, so rows must arrive grouped by
    ''' those columns.
    ''' </summary>
    Private Sub buildTree_ProjekteMitKPLs()
        ' hier werden zunächst alle Projekte bis einschließlich einer möglichen
        ' Struktur angezeigt, da diese für die Bereiche benötigt werden

        Dim bWithTree As Boolean = True
        ' With bWithTree True, every If Not bWithTree block is skipped, so the TreeAuswahl
        ' branches do not run and only the If Not bWithGrid blocks fill the grid.
        Dim bWithGrid As Boolean = Not bWithTree

        ' Datenbank-Strukturkette erstellen
        Dim baseProjekt As New cBaseProjekt
        Dim colHT As List(Of Collections.Hashtable) = Nothing
        ' Each result row is one BKBNet record with its project columns repeated; the aliases are
        ' the uppercase keys read from each Hashtable below. WHERE (1 = 1) gives the filter text
        ' from wHEREvonVars a clause to follow.
        Dim strSQL As String = "" _
            & "SELECT Projekt.ID AS PROJEKTID, Projekt.ProNr AS PROJEKTNR, Projekt.Probez AS PROJEKTBEZ, " _
            & "Projekt.StrukturID, " _
            & "BKBNet.ID AS BKBNETID, BKBNet.NachLBoderDIN AS BKBNETNACHLBODERDIN, BKBNet.LfdNr AS BKBNETLFDNR, " _
            & "BKBNet.Bezeichnung AS BKBNETBEZEICHNUNG, BKBNet.AktiveSchaetzung AS BKBNETAKTIVESCHAETZUNG, " _
            & "BKBNet.Phase AS BKBNETPHASE, BKBNet.bVergl AS BKBNETBVERGL " _
            & "FROM Projekt INNER JOIN BKBNet ON BKBNet.ProjektID = Projekt.ID " _
            & "WHERE (1 = 1) "

        strSQL &= wHEREvonVars()
        ' Sorting by ProNr then NachLBoderDIN keeps all records of a project, and within it all
        ' records of a group, consecutive, which the change detection in the loop depends on;
        ' bVergl then LfdNr set the order of record rows within a group.
        strSQL &= "ORDER BY Projekt.ProNr, BKBNet.NachLBoderDIN, BKBNet.bVergl, BKBNet.LfdNr "

        ' Carried across iterations: group rows are added under rowPrjInGrid and record rows under
        ' rowKstInGrid, the rows most recently added at those levels.
        Dim rowPrjInGrid As Integer = 0
        Dim rowKstInGrid As Integer = 0

        Try

            '' ich muß hier immer die gesamten Strukturen einlesen, da ich nur darüber Gruppenberechtigungen abfragen kann,
            '' ich habe die Sichten nicht eingeschränkt weil mit der Historischen Baustruktur eine Projektesuche mit allen
            '' Projekten in der gleichen Baustruktur sinnvoll war

            fill_Struktur(False)

            ' The structure rows are loaded by fill_Struktur before this query because the project
            ' rows below look them up by their ST user data.
            colHT = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(baseProjekt.FullDatabaseName, strSQL)

            ' Project number of the last project row added; it changes only when a project passes
            ' the read check.
            Dim strNextProjNr As String = ""
            ' Project number joined with group name for the last group row added, e.g. P1 and
            ' DIN06 give P1DIN06.
            Dim strNextKstNameNeu As String = ""

            For Each ht As Collections.Hashtable In colHT

                Dim bAnzeigeMöglichProj As Boolean = False
                Dim bAnzeigeMöglichKst As Boolean = False

                ' The project permission is checked on the first row of a project; later rows of
                ' the same project leave bAnzeigeMöglichProj False, so no second project row is
                ' added. If the check fails, strNextProjNr keeps its old value and the next row of
                ' that project is checked again.
                If strNextProjNr <> ht("PROJEKTNR".ToUpper).ToString Then
                    bAnzeigeMöglichProj = UserHatLeseBerechtigungFromDic("PR", ht("PROJEKTNR".ToUpper).ToString, Nothing, False)
                End If

                '*****************************************************************************************
                '*** Projektknoten anlegen
                '*****************************************************************************************
                If bAnzeigeMöglichProj Then
                    Dim intPrjID As Integer = ht("PROJEKTID".ToUpper)
                    Dim strPrjNr As String = ht("PROJEKTNR".ToUpper).ToString
                    Dim strProjbez As String = ""
                    If Not IsDBNull(ht("PROJEKTBEZ".ToUpper)) AndAlso ht("PROJEKTBEZ".ToUpper) IsNot Nothing Then
                        strProjbez = ht("PROJEKTBEZ".ToUpper).ToString
                    End If
                    Dim intStrID As Integer = 0
                    ' A null or non-positive StrukturID leaves intStrID at 0, so the project stays
                    ' under the ST-1 row.
                    If Not IsDBNull(ht("STRUKTURID".ToUpper)) Then
                        If CInt(ht("STRUKTURID".ToUpper)) > 0 Then
                            intStrID = ht("STRUKTURID".ToUpper)
                        End If
                    End If

                    '* KG anhängen
                    Dim strKstGruppe As String = ""
                    If Not IsDBNull(ht("BKBNETNACHLBODERDIN".ToUpper)) AndAlso ht("BKBNETNACHLBODERDIN".ToUpper) IsNot Nothing Then
                        strKstGruppe = ht("BKBNETNACHLBODERDIN".ToUpper).ToString
                    End If

                    '*********************************************************************************
                    '*****TREE*****
                    '*********************************************************************************
                    If Not bWithTree Then
                        TreeAuswahl.Nodes.Add("PR" & intPrjID, strPrjNr & "   " & strProjbez, 4, 3).Tag = "PR" & intPrjID
                    End If

                    '*********************************************************************************
                    '*****GRID*****
                    '*********************************************************************************
                    If Not bWithGrid Then
                        ' The default parent is the row with user data ST-1; a project with a
                        ' StrukturID moves under the row ST plus that ID when FindRowInUserData
                        ' returns a row above -1, otherwise it stays under ST-1.
                        Dim rowStruct As Integer = FindRowInUserData(C1FlexGrid1, "ST-1")
                        Dim row As Row = C1FlexGrid1.Rows(rowStruct)
                        If intStrID > 0 Then
                            Dim rowNext As Integer = FindRowInUserData(C1FlexGrid1, "ST" & intStrID.ToString)
                            If rowNext > -1 Then
                                Dim rowActStruct As Row = C1FlexGrid1.Rows(rowNext)
                                If rowActStruct IsNot Nothing Then row = rowActStruct
                            End If
                        End If
                        ' Without a parent row the project becomes a new top-level node at level 0
                        ' at the end of the grid.
                        If row Is Nothing Then
                            C1FlexGrid1.Rows.AddNode(0)
                            C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = strPrjNr & "   " & strProjbez
                            C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & intPrjID
                            C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, Me.ImageList1.Images(4))
                            rowPrjInGrid = C1FlexGrid1.Rows.Count - 1
                        Else
                            ' LastChild puts the project after the parent's existing children, so
                            ' projects under one structure appear in query order; image 4 of
                            ' ImageList1 marks project rows.
                            Dim snode As Node = row.Node.AddNode(NodeTypeEnum.LastChild, strPrjNr & "   " & strProjbez)
                            snode.Row.UserData = "PR" & intPrjID
                            C1FlexGrid1.SetCellImage(snode.Row.Index, treeColumnInGrid, Me.ImageList1.Images(4))
                            rowPrjInGrid = snode.Row.Index
                        End If
                        ' Row Tagg muss immer gesetzt sein, wegen der Rechte-Prüfung 
                    End If

                    '*********************************************************************************

                    strNextProjNr = strPrjNr
                    ' The group check below always runs on the row that adds a new project, so its
                    ' first group is added even when the group name is empty.
                    strNextKstNameNeu = strPrjNr
                End If

                ' A group row is considered for a row of the last added project when that project
                ' was added on this very row or when its project number plus group name differs
                ' from the last group key. Example: after P1DIN06, a P1 row with group LB gives
                ' P1LB and adds a group, while a second P1 DIN06 row does not. A DBNull group
                ' compares as empty text here.
                If strNextProjNr = ht("PROJEKTNR".ToUpper).ToString AndAlso
                   (bAnzeigeMöglichProj OrElse strNextKstNameNeu <> ht("PROJEKTNR".ToUpper).ToString & ht("BKBNETNACHLBODERDIN".ToUpper).ToString) Then
                    ' The KS permission uses the project number with .BP3KS appended, so it is the
                    ' same for every group of a project; the record block below asks the same
                    ' question, so a failed check adds neither group nor record rows.
                    bAnzeigeMöglichKst = UserHatLeseBerechtigungFromDic("KS", ht("PROJEKTNR".ToUpper).ToString & ".BP3KS", Nothing, False)
                End If

                '*****************************************************************************************
                '*** Kostengruppen anhängen
                '*****************************************************************************************
                If bAnzeigeMöglichKst Then
                    Dim intPrjID As Integer = ht("PROJEKTID".ToUpper)
                    Dim strPrjNr As String = ht("PROJEKTNR".ToUpper).ToString
                    Dim strProjbez As String = ""
                    If Not IsDBNull(ht("PROJEKTBEZ".ToUpper)) AndAlso ht("PROJEKTBEZ".ToUpper) IsNot Nothing Then
                        strProjbez = ht("PROJEKTBEZ".ToUpper).ToString
                    End If
                    Dim strKstGruppe As String = ""
                    If Not IsDBNull(ht("BKBNETNACHLBODERDIN".ToUpper)) AndAlso ht("BKBNETNACHLBODERDIN".ToUpper) IsNot Nothing Then
                        strKstGruppe = ht("BKBNETNACHLBODERDIN".ToUpper).ToString
                    End If

                    '*********************************************************************************
                    '*****TREE*****
                    '*********************************************************************************
                    If Not bWithTree Then
                        TreeAuswahl.Nodes(TreeAuswahl.Nodes.Count - 1).Nodes.Add("DI" & intPrjID & strKstGruppe,
                                cKoKostenGrpHead.GetAnzeigeNameFromName(strKstGruppe), 4, 3).Tag = "DI" & strKstGruppe
                    End If
                    '*********************************************************************************
                    '*****GRID*****
                    '*********************************************************************************
                    If Not bWithGrid Then
                        Dim rowAktProj As Integer = rowPrjInGrid

                        ' The group row hangs under rowPrjInGrid, the project row added on this or
                        ' an earlier row of the same project; its user data holds only DI and the
                        ' group name, without the project ID.
                        Dim lNode As Node = C1FlexGrid1.Rows(rowAktProj).Node.AddNode(NodeTypeEnum.LastChild, cKoKostenGrpHead.GetAnzeigeNameFromName(strKstGruppe))
                        lNode.Row.UserData = "DI" & strKstGruppe
                        Dim iCnt As Integer = 1
                        ' Maps the group name to an ImageList2 index from 0 to 6; any unlisted
                        ' name, including an empty one, uses index 1.
                        Select Case strKstGruppe
                            Case "AKS"
                                iCnt = 0
                            Case "DIN06"
                                iCnt = 2
                            Case "DIN81"
                                iCnt = 3
                            Case "DIN93"
                                iCnt = 4
                            Case "$_ELEMENTE_$"
                                iCnt = 5
                            Case "LB"
                                iCnt = 6
                            Case Else
                                iCnt = 1
                        End Select
                        C1FlexGrid1.SetCellImage(lNode.Row.Index, treeColumnInGrid, Me.ImageList2.Images(iCnt))
                        ' Row Tagg muss immer gesetzt sein, wegen der Rechte-Prüfung 

                        rowKstInGrid = lNode.Row.Index

                    End If

                    '*****************************************************************************************
                    strNextProjNr = strPrjNr
                    ' Saving the joined key makes later rows with the same group skip the group
                    ' step and add their records under rowKstInGrid.
                    strNextKstNameNeu = strPrjNr & strKstGruppe
                End If

                '*****************************************************************************************
                '*** Nutzungsebenen inkludieren
                '*****************************************************************************************
                If UserHatLeseBerechtigungFromDic("PR", ht("PROJEKTNR".ToUpper).ToString, Nothing, False) AndAlso
                   UserHatLeseBerechtigungFromDic("KS", ht("PROJEKTNR".ToUpper).ToString & ".BP3KS", Nothing, False) Then

                    ' This block runs for every row whose project and KS permissions both pass,
                    ' calling both checks again on each row instead of reusing the earlier
                    ' results, and adds one record row per BKBNet record.
                    Dim intPrjID As Integer = ht("PROJEKTID".ToUpper)
                    Dim strPrjNr As String = ht("PROJEKTNR".ToUpper).ToString
                    Dim strProjbez As String = ""
                    If Not IsDBNull(ht("PROJEKTBEZ".ToUpper)) AndAlso ht("PROJEKTBEZ".ToUpper) IsNot Nothing Then
                        strProjbez = ht("PROJEKTBEZ".ToUpper).ToString
                    End If
                    Dim strKstGruppe As String = ""
                    If Not IsDBNull(ht("BKBNETNACHLBODERDIN".ToUpper)) AndAlso ht("BKBNETNACHLBODERDIN".ToUpper) IsNot Nothing Then
                        strKstGruppe = ht("BKBNETNACHLBODERDIN".ToUpper).ToString
                    End If
                    Dim strKST As String = ""
                    If Not IsDBNull(ht("BKBNETBEZEICHNUNG".ToUpper)) AndAlso ht("BKBNETBEZEICHNUNG".ToUpper) IsNot Nothing Then
                        strKST = ht("BKBNETBEZEICHNUNG".ToUpper).ToString
                    End If
                    Dim intLfdNr As Integer = 1
                    If Not IsDBNull(ht("BKBNETLFDNR".ToUpper)) AndAlso ht("BKBNETLFDNR".ToUpper) IsNot Nothing Then
                        ' A null LfdNr is treated as 1, which selects image 7 below.
                        intLfdNr = ht("BKBNETLFDNR".ToUpper)
                    End If
                    Dim bAktSch As Boolean = False
                    If Not IsDBNull(ht("BKBNETAKTIVESCHAETZUNG".ToUpper)) AndAlso ht("BKBNETAKTIVESCHAETZUNG".ToUpper) IsNot Nothing Then
                        bAktSch = ht("BKBNETAKTIVESCHAETZUNG".ToUpper)
                    End If
                    Dim bIstVergl As Boolean = False
                    If Not IsDBNull(ht("BKBNETBVERGL".ToUpper)) AndAlso ht("BKBNETBVERGL".ToUpper) IsNot Nothing Then
                        bIstVergl = ht("BKBNETBVERGL".ToUpper)
                    End If

                    Dim intKST As Integer = ht("BKBNETID".ToUpper)

                    '*********************************************************************************
                    '*****TREE*****
                    '*********************************************************************************
                    If Not bWithTree Then
                        Dim myPrjNode As System.Windows.Forms.TreeNode = TreeAuswahl.Nodes(TreeAuswahl.Nodes.Count - 1)
                        Dim mykstNode As TreeNode = myPrjNode.Nodes(myPrjNode.Nodes.Count - 1)

                        mykstNode.Nodes.Add("KO" & intKST, strKST, 4, 3)
                        mykstNode.Tag = "KO" & intKST
                    End If

                    '*********************************************************************************
                    '*****GRID*****
                    '*********************************************************************************
                    If Not bWithGrid Then
                        Dim rowAktKST As Integer = rowKstInGrid

                        ' The record row goes under rowKstInGrid, the group row most recently
                        ' added; the ORDER BY ensures that group belongs to this row's project and
                        ' group name.
                        Dim lNode As Node = C1FlexGrid1.Rows(rowAktKST).Node.AddNode(NodeTypeEnum.LastChild, strKST)
                        lNode.Row.UserData = "KO" & intKST

                        Dim iCnt As Integer = 1

                        ' Running numbers 1 to 9 map to ImageList2 indexes 7 to 15 and any other
                        ' value to 30; the two flags below then override this, bVergl last.
                        ' Example: LfdNr 3 gives 9, with AktiveSchaetzung set it becomes 16, and
                        ' with bVergl also set it ends at 29.
                        Select Case intLfdNr
                            Case 1
                                iCnt = 7
                            Case 2
                                iCnt = 8
                            Case 3
                                iCnt = 9
                            Case 4
                                iCnt = 10
                            Case 5
                                iCnt = 11
                            Case 6
                                iCnt = 12
                            Case 7
                                iCnt = 13
                            Case 8
                                iCnt = 14
                            Case 9
                                iCnt = 15
                            Case Else
                                iCnt = 30
                        End Select
                        If bAktSch Then
                            iCnt = 16
                        End If
                        If bIstVergl Then
                            iCnt = 29
                        End If

                        C1FlexGrid1.SetCellImage(lNode.Row.Index, treeColumnInGrid, Me.ImageList2.Images(iCnt))
                        ' Row Tagg muss immer gesetzt sein, wegen der Rechte-Prüfung 

                    End If
                    '*****************************************************************************************

                    strNextProjNr = strPrjNr
                    ' The keys are set again here so they match this row even when the group block
                    ' did not run for it.
                    strNextKstNameNeu = strPrjNr & strKstGruppe

                End If

            Next


            ' Runs only after all rows were processed, so a structure row is removed only if no
            ' project from any row landed under it.
            DeleteEmptyStruktures()

        Catch ex As Exception
            ' Any exception ends the build here: rows added so far stay in the grid and
            ' DeleteEmptyStruktures is not called.
            MessageBox.Show(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Removes structure rows, recognised by user data starting with ST, whose outline node has no
    ''' child nodes.
    ''' </summary>
    Private Sub DeleteEmptyStruktures()
        With Me.C1FlexGrid1
            ' Walking from the last row up to the first non-fixed row keeps removals from shifting
            ' rows still to be visited; since child rows follow their parent, children are removed
            ' before their parent is checked, so a structure holding only empty structures goes as
            ' well.
            For i As Integer = (.Rows.Count - 1) To .Rows.Fixed Step -1
                Dim r As Row = .Rows(i)
                If r.UserData IsNot Nothing Then
                    ' Rows without user data are skipped, and rows whose user data starts with PR,
                    ' DI or KO are left in place.
                    If r.UserData.ToString.Substring(0, 2) = "ST" Then
                        If r.Node.Children = 0 Then
                            .RemoveItem(i)
                        End If
                    End If
                End If
            Next
        End With
    End Sub

End Class
