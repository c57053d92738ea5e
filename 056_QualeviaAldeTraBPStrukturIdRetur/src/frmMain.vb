Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.UserLogin
Imports Qualevia.Allgemein.UserLogin.LoginDaten
Imports Qualevia.Allgemein.DB
Imports Qualevia.Allgemein.ModAllgTranNet
Imports Qualevia.Allgemein.ModAllgemeinNT
Public Class frmMain


    Public StrukturID As Integer
    Public StrukturBezeichnung As String
    Public ArchivID As Integer
    ''' <summary>
    ''' Filled by TreeGruppen_AfterSelect from the selected node's Tag through Val, which reads only
    ''' the leading number, so a Tag of "42;take_yes" gives 42.
    ''' </summary>
    Public ID_selected As Integer
    ''' <summary>
    ''' Set to True only by cmdOK_Click, after the selected node passed the take_yes check, and set
    ''' to False by cmdCancel_Click; callers read it after the form has closed.
    ''' </summary>
    Public OK_Pressed As Boolean


    ''' <summary>
    ''' Reads every Projektverwaltung row, sorted by StrukturBez when bSortNachHier is True and by
    ''' LfdNr otherwise, and hands the rows to Fill_StrukturRek. Siblings appear in the tree in this
    ''' row order. A failed query shows its message and returns False.
    ''' </summary>
    Public Function Fill_Struktur(bSortNachHier As Boolean) As Boolean
        Dim sqlString As String
        Dim cBasePrj As New cBaseProjekt
        Dim RetCol_StrukDaten As List(Of Hashtable) = Nothing

        LoginOkNET("")
        ' The permission dictionary is loaded only while it is empty, so later calls reuse the
        ' entries already loaded.
        If dicUserBerechtigungen.Count = 0 Then
            Fill_dicUserBerechtigungen("STRUKTUR_ONLY", Nothing)
        End If

        sqlString = "SELECT ID, StrukturBez, ParentKey FROM Projektverwaltung "
        If bSortNachHier = True Then
            sqlString = sqlString & "ORDER BY StrukturBez "
        Else
            sqlString = sqlString & "ORDER BY LfdNr "
        End If

        Try
            RetCol_StrukDaten = BPDBEngine.SetUpSELECT(cBasePrj.FullDatabaseName, sqlString)
        Catch bpException As Exception
            MessageBox.Show(bpException.Message)
            Return False
        End Try


        ' With no rows the tree stays untouched and the function ends without a Return, so it
        ' yields the Boolean default False.
        If RetCol_StrukDaten.Count >= 1 Then


            With TreeGruppen
                .CheckBoxes = False
                .ShowLines = True
                .ShowPlusMinus = True
                .ShowRootLines = True
                .Indent = 9
            End With

            'ArchivID lesen
            ArchivID = Read_Archiv_Id()

            ' A parent ID of 0 with no parent node makes the rows whose ParentKey is 0 the root
            ' nodes.
            Fill_StrukturRek(RetCol_StrukDaten, Nothing, 0)

            Return True
        End If
    End Function

    ''' <summary>
    ''' Each call scans the whole list for rows whose ParentKey equals parParentID, adds them under
    ''' parParentNode or at the tree root, and recurses with each child's ID. Rows whose parent
    ''' chain never reaches 0 are never shown. A chain of ParentKeys that loops back on itself would
    ''' make the recursion endless.
    ''' </summary>
    Public Function Fill_StrukturRek(parCollectionOfStruk As List(Of Hashtable), parParentNode As TreeNode, parParentID As Integer) As Boolean

        Dim StrukturBez As String = ""
        Dim StrukturID As Integer
        Dim currentNode As TreeNode = parParentNode
        Dim nodeToAdd As TreeNode
        Dim currentlistOfChilds As New List(Of Hashtable)
        currentlistOfChilds.Clear()
        Dim checkStruktur As Hashtable

        StrukturID = 0

        For Each checkStruktur In parCollectionOfStruk
            ' Columns are looked up by upper-case names such as PARENTKEY, so the row hashtables
            ' have to carry their keys in upper case.
            If CInt(checkStruktur("ParentKey".ToUpper)) = parParentID Then
                currentlistOfChilds.Add(checkStruktur)
            End If
        Next


        ' At the root level no ArchivID check is made. Only children of existing nodes are
        ' filtered.
        If currentNode Is Nothing Then
            For Each subStruktur In currentlistOfChilds
                StrukturBez = IIf(IsDBNull(subStruktur("StrukturBez".ToUpper)), "", subStruktur("StrukturBez".ToUpper).ToString).ToString
                StrukturID = subStruktur("ID".ToUpper)

                ' The node key is "S" plus the ID, for example "S42". TreeAufsetzen searches for
                ' nodes by this key.
                currentNode = Me.TreeGruppen.Nodes.Add("S" & StrukturID, StrukturBez)

                ' A readable structure gets image 1, shown as 0 when selected, and the Tag
                ' "42;take_yes". An unreadable one gets image 2 in both states and the Tag
                ' "42;take_no". cmdOK_Click and ToolStripButton2_Click look for the take_yes
                ' suffix.
                If UserHatLeseBerechtigungFromDic("ST", StrukturID.ToString, Nothing, False) = True Then
                    currentNode.SelectedImageIndex = 0
                    currentNode.ImageIndex = 1
                    currentNode.Tag = StrukturID.ToString & ";take_yes"
                Else
                    currentNode.SelectedImageIndex = 2
                    currentNode.ImageIndex = 2
                    currentNode.Tag = StrukturID.ToString & ";take_no"
                End If

                currentNode.Expand()

                Fill_StrukturRek(parCollectionOfStruk, currentNode, StrukturID)
            Next
        Else
            For Each subStruktur In currentlistOfChilds

                ' Skipping the archive row also skips its whole subtree, because the recursion
                ' never descends into it.
                If CInt(subStruktur("ID".ToUpper)) <> ArchivID Then
                    StrukturBez = IIf(IsDBNull(subStruktur("StrukturBez".ToUpper)), "", subStruktur("StrukturBez".ToUpper).ToString).ToString
                    StrukturID = subStruktur("ID".ToUpper)
                    nodeToAdd = Nothing
                    nodeToAdd = currentNode.Nodes.Add("S" & StrukturID, StrukturBez)

                    If UserHatLeseBerechtigungFromDic("ST", StrukturID.ToString, Nothing, False) = True Then
                        nodeToAdd.SelectedImageIndex = 0
                        nodeToAdd.ImageIndex = 1
                        nodeToAdd.Tag = StrukturID.ToString & ";take_yes"
                    Else
                        nodeToAdd.SelectedImageIndex = 2
                        nodeToAdd.ImageIndex = 2
                        nodeToAdd.Tag = StrukturID.ToString & ";take_no"
                    End If
                    nodeToAdd.Expand()

                    Fill_StrukturRek(parCollectionOfStruk, nodeToAdd, StrukturID)
                End If
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Finds the node keyed "S" plus iStrukID at any depth, selects it and focuses the tree. If no
    ''' node has that key, the current selection stays as it is.
    ''' </summary>
    Public Function TreeAufsetzen(iStrukID As Integer) As Boolean
        Dim loc_knoten As TreeNode

        loc_knoten = Nothing
        If TreeGruppen.Nodes.Find("S" & iStrukID, True).Length > 0 Then
            loc_knoten = TreeGruppen.Nodes.Find("S" & iStrukID, True)(0)
        End If

        If loc_knoten Is Nothing = False Then
            TreeGruppen.SelectedNode = loc_knoten
            TreeGruppen.Select()
        End If

    End Function


    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting_FRMMainLocationSize()
    End Sub

    Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        LoadSetting_FRMMainLocationSize()
    End Sub


    Private Sub LoadSetting_FRMMainLocationSize()
        Dim stReadIniString As String

        ' This reads the same section and key that SaveSetting_FRMMainLocationSize writes. An
        ' empty string is passed when nothing is stored yet.
        stReadIniString = Bechwin_Eintrag("BPStrukturIdReturn", "FRMMainLocationSize", "")
        LoadSettingStringToForm(Me, stReadIniString)

    End Sub

    Private Sub SaveSetting_FRMMainLocationSize()
        Dim stWriteIniString As String

        ' Saving is skipped while the form is minimized, so the last normal position and size are
        ' kept.
        If Me.WindowState <> FormWindowState.Minimized Then
            stWriteIniString = BuildSettingsStringOfForm(Me)
            Call Bechwin_Schreiben("BPStrukturIdReturn", "FRMMainLocationSize", stWriteIniString)
        End If
    End Sub

    Private Sub TreeGruppen_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeGruppen.AfterSelect
        ID_selected = Val(TreeGruppen.SelectedNode.Tag)
        ' This runs for take_no nodes as well, so these fields may name a structure the user
        ' cannot read; OK_Pressed tells whether the choice was accepted.
        StrukturBezeichnung = TreeGruppen.SelectedNode.Text
    End Sub

    Private Sub TreeGruppen_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeGruppen.NodeMouseClick

    End Sub


    Private Sub cmdOK_Click(sender As Object, e As System.EventArgs) Handles cmdOK.Click
        ' A node must be selected, because SelectedNode.Tag is read without a check.
        If InStr(TreeGruppen.SelectedNode.Tag.ToString, "take_yes") > 0 Then
            Me.Tag = "OK"
            OK_Pressed = True
            Me.Close()
        Else
            MessageBox.Show(Trt("Berechtigung in Projektorganisation fehlt!"), Trt("Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub


    ''' <summary>
    ''' Walks the subtree depth-first and shows each descendant's text in a message box before
    ''' descending into it.
    ''' </summary>
    Private Shared Sub Sub_nodes(ByVal loc_knoten As TreeNode)
        ' Diese Sub stellt das Test-Testprogramm zur Suche eines Knotens dar
        Dim subnode As TreeNode
        For Each subnode In loc_knoten.Nodes
            MsgBox(subnode.Text)
            Sub_nodes(subnode)
        Next subnode

    End Sub


    Private Sub cmdCancel_Click(sender As Object, e As System.EventArgs) Handles cmdCancel.Click

        ' ID_selected keeps its last value on cancel, so callers have to check OK_Pressed or Tag
        ' rather than the ID.
        Me.Tag = "CANCEL"
        OK_Pressed = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' Only the first ProVers row is read. NULL gives 0, and an empty result leaves the default 0.
    ''' </summary>
    Public Function Read_Archiv_Id() As Integer
        Dim sqlString As String
        Dim RetColl As List(Of Hashtable)
        Dim cBasePrj As New cBaseProjekt

        sqlString = "SELECT Vers_ArchivID FROM ProVers"
        RetColl = BPDBEngine.SetUpSELECT(cBasePrj.FullDatabaseName, sqlString)

        For Each RetHash In RetColl
            If IsDBNull(RetHash("Vers_ArchivID".ToUpper)) = True Then
                Read_Archiv_Id = 0
            Else
                Read_Archiv_Id = RetHash("Vers_ArchivID".ToUpper)
            End If
            Exit For
        Next

    End Function

    Private Sub BeendenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        ' Passes its arguments straight to cmdCancel_Click, so it behaves exactly like the Cancel
        ' button.
        Call cmdCancel_Click(sender, e)
    End Sub

    Private Sub ToolStripButton2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton2.Click
        ' The take_yes check is repeated in cmdOK_Click, so a node that passes here is accepted
        ' there as well.
        If InStr(TreeGruppen.SelectedNode.Tag.ToString, "take_yes") > 0 Then
            Call cmdOK_Click(sender, e)
        Else
            MessageBox.Show(Trt("Berechtigung in Projektorganisation fehlt!"), Trt("Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        Call cmdCancel_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Because this also handles Load, the layout is applied before the form is first shown. For a
    ''' client area of 400 by 300, the tree becomes 400 by 220 and both buttons are placed at top
    ''' 260. Cancel sits 15 pixels from the right edge, with OK 10 pixels to its left.
    ''' </summary>
    Private Sub frmMain_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize, Me.Load
        TreeGruppen.Width = Me.ClientSize.Width

        cmdCancel.Left = Me.ClientSize.Width - cmdCancel.Width - 15
        cmdOK.Left = cmdCancel.Left - cmdOK.Width - 10

        TreeGruppen.Height = Me.ClientSize.Height - 80
        cmdCancel.Top = TreeGruppen.Height + 40
        cmdOK.Top = cmdCancel.Top
    End Sub

    Private Sub DateiToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub frmMain_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        '' sets the focus on the form when showing the form
        Me.TopMost = True
        ' Setting TopMost and then clearing it brings the window in front of others, then returns
        ' it to normal stacking.
        Me.TopMost = False
    End Sub
End Class
