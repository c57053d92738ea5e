' Event handlers and grid helpers for the start form of the cost planning program, all working off
' the project tree tvProjekte and the detail grid C1FlexGridClassicDetail. The tree is navigated
' by node keys: "P" plus the project ID, below it "X" plus the estimate's NachLBoderDIN value,
' below that "K" plus the BKBNet ID. The recent-items menu, partial restore and
' corresponding-estimate handlers all end by selecting nodes along this P→X→K path. They share
' KoProjektAktuell and its KoBKBNetAktuell as the current project and estimate. The grid helpers
' refresh per-unit and percentage columns from the detail objects of that estimate, and hit-test
' header icons.
Imports System.Windows.Forms
Imports C1.C1Excel
Imports System.IO
Imports System.Xml.XPath
Imports OleDbStandIn
Imports System.Runtime.InteropServices
Imports BPBaselib
Imports BauplanBase
Imports Qualevia.AldeTra.Kostenplanung.Kostenplanung.bpStartNET.modMain
Imports System.ComponentModel.TypeDescriptor
Imports BPComboSearch.ContactComboSearch
Imports bpGripKostenermittlung
Imports System.Data.Common
Imports System.Runtime.CompilerServices
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports BPComboSearch
Imports Qualevia.Allgemein.DB

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Event-Handlers from MENUE-ITEMS the last five opend BKBNet  (Contextmenu registerRibbonMenuLastFiveBKBNet)"
    ''' <summary>
    ''' Right-click toggles the pin state of a recent-estimate entry. Tag holds the BKBNet ID, and
    ''' its sign carries the state: positive means unpinned, negative means pinned.
    ''' </summary>
    Private Sub mnuLASTFIVEX_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim menuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

            ' Negating keeps the ID and flips only the state. For example, Tag 42 becomes -42 and
            ' shows the pinned image, and a second right-click gives 42 again. A Tag of 0 stays 0
            ' and shows the pinned image.
            menuItem.Tag = CInt(menuItem.Tag) * -1

            If CInt(menuItem.Tag) > 0 Then
                menuItem.Image = My.Resources.ribbonUnpinned
            Else
                menuItem.Image = My.Resources.ribbonPinned
            End If

            'write menu state to ini-file. (lastfive(1) ... lastfive(5))
            Dim sIndex As String = menuItem.Name.Substring(11, 2)
            ' The name must be at least 13 characters long. The 11-character prefix "mnuLASTFIVE"
            ' is skipped and the next two characters are taken, so "mnuLASTFIVE03" writes key
            ' "LASTFIVE_03". A non-numeric slot writes nothing.
            If IsNumeric(sIndex) Then
                Bechwin_Schreiben(GlobalAppName, "LASTFIVE_" & sIndex, menuItem.Tag.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Left-click opens the estimate behind the entry. It resolves the owning project from the
    ''' database, then walks the tree from project node to classification node to estimate node.
    ''' </summary>
    Private Sub mnuLASTFIVEX_Click(sender As Object, e As System.EventArgs)
        Dim menuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim iTag As Integer = 0

        If Integer.TryParse(menuItem.Tag.ToString, iTag) Then

            ' The pin sign is irrelevant for opening, so pinned (negative) and unpinned entries
            ' both resolve to the same ID.
            iTag = Math.Abs(iTag)

            Dim iProID As Integer = 0
            If iTag > 0 Then
                ' A join from the estimate to its project yields the project ID. An unknown
                ' estimate ID returns no rows and leaves iProID at 0, so nothing is opened.
                Dim sSql = "SELECT Projekt.ID AS PROID FROM BKBNet INNER JOIN Projekt ON BKBNet.ProjektID = Projekt.ID WHERE BKBNet.ID = " & iTag.ToString
                Dim oTempDT As List(Of System.Collections.Hashtable) = BPDBEngine.SetUpSELECT(New cBaseProjekt().FullDatabaseName, sSql)
                If oTempDT.Count > 0 Then
                    iProID = CInt(oTempDT(0)("PROID".ToUpper))
                End If
            End If

            If iProID > 0 Then
                Try
                    ' Nodes.Find returns an empty array when a key is absent, so indexing (0)
                    ' throws. The Catch turns a missing node at any of the three levels into the
                    ' "not found" message.
                    Dim parentTreeNode As TreeNode = tvProjekte.Nodes.Find("P" & iProID, False)(0)
                    tvProjekte.SelectedNode = parentTreeNode
                    Dim oTempBKBNet As New cBaseBKBNet
                    oTempBKBNet.ID = iTag
                    ' The estimate is loaded only to learn its NachLBoderDIN, which names the "X"
                    ' node between the project and the estimate.
                    oTempBKBNet.Laden()
                    If oTempBKBNet.ID > 0 Then
                        Dim sNachLBoderDIN As String = oTempBKBNet.NachLBoderDIN
                        ' Each level is expanded before its children are searched, so the next
                        ' node down is looked up inside an opened parent.
                        tvProjekte.SelectedNode.Expand()
                        parentTreeNode = tvProjekte.SelectedNode.Nodes.Find("X" & sNachLBoderDIN, False)(0)
                        parentTreeNode.Expand()
                        parentTreeNode = parentTreeNode.Nodes.Find("K" & iTag, False)(0)
                        tvProjekte.SelectedNode = parentTreeNode
                    End If
                Catch ex As Exception
                    MsgBox(Trt("Schätzung konnte nicht gefunden werden!"), vbInformation Or vbSystemModal, Trt(GlobalAppName))
                End Try

            End If
        End If
    End Sub


#End Region


    ''' <summary>
    ''' The return value picks one of three outcomes. Nothing means the action was abandoned. An
    ''' empty string refreshes with the current filter. A value ending in ".BP3KS" selects the
    ''' restored project.
    ''' </summary>
    Private Sub mnuTeilruecksicherungKostenplanung_Click(sender As Object, e As EventArgs) Handles mnuTeilruecksicherungKostenplanung.Click
        Dim strPfad = teilruecksicherungKostenplanung()
        If IsNothing(strPfad) Then
            Exit Sub
        End If
        ' The IsNothing test must come first: in Visual Basic, Nothing = "" is True, so without it
        ' an abandoned restore would take this refresh branch.
        If strPfad = "" Then
            fill_tvProjekte(Me.cmbProFilter.Text)
            If tvProjekte.Nodes.Count > 0 Then
                If tvProjekte.SelectedNode Is Nothing Then
                    tvProjekte.SelectedNode = tvProjekte.Nodes(0)
                End If
            End If
            Exit Sub
        End If
        ' The filter is cleared so the restored project is guaranteed to be in the rebuilt tree.
        fill_tvProjekte("")
        If strPfad.EndsWith(".BP3KS") Then
            ' The project number is the returned value without its extension; for example,
            ' "4711.BP3KS" gives "4711".
            Dim sProNr As String = strPfad.Substring(0, strPfad.Length - ".BP3KS".Length)
            Dim oTempProjekt As New cBaseProjekt
            oTempProjekt.ProNr = sProNr
            oTempProjekt.Laden()
            If tvProjekte.Nodes.Count > 0 And oTempProjekt.ID > 0 Then
                Dim parentTreeNode As String = "P" & oTempProjekt.ID
                Try
                    tvProjekte.SelectedNode = tvProjekte.Nodes.Find(parentTreeNode, False)(0)
                    tvProjekte.SelectedNode.Expand()
                Catch
                    tvProjekte.SelectedNode = tvProjekte.Nodes(0)
                End Try
            End If
        ElseIf tvProjekte.Nodes.Count > 0 Then
            If tvProjekte.SelectedNode Is Nothing Then
                tvProjekte.SelectedNode = tvProjekte.Nodes(0)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the radio button into the flag that selects the mean price of the comparison
    ''' projects.
    ''' </summary>
    Private Sub rabMittelwertpreis_CheckedChanged(sender As Object, e As EventArgs) Handles rabMittelwertpreis.CheckedChanged
        takeMittelwertDerVergleichsprojekte = rabMittelwertpreis.Checked
    End Sub

    ''' <summary>
    ''' Mirrors the radio button into the flag that selects taking the comparison price as unit
    ''' price.
    ''' </summary>
    Private Sub rabAlsEPUebernehmen_CheckedChanged(sender As Object, e As EventArgs) Handles rabAlsEPUebernehmen.CheckedChanged
        takeAlsEPDerVergleichsprojekte = rabAlsEPUebernehmen.Checked
    End Sub


    ''' <summary>
    ''' Places the info grid to the right of the price group box, top-aligned with it, filling the
    ''' rest of the width minus a 10-pixel margin. For example, with price box Left 8 and Width 300,
    ''' the grid gets Left 318. In an info box 900 wide, its width is 900 - 318 - 10 = 572. Its
    ''' height is 3 pixels more than the price box.
    ''' </summary>
    Private Sub grpBoxINFOVglPros_Resize(sender As Object, e As EventArgs) Handles grpBoxINFOVglPros.Resize
        With Me.C1FlexGridClassicVglProINFO
            Dim iSpace As Integer = 10
            Dim iSpace2 As Integer = 3
            .Top = Me.grpBoxPreisVglPros.Top

            .Left = Me.grpBoxPreisVglPros.Left + Me.grpBoxPreisVglPros.Width + iSpace
            .Width = Me.grpBoxINFOVglPros.Width - .Left - iSpace
            .Height = Me.grpBoxPreisVglPros.Height + iSpace2
        End With
    End Sub

    ''' <summary>
    ''' Climbs from the selected node to its project node, one level per recursive call, then runs
    ''' the creation handler with a project selected. Node names must be non-empty for Substring(0,
    ''' 1). If a non-"P" root is reached, its Parent is Nothing, the selection is cleared, and the
    ''' next call exits.
    ''' </summary>
    Private Sub mnuErstelleVergleichsprojekt_Click(sender As Object, e As EventArgs) Handles mnuErstelleVergleichsprojekt.Click
        If tvProjekte.SelectedNode Is Nothing Then
            Exit Sub
        End If

        If Not (tvProjekte.SelectedNode.Name.Substring(0, 1) = "P") Then
            If Not (KoProjektAktuell Is Nothing) Then
                If Not (KoProjektAktuell.KoBKBNetAktuell Is Nothing) Then
                    ' Before leaving the estimate level, its classification is remembered in
                    ' _LastNachLBoderDIN.
                    _LastNachLBoderDIN = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
                End If
            End If

            tvProjekte.SelectedNode = tvProjekte.SelectedNode.Parent
            mnuErstelleVergleichsprojekt_Click(Nothing, Nothing)
            Exit Sub
        End If

        popmnuErstelleVergleichsprojekt_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Creates a copy of the current estimate classified by the project's free cost-group scheme
    ''' (KGFrei_Name1, suffix "DINFreiNr"). It then selects the new estimate in the tree. Nothing
    ''' happens if the current estimate already uses that scheme.
    ''' </summary>
    Private Sub popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt_Click(sender As Object, e As EventArgs) Handles popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt.Click
        If Not (KoProjektAktuell Is Nothing) Then
            If Not (KoProjektAktuell.KoBKBNetAktuell Is Nothing) Then
                Dim bkbNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                If Not (bkbNet.NachLBoderDIN = KoProjektAktuell.KGFrei_Name1) Then
                    Dim sNachLBoderDIN As String = KoProjektAktuell.KGFrei_Name1
                    Dim sSFX As String = "DINFreiNr"
                    Dim oNewBKBNet As cKoBKBNet = Nothing
                    Try
                        StartCursorAnimation(False)
                        ' A failure is reported and leaves oNewBKBNet as Nothing, which skips all
                        ' navigation below. Finally restores the cursor in both cases.
                        oNewBKBNet = erstelleKorrespondingSchaetzung(bkbNet, sNachLBoderDIN, sSFX)
                    Catch ex As Exception
                        MsgBox("popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt_Click:" & Trt("Es ist ein Fehler beim erstellen der korrespondierenden Schätzung aufgetreten!"), vbCritical Or vbSystemModal, Trt("Fehler beim 'Erstellen einer korrespondierenden Schätzung'"))
                    Finally
                        EndCursorAnimation()
                    End Try
                    If Not (oNewBKBNet Is Nothing) Then
                        ' The key indexer returns Nothing for a missing key. Navigation therefore
                        ' happens only when the new estimate's project is in the current, possibly
                        ' filtered, tree.
                        If Not (Me.tvProjekte.Nodes("P" & oNewBKBNet.KoProjektParent.ID) Is Nothing) Then
                            KoProjektAktuell = oNewBKBNet.KoProjektParent
                            ' AfterSelect is detached while the project node is selected in code,
                            ' so the tree's selection handling does not run for this intermediate
                            ' node. It is reattached immediately afterwards.
                            RemoveHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                            Me.tvProjekte.SelectedNode = Me.tvProjekte.Nodes("P" & KoProjektAktuell.ID)

                            AddHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                            ' Collapse followed by Expand puts the node through a fresh expand
                            ' even if it was already open. A placeholder child is added first so
                            ' an empty node still has something to expand.
                            If (Me.tvProjekte.SelectedNode.Nodes.Count = 0) Then
                                Me.tvProjekte.SelectedNode.Nodes.Add("K" & KoProjektAktuell.ID, "Kostenschaetzung vorhanden", "book_closed_pro", "book_open_pro")
                            End If

                            Me.tvProjekte.SelectedNode.Collapse()
                            Me.tvProjekte.SelectedNode.Expand()

                            ' Expects the expand to have produced the "X" node for the new
                            ' estimate's classification and the "K" node for its ID; Find(...)(0)
                            ' needs a match at both levels.
                            If Not (KoProjektAktuell.KoBKBNetAktuell Is Nothing) Then
                                Dim sNachLBoDIN As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
                                Dim sSuchParentParent As String = "K" & KoProjektAktuell.KoBKBNetAktuell.ID

                                RemoveHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                                ' Selecting the intermediate "X" node happens with AfterSelect
                                ' detached. The handler is attached again before the final "K"
                                ' selection, so the handler runs only for the new estimate node.
                                Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Nodes.Find("X" & sNachLBoDIN, False)(0)
                                AddHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                                Me.tvProjekte.SelectedNode.Expand()
                                Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Nodes.Find(sSuchParentParent, False)(0)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the free cost-group variant, with target classification "DIN18" and suffix
    ''' "DIN18Nr".
    ''' </summary>
    Private Sub popmnuErstelleKorrespondingSchaetzungNachDIN27618_Click(sender As Object, e As EventArgs) Handles popmnuErstelleKorrespondingSchaetzungNachDIN27618.Click
        If Not (KoProjektAktuell Is Nothing) Then
            If Not (KoProjektAktuell.KoBKBNetAktuell Is Nothing) Then
                Dim bkbNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                Dim sNachLBoderDIN As String = "DIN18"
                Dim sSFX As String = "DIN18Nr"
                ' Skipped when the current estimate is already in the target classification, so no
                ' duplicate of the same kind is created from it.
                If Not (bkbNet.NachLBoderDIN = sNachLBoderDIN) Then
                    Dim oNewBKBNet As cKoBKBNet = Nothing
                    Try
                        StartCursorAnimation(False)
                        oNewBKBNet = erstelleKorrespondingSchaetzung(bkbNet, sNachLBoderDIN, sSFX)
                    Catch ex As Exception
                        MsgBox("popmnuErstelleKorrespondingSchaetzungNachDIN27618_Click:" & Trt("Es ist ein Fehler beim erstellen der korrespondierenden Schätzung aufgetreten!"), vbCritical Or vbSystemModal, Trt("Fehler beim 'Erstellen einer korrespondierenden Schätzung'"))
                    Finally
                        EndCursorAnimation()
                    End Try
                    If Not (oNewBKBNet Is Nothing) Then
                        ' Only navigates when the new estimate's project node exists under its "P"
                        ' key in the tree.
                        If Not (Me.tvProjekte.Nodes("P" & oNewBKBNet.KoProjektParent.ID) Is Nothing) Then
                            KoProjektAktuell = oNewBKBNet.KoProjektParent
                            ' AfterSelect is detached only around the selection of the
                            ' intermediate node.
                            RemoveHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                            Me.tvProjekte.SelectedNode = Me.tvProjekte.Nodes("P" & KoProjektAktuell.ID)

                            AddHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                            If (Me.tvProjekte.SelectedNode.Nodes.Count = 0) Then
                                Me.tvProjekte.SelectedNode.Nodes.Add("K" & KoProjektAktuell.ID, "Kostenschaetzung vorhanden", "book_closed_pro", "book_open_pro")
                            End If

                            Me.tvProjekte.SelectedNode.Collapse()
                            Me.tvProjekte.SelectedNode.Expand()

                            If Not (KoProjektAktuell.KoBKBNetAktuell Is Nothing) Then
                                Dim sNachLBoDIN As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
                                Dim sSuchParentParent As String = "K" & KoProjektAktuell.KoBKBNetAktuell.ID

                                RemoveHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                                ' The classification node is picked silently; the estimate node
                                ' below is selected with AfterSelect attached.
                                Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Nodes.Find("X" & sNachLBoDIN, False)(0)
                                AddHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                                Me.tvProjekte.SelectedNode.Expand()
                                Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Nodes.Find(sSuchParentParent, False)(0)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow with target classification "DIN06" and suffix "DIN06Nr".
    ''' </summary>
    Private Sub popmnuErstelleKorrespondingSchaetzungNachDIN27606_Click(sender As Object, e As EventArgs) Handles popmnuErstelleKorrespondingSchaetzungNachDIN27606.Click
        If Not (KoProjektAktuell Is Nothing) Then
            If Not (KoProjektAktuell.KoBKBNetAktuell Is Nothing) Then
                Dim bkbNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                Dim sNachLBoderDIN As String = "DIN06"
                Dim sSFX As String = "DIN06Nr"
                ' Skipped when the current estimate already uses "DIN06".
                If Not (bkbNet.NachLBoderDIN = sNachLBoderDIN) Then
                    Dim oNewBKBNet As cKoBKBNet = Nothing
                    Try
                        StartCursorAnimation(False)
                        oNewBKBNet = erstelleKorrespondingSchaetzung(bkbNet, sNachLBoderDIN, sSFX)
                    Catch ex As Exception
                        MsgBox("popmnuErstelleKorrespondingSchaetzungNachDIN27606_Click:" & Trt("Es ist ein Fehler beim erstellen der korrespondierenden Schätzung aufgetreten!"), vbCritical Or vbSystemModal, Trt("Fehler beim 'Erstellen einer korrespondierenden Schätzung'"))
                    Finally
                        EndCursorAnimation()
                    End Try
                    If Not (oNewBKBNet Is Nothing) Then
                        ' Only navigates when the new estimate's project is in the tree.
                        If Not (Me.tvProjekte.Nodes("P" & oNewBKBNet.KoProjektParent.ID) Is Nothing) Then
                            KoProjektAktuell = oNewBKBNet.KoProjektParent
                            RemoveHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                            Me.tvProjekte.SelectedNode = Me.tvProjekte.Nodes("P" & KoProjektAktuell.ID)

                            AddHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                            If (Me.tvProjekte.SelectedNode.Nodes.Count = 0) Then
                                Me.tvProjekte.SelectedNode.Nodes.Add("K" & KoProjektAktuell.ID, "Kostenschaetzung vorhanden", "book_closed_pro", "book_open_pro")
                            End If

                            Me.tvProjekte.SelectedNode.Collapse()
                            Me.tvProjekte.SelectedNode.Expand()

                            If Not (KoProjektAktuell.KoBKBNetAktuell Is Nothing) Then
                                Dim sNachLBoDIN As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
                                Dim sSuchParentParent As String = "K" & KoProjektAktuell.KoBKBNetAktuell.ID

                                RemoveHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                                ' Requires the expanded project node to contain the "X" node of
                                ' the new estimate.
                                Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Nodes.Find("X" & sNachLBoDIN, False)(0)
                                AddHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                                Me.tvProjekte.SelectedNode.Expand()
                                Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Nodes.Find(sSuchParentParent, False)(0)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow with target classification "LB" and suffix "LBNr".
    ''' </summary>
    Private Sub popmnuErstelleKorrespondingSchaetzungNachLB_Click(sender As Object, e As EventArgs) Handles popmnuErstelleKorrespondingSchaetzungNachLB.Click
        If Not (KoProjektAktuell Is Nothing) Then
            If Not (KoProjektAktuell.KoBKBNetAktuell Is Nothing) Then
                Dim bkbNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                Dim sNachLBoderDIN As String = "LB"
                Dim sSFX As String = "LBNr"
                ' Skipped when the current estimate already uses "LB".
                If Not (bkbNet.NachLBoderDIN = sNachLBoderDIN) Then
                    Dim oNewBKBNet As cKoBKBNet = Nothing
                    Try
                        StartCursorAnimation(False)
                        oNewBKBNet = erstelleKorrespondingSchaetzung(bkbNet, sNachLBoderDIN, sSFX)
                    Catch ex As Exception
                        MsgBox("popmnuErstelleKorrespondingSchaetzungNachLB_Click:" & Trt("Es ist ein Fehler beim erstellen der korrespondierenden Schätzung aufgetreten!"), vbCritical Or vbSystemModal, Trt("Fehler beim 'Erstellen einer korrespondierenden Schätzung'"))
                    Finally
                        EndCursorAnimation()
                    End Try
                    If Not (oNewBKBNet Is Nothing) Then
                        ' Only navigates when the new estimate's project is in the tree.
                        If Not (Me.tvProjekte.Nodes("P" & oNewBKBNet.KoProjektParent.ID) Is Nothing) Then
                            KoProjektAktuell = oNewBKBNet.KoProjektParent
                            RemoveHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                            Me.tvProjekte.SelectedNode = Me.tvProjekte.Nodes("P" & KoProjektAktuell.ID)

                            AddHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                            If (Me.tvProjekte.SelectedNode.Nodes.Count = 0) Then
                                Me.tvProjekte.SelectedNode.Nodes.Add("K" & KoProjektAktuell.ID, "Kostenschaetzung vorhanden", "book_closed_pro", "book_open_pro")
                            End If

                            Me.tvProjekte.SelectedNode.Collapse()
                            Me.tvProjekte.SelectedNode.Expand()

                            If Not (KoProjektAktuell.KoBKBNetAktuell Is Nothing) Then
                                Dim sNachLBoDIN As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
                                Dim sSuchParentParent As String = "K" & KoProjektAktuell.KoBKBNetAktuell.ID

                                RemoveHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                                ' Requires the expanded project node to contain the "X" node of
                                ' the new estimate.
                                Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Nodes.Find("X" & sNachLBoDIN, False)(0)
                                AddHandler Me.tvProjekte.AfterSelect, AddressOf Me.tvProjekte_AfterSelect
                                Me.tvProjekte.SelectedNode.Expand()
                                Me.tvProjekte.SelectedNode = Me.tvProjekte.SelectedNode.Nodes.Find(sSuchParentParent, False)(0)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The phase submenu is filled each time it opens, so its items reflect the state at that
    ''' moment.
    ''' </summary>
    Private Sub popmnuPhaseZuordnen_DropDownOpening(sender As Object, e As EventArgs) Handles popmnuPhaseZuordnen.DropDownOpening
        fill_MenuPhasenZuordnen(popmnuPhaseZuordnen, RibbonMenuPhaseZuordnenSchaetzungAktionen)
    End Sub


    Private Sub mnuHelpContents_Click(sender As Object, e As EventArgs) Handles mnuHelpContents.Click
        ' The folder returned by WinPfad must end with a separator, because "doc\" is appended
        ' directly.
        Dim sFilepath As String = WinPfad("PROGRAMM", False) & "doc\" & "Kostenplanung" & ".chm"
        Help.ShowHelp(Me, sFilepath)
    End Sub

    ''' <summary>
    ''' Expands the outline subtree that starts at the current grid row. It does this only in the
    ''' estimate view and only on a data row; otherwise nothing happens.
    ''' </summary>
    Private Sub popmnuHierarchieKomplettAufklappen_Click(sender As Object, e As EventArgs) Handles popmnuHierarchieKomplettAufklappen.Click
        If Me.bIsKostenschaetzungView Then
            With Me.C1FlexGridClassicDetail
                If .Row >= .FixedRows Then
                    Dim lngFirstLevel As Integer = .RowOutlineLevel(.Row)
                    Dim bFirstTime As Boolean = True
                    Dim lngRow As Integer
                    ' The current row is always expanded. Following rows are expanded while they
                    ' are deeper than the current row, and the loop stops at the first row on the
                    ' same or a higher level. For example, levels 1,2,3,2,1 expand the first four
                    ' rows.
                    For lngRow = .Row To .Rows - 1
                        Dim lngRowLevel As Integer = .RowOutlineLevel(lngRow)
                        If Not (lngFirstLevel < lngRowLevel Or bFirstTime) Then
                            Exit For
                        End If
                        .IsCollapsed(lngRow) = False
                        bFirstTime = False
                    Next
                End If
            End With
            Exit Sub
        End If



    End Sub


    ''' <summary>
    ''' When a cell in a column keyed "GPSCHAETZ…" changes on a data row, the dependent per-unit
    ''' columns and the percentage column of that row are recomputed.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_CellChanged(sender As Object, e As RowColEventArgs) Handles C1FlexGridClassicDetail.CellChanged
        With Me.C1FlexGridClassicDetail
            If e.Col >= .FixedCols And e.Row >= .FixedRows Then
                If .ColKey(e.Col).StartsWith("GPSCHAETZ") Then
                    ' Index entries of 0 or below stand for columns that are not present and are
                    ' skipped.
                    For Each iColIndex As Integer In Me.iColEPPROKENNWERT
                        If iColIndex > 0 Then
                            Dim sColKey As String = .ColKey(iColIndex)
                            Dim iLengthBeginning As Integer = "$EPPROKENNWERT_AKTUELLE_KUERZEL_".Length
                            ' The characters after the fixed prefix give the key figure; for
                            ' example, "$EPPROKENNWERT_AKTUELLE_KUERZEL_BGF" yields "BGF".
                            Dim sEpProKennwert As String = sColKey.Substring(iLengthBeginning)
                            Dim sRow As String = e.Row.ToString
                            fill_SpalteEPPROKENNUNG_AKTUELLE(sEpProKennwert, sRow)
                        End If
                    Next


                    ' The percentage column is refreshed after the per-unit columns, for the same
                    ' row only.
                    richtePRZVONGPSCHAETZ(e.Row)
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Writes the four per-unit values of every data row from its detail object, found by the row's
    ''' RowData key. Columns that ColIndex does not find, and column 0, are skipped.
    ''' KoProjektAktuell must be set, and every data row must carry RowData.
    ''' </summary>
    Private Sub richteEPPROKennwertSpalten()
        With Me.C1FlexGridClassicDetail

            Dim iColIndex_EPPROBRI As Integer = .ColIndex("EPPROBRI")
            Dim iColIndex_EPPROBGF As Integer = .ColIndex("EPPROBGF")
            Dim iColIndex_EPPROWF As Integer = .ColIndex("EPPROWF")
            Dim iColIndex_EPPROHNF As Integer = .ColIndex("EPPROHNF")

            Dim oKoBKBNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
            If Not (oKoBKBNet Is Nothing) Then
                For i As Integer = .Rows - 1 To .FixedRows Step -1

                    Dim sRowData As String = .RowData(i).ToString
                    ' A RowData key without a detail object leaves that row's cells unchanged.
                    Dim oKoBKBNetDetail As cKoBKBNetDetail = oKoBKBNet.KoBKBNetDetailCol(sRowData)
                    If Not (oKoBKBNetDetail Is Nothing) Then
                        If iColIndex_EPPROBRI > 0 Then
                            ' The format gives grouping and two decimals; for example, 1234.5
                            ' becomes "1,234.50", with separators from the current culture.
                            .TextMatrix(i, iColIndex_EPPROBRI) = oKoBKBNetDetail.EPproBRI.ToString("#,###,###,##0.00")
                        End If

                        If iColIndex_EPPROBGF > 0 Then
                            .TextMatrix(i, iColIndex_EPPROBGF) = oKoBKBNetDetail.EPproBGF.ToString("#,###,###,##0.00")
                        End If

                        If iColIndex_EPPROWF > 0 Then
                            .TextMatrix(i, iColIndex_EPPROWF) = oKoBKBNetDetail.EPproWF.ToString("#,###,###,##0.00")
                        End If

                        If iColIndex_EPPROHNF > 0 Then
                            .TextMatrix(i, iColIndex_EPPROHNF) = oKoBKBNetDetail.EPproHNF.ToString("#,###,###,##0.00")
                        End If
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Refreshes the percentage column for the single row parRow from the detail object's
    ''' PrzVonGPSchaetz. It does nothing if the column or the detail is missing.
    ''' </summary>
    Private Sub richtePRZVONGPSCHAETZ(parRow As Integer)
        With Me.C1FlexGridClassicDetail

            Dim iColIndex_PRZVONGPSCHAETZ As Integer = .ColIndex("PRZVONGPSCHAETZ")
            If iColIndex_PRZVONGPSCHAETZ > 0 Then
                Dim iRow As Integer = parRow
                'Nur die Zeilen erneuern
                Dim oKoBKBNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                If Not (oKoBKBNet Is Nothing) Then
                    ' RowData of the row is the key into the estimate's detail collection, so
                    ' parRow must be a data row that carries RowData.
                    Dim sRowData As String = .RowData(iRow).ToString
                    Dim oKoBKBNetDetail As cKoBKBNetDetail = oKoBKBNet.KoBKBNetDetailCol(sRowData)
                    If Not (oKoBKBNetDetail Is Nothing) Then
                        .TextMatrix(iRow, iColIndex_PRZVONGPSCHAETZ) = oKoBKBNetDetail.PrzVonGPSchaetz.ToString("#,###,###,##0.00")
                    End If
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same as richtePRZVONGPSCHAETZ, except that it writes PrzVonGPSchaetzRoot. The same column
    ''' can therefore show either basis, depending on which method is called.
    ''' </summary>
    Private Sub richtePRZVONGPSCHAETZByRoot(parRow As Integer)
        With Me.C1FlexGridClassicDetail

            Dim iColIndex_PRZVONGPSCHAETZ As Integer = .ColIndex("PRZVONGPSCHAETZ")
            If iColIndex_PRZVONGPSCHAETZ > 0 Then
                Dim iRow As Integer = parRow
                'Nur die Zeilen erneuern
                Dim oKoBKBNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                If Not (oKoBKBNet Is Nothing) Then
                    Dim sRowData As String = .RowData(iRow).ToString
                    Dim oKoBKBNetDetail As cKoBKBNetDetail = oKoBKBNet.KoBKBNetDetailCol(sRowData)
                    If Not (oKoBKBNetDetail Is Nothing) Then
                        .TextMatrix(iRow, iColIndex_PRZVONGPSCHAETZ) = oKoBKBNetDetail.PrzVonGPSchaetzRoot.ToString("#,###,###,##0.00")
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Reports whether the point lies on the icon of a header cell in a "$GPSCHAETZVGL_PROID_"
    ''' column. The icon is taken to start at the cell's left edge and to span its image width. For
    ''' example, with cell X 200 and a 16-pixel image, X 210 hits (delta 10) and X 220 misses (delta
    ''' 20).
    ''' </summary>
    Private Function closeColIconClicked(parX As Integer, parY As Integer, ByRef parOutColKey As String) As Boolean
        Dim bReturnValue As Boolean = False
        Dim myFlex As C1FlexGrid = Me.C1FlexGridClassicDetail
        Dim sReturnColKey As String = ""
        If parX > 0 And parY > 0 Then
            Dim oHitTestInfo As New HitTestInfo
            ' HitTest reports -1 for a row or column when the point is outside the cells. Those
            ' cases return False.
            oHitTestInfo = myFlex.HitTest(parX, parY)
            Dim lngCol As Integer = oHitTestInfo.Column
            Dim lngRow As Integer = oHitTestInfo.Row
            If lngCol = -1 Then
                Return bReturnValue
            End If
            If lngRow = -1 Then
                Return bReturnValue
            End If
            With myFlex
                sReturnColKey = .Cols(lngCol).Name

                Dim oCellImage As Image = .GetCellImage(lngRow, lngCol)
                If oCellImage Is Nothing Then
                    ' The early returns leave parOutColKey as the caller passed it. It is assigned
                    ' only when the end is reached: empty for non-positive coordinates, otherwise
                    ' the column name.
                    Return bReturnValue
                End If
                ' Only fixed header rows can hit. A data-row cell with an image returns False but
                ' still hands back the column name.
                If lngRow < .Rows.Fixed Then
                    If Not (sReturnColKey.StartsWith("$GPSCHAETZVGL_PROID_")) Then
                        Return bReturnValue
                    End If
                    Dim rect As Rectangle = .GetCellRect(lngRow, lngCol)
                    Dim iXDelta As Integer = parX - rect.X
                    If iXDelta >= 0 And iXDelta <= oCellImage.Width Then
                        bReturnValue = True
                    End If

                End If
            End With
        End If
        parOutColKey = sReturnColKey
        Return bReturnValue
    End Function
    ''' <summary>
    ''' Same hit test as closeColIconClicked, for the icon in the header of a "PRZVONGPSCHAETZ"
    ''' column. The same early-return rule applies to parOutColKey.
    ''' </summary>
    Private Function switchColPRZVONGPSCHAETZIconClicked(parX As Integer, parY As Integer, ByRef parOutColKey As String) As Boolean
        Dim bReturnValue As Boolean = False
        Dim myFlex As C1FlexGrid = Me.C1FlexGridClassicDetail
        Dim sReturnColKey As String = ""
        If parX > 0 And parY > 0 Then
            Dim oHitTestInfo As New HitTestInfo
            oHitTestInfo = myFlex.HitTest(parX, parY)
            Dim lngCol As Integer = oHitTestInfo.Column
            Dim lngRow As Integer = oHitTestInfo.Row
            If lngCol = -1 Then
                Return bReturnValue
            End If
            If lngRow = -1 Then
                Return bReturnValue
            End If
            With myFlex
                sReturnColKey = .Cols(lngCol).Name

                Dim oCellImage As Image = .GetCellImage(lngRow, lngCol)
                If oCellImage Is Nothing Then
                    Return bReturnValue
                End If
                ' Only header rows are checked. The hit range runs from the cell's left edge to
                ' the image width.
                If lngRow < .Rows.Fixed Then
                    If Not (sReturnColKey.StartsWith("PRZVONGPSCHAETZ")) Then
                        Return bReturnValue
                    End If
                    Dim rect As Rectangle = .GetCellRect(lngRow, lngCol)
                    Dim iXDelta As Integer = parX - rect.X
                    If iXDelta >= 0 And iXDelta <= oCellImage.Width Then
                        bReturnValue = True
                    End If
                End If
            End With
        End If
        parOutColKey = sReturnColKey
        Return bReturnValue
    End Function

End Class
