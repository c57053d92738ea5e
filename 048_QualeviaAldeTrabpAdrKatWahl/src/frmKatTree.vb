''' <summary>
''' A category picker and editor: it loads the category rows from the database, shows them as a
''' three-level tree (root, main categories, subcategories) and hands the chosen pair back through
''' Hauptkategorie and Unterkategorie. The caller presets those two properties, and optionally
''' IN_FulldatabaseName and MitLBs, before showing the form. Load builds the tree and selects the
''' preset pair. Every add or delete writes to the database, points the two selection fields at the
''' node to select next, and calls BuildTree, which rebuilds the whole tree and selects that node.
''' After closing, the caller reads OkPressed, the two properties and KatTreeChanged.
''' </summary>
Public Class frmKatTree
    ''' <summary>
    ''' Only becomes True through the take button or a double-click on a leaf, so closing any other
    ''' way leaves it False.
    ''' </summary>
    Public OkPressed As Boolean = False
    ''' <summary>
    ''' Refilled from the database on every BuildTree call, so the tree always shows the table's
    ''' state after an add or delete.
    ''' </summary>
    Private _CollOfcBaseKategorien As List(Of Qualevia.Allgemein.DB.SingleDBObj) = Nothing
    ''' <summary>
    ''' Holds the preset selection on the way in and the picked main category on the way out. Edit
    ''' handlers also set it so the rebuilt tree selects the right node.
    ''' </summary>
    Private mvarHauptkategorie As String = ""
    Private mvarUnterkategorie As String = ""
    ''' <summary>
    ''' Database that holds the KAT link table. When it is blank, or UexistNet rejects it,
    ''' deleteVerknuepfungen does nothing and returns 0.
    ''' </summary>
    Private mvarIN_FulldatabaseName As String = ""
    ''' <summary>
    ''' Set after any add or delete, even if the user later closes without OK, so the caller can
    ''' tell the category list changed.
    ''' </summary>
    Private mvarKatTreeChanged As Boolean = False

    Public Property Hauptkategorie As String
        Get
            Return mvarHauptkategorie
        End Get
        Set(value As String)
            mvarHauptkategorie = value
        End Set
    End Property

    Public Property Unterkategorie As String
        Get
            Return mvarUnterkategorie
        End Get
        Set(value As String)
            mvarUnterkategorie = value
        End Set
    End Property

    Public Property IN_FulldatabaseName As String
        Get
            Return mvarIN_FulldatabaseName
        End Get
        Set(value As String)
            mvarIN_FulldatabaseName = value
        End Set
    End Property

    Public ReadOnly Property KatTreeChanged As Boolean
        Get
            Return mvarKatTreeChanged
        End Get
    End Property

    ''' <summary>
    ''' When False, rows whose HauptKat is 'LB' are filtered out of the tree.
    ''' </summary>
    Private mvarMitLBs As Boolean = False

    Public Property MitLBs As Boolean
        Get
            Return mvarMitLBs
        End Get
        Set(value As Boolean)
            mvarMitLBs = value
        End Set
    End Property

    Private Sub ToolStripButtonClose_Click(sender As Object, e As EventArgs) Handles ToolStripButtonClose.Click
        Me.Close()
    End Sub

    Private Sub ToolStripButtonTakeOk_Click(sender As Object, e As EventArgs) Handles ToolStripButtonTakeOk.Click
        ' Cleared first, so a root selection or no selection still returns OK with two empty
        ' strings.
        mvarHauptkategorie = ""
        mvarUnterkategorie = ""

        If TreeView1.SelectedNode IsNot Nothing Then
            With TreeView1.SelectedNode
                Select Case .Level
                    Case 0
                        'NIX!
                    Case 1
                        ' Tag holds the row the node was built from. For a main node that is the
                        ' first row of its group, so only HauptKat is read here.
                        mvarHauptkategorie = DirectCast(.Tag, cBaseKategorien).HauptKat
                    Case 2
                        mvarHauptkategorie = DirectCast(.Tag, cBaseKategorien).HauptKat
                        mvarUnterkategorie = DirectCast(.Tag, cBaseKategorien).UnterKat
                End Select
            End With
        End If
        OkPressed = True
        Me.Close()
    End Sub

    Private Sub frmKatTree_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs on every close, including after OK, so the window geometry is always stored.
        Call SaveSetting_FRMStartLocationSize()
    End Sub

    Private Sub frmKatTree_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' These image keys must match the ImageKey values assigned in BuildTree.
        TreeView1.ImageList = New ImageList()
        TreeView1.ImageList.TransparentColor = Color.Magenta
        TreeView1.ImageList.Images.Add("ROOT", My.Resources.FilterGrau)
        TreeView1.ImageList.Images.Add("HauptKategorie", My.Resources.BlitzOrange)
        TreeView1.ImageList.Images.Add("UnterKategorie", My.Resources.Blitz)

        Call LoadSetting_FRMStartLocationSize()

        Call BuildTree()
    End Sub

    Private Sub fillCollOfcBaseKategorien()
        _CollOfcBaseKategorien = Nothing

        ' Setting MitLBs replaces the filter with an empty WHERE, which also loads the 'LB' rows.
        Dim myWHERE As String = "HauptKat <> 'LB'"
        If mvarMitLBs = True Then
            myWHERE = ""
        End If

        With New cBaseKategorien
            ' The ordering by HauptKat and then UnterKat matters: BuildTree groups rows only by
            ' comparing each one with the previous row.
            _CollOfcBaseKategorien = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultList(.FullDatabaseName,
                                         GetType(cBaseKategorien),
                                         myWHERE,
                                         "HauptKat, UnterKat", Nothing, Nothing)
        End With
    End Sub

    ''' <summary>
    ''' Turns the sorted rows into nodes. For example, the rows (A,""), (A,x), (A,y), (B,"") become
    ''' node A with children x and y, plus an empty node B. Rows with a blank HauptKat are skipped.
    ''' </summary>
    Private Sub BuildTree()
        Dim myMemoHauptKategorieNode As TreeNode = Nothing

        Call fillCollOfcBaseKategorien()

        TreeView1.BeginUpdate()
        TreeView1.Nodes.Clear()

        With TreeView1.Nodes.Add(trt("Kategorien"))
            .Name = "ROOT"
            .ImageKey = "ROOT"
            .SelectedImageKey = "ROOT"

            Dim myMemoHauptKategorie As String = ""
            Dim myMemoUnterKategorie As String = ""

            For Each ofc As cBaseKategorien In _CollOfcBaseKategorien
                If ofc.HauptKat.Trim <> "" Then

                    ' A new main node is started only when the value differs from the previous
                    ' row's, so equal consecutive rows share one node.
                    If ofc.HauptKat <> myMemoHauptKategorie Then
                        myMemoHauptKategorieNode = .Nodes.Add(ofc.HauptKat)
                        With myMemoHauptKategorieNode
                            .Name = ofc.HauptKat
                            .ImageKey = "HauptKategorie"
                            .SelectedImageKey = "HauptKategorie"
                            .Tag = ofc
                        End With
                        myMemoHauptKategorie = ofc.HauptKat
                        ' Reset so that a subcategory with the same name as one under the previous
                        ' main category is still added under the new one.
                        myMemoUnterKategorie = ""
                    End If

                    If ofc.UnterKat.Trim <> "" Then
                        ' Consecutive duplicate subcategory rows produce only one node.
                        If ofc.UnterKat <> myMemoUnterKategorie Then
                            Dim myMemoUnterKategorieNode = myMemoHauptKategorieNode.Nodes.Add(ofc.UnterKat)
                            With myMemoUnterKategorieNode
                                .Name = ofc.UnterKat
                                .ImageKey = "UnterKategorie"
                                .SelectedImageKey = "UnterKategorie"
                                .Tag = ofc
                            End With
                            myMemoUnterKategorie = ofc.UnterKat
                        End If
                    End If
                End If
            Next
        End With

        ' Selection happens before EndUpdate, so expanding and selecting cause a single repaint.
        Call positionToKategorie(mvarHauptkategorie, mvarUnterkategorie)

        TreeView1.EndUpdate()
    End Sub

    Private Sub SaveSetting_FRMStartLocationSize()
        ' A minimized window's geometry is never written, so the last normal position and size
        ' stay stored.
        If Me.WindowState <> FormWindowState.Minimized Then
            Dim mySettingString As String = BuildSettingsStringOfForm(Me)
            Calletra_Schreiben("bp_AdrKatWahl", "FRMStartLocationSize", mySettingString)
        End If
    End Sub

    Private Sub LoadSetting_FRMStartLocationSize()
        ' Falls back to an empty string when nothing has been stored yet.
        Dim mySettingString As String = Calletra_Eintrag("bp_AdrKatWahl", "FRMStartLocationSize", "")

        Call LoadSettingStringToForm(Me, mySettingString)
    End Sub

    ''' <summary>
    ''' Expands the whole tree, selects the root, then steps to the main node and the subcategory
    ''' node by Name. Find with False searches direct children only.
    ''' </summary>
    Private Function positionToKategorie(parHauptKat As String, parUnterKat As String) As Boolean
        positionToKategorie = True

        If TreeView1.Nodes.Count = 0 Then Exit Function

        Dim myMemoNode = TreeView1.Nodes(0)
        TreeView1.ExpandAll()

        TreeView1.SelectedNode = myMemoNode
        If parHauptKat <> "" Then
            Try
                ' If no node matches, Find returns an empty array and (0) throws. The Catch then
                ' selects the root again and returns False.
                TreeView1.SelectedNode = TreeView1.SelectedNode.Nodes.Find(mvarHauptkategorie, False)(0)
                If parUnterKat <> "" Then
                    TreeView1.SelectedNode = TreeView1.SelectedNode.Nodes.Find(mvarUnterkategorie, False)(0)
                End If
            Catch ex As Exception
                positionToKategorie = False
                TreeView1.SelectedNode = myMemoNode
            End Try
        End If
        ' Scrolls so the selected node is the first visible one.
        TreeView1.TopNode = TreeView1.SelectedNode
    End Function

    ''' <summary>
    ''' Saves a main-only row first and then, if given, the main/sub row. A blank main category
    ''' returns True without saving anything.
    ''' </summary>
    Private Function addKategorie(parHauptKat As String, parUnterKat As String) As Boolean
        addKategorie = True
        If parHauptKat.Trim = "" Then Exit Function

        With New cBaseKategorien
            .HauptKat = parHauptKat
            .UnterKat = ""
            .Speichern()
        End With

        If parUnterKat <> "" Then
            With New cBaseKategorien
                .HauptKat = parHauptKat
                .UnterKat = parUnterKat
                .Speichern()
            End With
        End If
    End Function

    Private Function deleteHauptkategorie(parHauptKat As String) As Long
        ' Matches by HauptKat alone, so the main-only row and all its subcategory rows are
        ' removed. Single quotes are doubled to keep them inside the SQL literal.
        Dim myStatement As String = "DELETE FROM Kategorien WHERE HauptKat = '" & parHauptKat.Replace("'", "''") & "'"

        Return Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(New cBaseKategorien().FullDatabaseName, myStatement)
    End Function

    ''' <summary>
    ''' Removes only the rows with this exact main and subcategory pair.
    ''' </summary>
    Private Function deleteUnterkategorie(parHauptKat As String, parUnterKat As String) As Long
        Dim myStatement As String = "DELETE FROM Kategorien" _
                                    & " WHERE HauptKat = '" & parHauptKat.Replace("'", "''") & "'" _
                                    & " AND UnterKat = '" & parUnterKat.Replace("'", "''") & "'"

        Return Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(New cBaseKategorien().FullDatabaseName, myStatement)
    End Function

    Private Function deleteVerknuepfungen(parHauptKat As String, parUnterKat As String) As Long
        deleteVerknuepfungen = 0
        If mvarIN_FulldatabaseName.Trim = "" Then Exit Function
        If Not FunktionenNET.UexistNet(mvarIN_FulldatabaseName, False, True) Then Exit Function

        Dim myStatement As String = ""
        ' An empty subcategory deletes every link to the main category, whatever its subcategory.
        If parUnterKat.Trim = "" Then
            myStatement = "DELETE FROM KAT WHERE KAT_HauptKat = '" & parHauptKat.Replace("'", "''") & "' "
        Else
            myStatement =
                "DELETE FROM KAT WHERE KAT_HauptKat = '" & parHauptKat.Replace("'", "''") & "' AND KAT_UnterKat = '" & parUnterKat.Replace("'", "''") & "'"
        End If

        deleteVerknuepfungen = Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(mvarIN_FulldatabaseName, myStatement)
    End Function

    ''' <summary>
    ''' Returns the button code from frmLoeschenDialog. The delete handler reads 1 as categories
    ''' only, 2 as categories plus links and 3 as cancel. Any other code does nothing.
    ''' </summary>
    Private Function nurKategorieOrMitAdressbezuegenOrCancel() As Integer
        With New frmLoeschenDialog
            .ShowDialog()
            nurKategorieOrMitAdressbezuegenOrCancel = .WhatButtonPressed
        End With
    End Function

    Private Sub ToolStripButtonLoescheKategorie_Click(sender As Object, e As EventArgs) Handles ToolStripButtonLoescheKategorie.Click
        ' Root (level 0) and no selection are ignored, so the tree root can never be deleted.
        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If

        With TreeView1.SelectedNode
            Dim myDataChanged As Boolean = False
            Select Case .Level
                Case 0
                    Exit Sub
                Case 1
                    Select Case Me.nurKategorieOrMitAdressbezuegenOrCancel()
                        Case 3
                            Exit Sub
                        Case 1
                            ' After deleting a main category, the cleared fields make the rebuilt
                            ' tree select the root.
                            mvarHauptkategorie = ""
                            mvarUnterkategorie = ""

                            'nur Kategorie löschen
                            Call deleteHauptkategorie(.Text)
                            myDataChanged = True
                        Case 2
                            mvarHauptkategorie = ""
                            mvarUnterkategorie = ""

                            '  mit Verknüpfungen löschen
                            Call deleteHauptkategorie(.Text)
                            Call deleteVerknuepfungen(.Text, "")
                            myDataChanged = True
                    End Select
                Case 2
                    Select Case Me.nurKategorieOrMitAdressbezuegenOrCancel()
                        Case 3
                            Exit Sub
                        Case 1
                            ' After deleting a subcategory, the rebuilt tree selects its parent
                            ' main category.
                            mvarHauptkategorie = .Parent.Text
                            mvarUnterkategorie = ""

                            'nur Kategorie löschen
                            Call deleteUnterkategorie(.Parent.Text, .Text)
                            myDataChanged = True
                        Case 2
                            mvarHauptkategorie = .Parent.Text
                            mvarUnterkategorie = ""

                            '  mit Verknüpfungen löschen
                            Call deleteUnterkategorie(.Parent.Text, .Text)
                            Call deleteVerknuepfungen(.Parent.Text, .Text)
                            myDataChanged = True
                    End Select
            End Select
            ' The tree is rebuilt and the change flag set only when a delete branch actually ran;
            ' cancel exits earlier.
            If myDataChanged = True Then
                Call BuildTree()
                mvarKatTreeChanged = True
            End If
        End With
    End Sub

    Private Sub ToolStripButtonNeueKategorie_Click(sender As Object, e As EventArgs) Handles ToolStripButtonNeueKategorie.Click
        Dim myForm As New frmNeuKategorie
        myForm.Text = trt("Neue Hauptkategorie")
        myForm.Fensterart = "HAUPTKAT"
        myForm.ShowDialog()
        If myForm.OkPressed = True Then
            ' Trimmed first, so a name of only spaces adds nothing and leaves the tree unchanged.
            Dim myHauptkat As String = myForm.Hauptkategorie.Trim
            If myHauptkat <> "" Then
                ' Also points the selection at the new category, so BuildTree shows it selected.
                Call addKategorie(myHauptkat, "")

                mvarHauptkategorie = myHauptkat
                mvarUnterkategorie = ""

                Call BuildTree()
                mvarKatTreeChanged = True
            End If
        End If
    End Sub

    Private Sub ToolStripButtonNeueUnterkategorie_Click(sender As Object, e As EventArgs) Handles ToolStripButtonNeueUnterkategorie.Click
        If TreeView1.SelectedNode IsNot Nothing Then
            With TreeView1.SelectedNode
                Dim myHauptKat As String = ""
                Select Case .Level
                    Case 0
                        MsgBox(trt("Positionieren Sie sich auf eine Hauptkategorie."),
                               MsgBoxStyle.SystemModal, trt("Neue Unterkategorie"))
                        Exit Sub
                    Case 1
                        ' With a subcategory selected, the new entry goes under that subcategory's
                        ' parent.
                        myHauptKat = .Text
                    Case 2
                        myHauptKat = .Parent.Text
                    Case Else
                        MsgBox(trt("Positionieren Sie sich auf eine Hauptkategorie."),
                               MsgBoxStyle.SystemModal, trt("Neue Unterkategorie"))
                        Exit Sub
                End Select
                Dim myForm As New frmNeuKategorie
                myForm.Text = trt("Neue Unterkategorie zu") & "'" & myHauptKat & "'"
                myForm.Fensterart = "UNTERKAT"
                myForm.ShowDialog()
                If myForm.OkPressed = True Then
                    Dim myUnterKat As String = myForm.Unterkategorie.Trim
                    If myUnterKat <> "" Then
                        ' addKategorie also saves a main-only row for myHauptKat before the
                        ' subcategory row.
                        Call addKategorie(myHauptKat, myUnterKat)
                        mvarHauptkategorie = myHauptKat
                        mvarUnterkategorie = myUnterKat

                        Call BuildTree()
                        mvarKatTreeChanged = True
                    End If
                End If
            End With
        End If
    End Sub

    Private Sub TreeView1_DoubleClick(sender As Object, e As EventArgs) Handles TreeView1.DoubleClick
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        ' Only leaf nodes are taken: a main category with subcategories, or the root with
        ' children, does not close the form on double-click.
        If TreeView1.SelectedNode.Nodes.Count = 0 Then
            Call ToolStripButtonTakeOk_Click(Nothing, Nothing)
        End If
    End Sub
End Class
