' Builds and filters a project selection window that shows projects both in a TreeView and as a
' tree inside a FlexGrid, and stores its window settings. On load the stored settings and filter
' list are read, then fensterNeuaufbau clears both controls, refills them through buildTree and
' applies filter highlighting, the structure panel and the row selection. The filter combo box and
' the filter dialog button both update the shared filter fields (InProNrFilter,
' InStrukturIDFilter, InShowGeschlosseneProjekte) and then call fensterNeuaufbau to rebuild. Grid
' rows carry a key in UserData, such as "PR" plus the project ID, which is used to find the
' selected row again after a rebuild. Closing writes the structure flag, window size and position
' back and shuts down the license and translation servers.
Imports bpLib = BPCoreLib.ModCoreFunctions
Imports bpLibLicense = Qualevia.Allgemein.Base.modLicenseServerNET
Imports bpMsgBox = Qualevia.Allgemein.MsgBox.bpMsgBoxClass
Imports bpAllgemein = Qualevia.Allgemein.Allgemein
Imports bpAllgFct = Qualevia.Allgemein.Allgemein.Functions
Imports BPStrukturId
Imports bpDate = Qualevia.Allgemein.Allgemein.bp_Date
Imports bpDateFct = Qualevia.Allgemein.Allgemein.bp_Date
Imports bpStr = Qualevia.AldeTra.bp_ProjTreeNet.clsSeekstrings
Imports bpFcts = Qualevia.AldeTra.bp_ProjTreeNet.cFunctionsLib
Imports System.Runtime.InteropServices
Imports C1.Win.C1Ribbon
Imports C1.Win.C1FlexGrid
Imports bpDBStr = Qualevia.Allgemein.DB.clsSeekstringsDB
Imports bpDbFct = Qualevia.Allgemein.DB.BPDBEngine
Imports bpDBTasks = Qualevia.Allgemein.DB.tasks

Partial Public Class frmProjTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    '0=Projekttree (Classic), 100=Strukturen mit Projekten

    'globale Variablen für Configurationsdatei

#Region "Buildtree"

    ''' <summary>
    ''' Fills both the TreeView and the grid with one level of projects, each with a single dummy
    ''' child. The query joins TBPROJOBJ, so only projects with at least one TBPROJOBJ row appear.
    ''' The extra conditions come from wHEREvonVars.
    ''' </summary>
    Private Sub buildTree_ProjekteMitAuftraegeZahlungenOnly()
        Try
            Dim TakeHut As Boolean = False
            Dim TakeProj As Boolean = False
            Dim dbP_Probas As New cBaseProjekt
            Dim tHT As List(Of Hashtable) = Nothing
            Dim sql As String = "SELECT Projekt.ID AS PROJEKTID, Projekt.ProNr AS PROJEKTNR, Projekt.Probez AS PROJEKTBEZ, " &
                    "Projekt.StrukturID AS PROJEKTSTRUKTURID " &
                "FROM Projekt INNER JOIN TBPROJOBJ ON TBPROJOBJ.LIDPROJ = Projekt.ID " &
                "WHERE 1 = 1 "
            ' The WHERE 1 = 1 base lets wHEREvonVars append its conditions without checking
            ' whether a WHERE clause already exists.
            sql &= wHEREvonVars()
            sql &= "ORDER BY Projekt.ProNr "
            tHT = bpDbFct.SetUpSELECT(dbP_Probas.FullDatabaseName, sql)
            Dim lastProjekt As String = ""
            For Each tableRow In tHT
                ' The join can return one row per TBPROJOBJ entry, so a project may come back
                ' several times. Because the rows are sorted by ProNr, duplicates are adjacent and
                ' comparing with the previous number skips them.
                If Not lastProjekt = tableRow("PROJEKTNR".ToUpper).ToString() Then
                    ' Projects the user may not read are left out entirely. lastProjekt is only
                    ' updated inside this branch, so the duplicate rows of a refused project are
                    ' checked again and refused again.
                    If modUserVerwLoginNET.UserHatLeseBerechtigungFromDic("PR", tableRow("PROJEKTNR".ToUpper).ToString(), Nothing, Nothing) Then
                        Dim PROJEKTID As Integer = tableRow("PROJEKTID".ToUpper)
                        Dim PROJEKTNR As String = tableRow("PROJEKTNR".ToUpper).ToString()
                        Dim PROJEKTBEZ As String = ""
                        If Not IsDBNull(tableRow("PROJEKTBEZ".ToUpper)) Then
                            If (Not tableRow("PROJEKTBEZ".ToUpper) Is Nothing) Then
                                PROJEKTBEZ = tableRow("PROJEKTBEZ".ToUpper).ToString()
                            End If
                        End If

                        ' TakeProj is set to False above and not changed in this method, so every
                        ' readable project gets a TreeView node keyed and tagged "PR" plus its ID.
                        If Not TakeProj Then
                            Dim newnode As TreeNode = TreeAuswahl.Nodes.Add("PR" & CStr(PROJEKTID), PROJEKTNR & "   " & PROJEKTBEZ, 4, 3)
                            newnode.Tag = "PR" & CStr(PROJEKTID)
                            ' The dummy child gives the node an expand sign before any real
                            ' children exist.
                            newnode.Nodes.Add("DU" & PROJEKTID, Chr(158) & "Dummyknoten Aufträge und Zahlungen", 4, 3)
                        End If

                        If Not TakeHut Then
                            ' Grid rows are added only for projects whose file PROJEKTNR &
                            ' ".BP3OB" exists in the OBJEKT path, so the grid can hold fewer
                            ' projects than the TreeView.
                            If FunktionenNET.UexistNet(ModBpIniNET.WinPfad("OBJEKT", False) & PROJEKTNR & ".BP3OB", False, False) Then
                                ' AddNode(0) appends a top-level row. The new row is always the
                                ' last one, which is why the following lines address it by
                                ' Rows.Count - 1.
                                Dim newNode As Node = C1FlexGrid1.Rows.AddNode(0)
                                C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = PROJEKTNR & "   " & PROJEKTBEZ
                                C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "PR" & CStr(PROJEKTID)
                                C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(4))

                                ' A level-1 dummy row under the project makes the grid node
                                ' expandable, in the same way as the TreeView dummy.
                                C1FlexGrid1.Rows.AddNode(1)
                                C1FlexGrid1(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid) = Chr(158) & "Dummyknoten Aufträge und Zahlungen"
                                C1FlexGrid1.Rows(C1FlexGrid1.Rows.Count - 1).UserData = "DU" & CStr(PROJEKTID)
                                C1FlexGrid1.SetCellImage(C1FlexGrid1.Rows.Count - 1, treeColumnInGrid, ImageList1.Images(4))
                                ' The BeforeCollapse handler is detached while the new node is
                                ' collapsed, so this collapse made by code does not run it, and it
                                ' is attached again straight after.
                                RemoveHandler C1FlexGrid1.BeforeCollapse, AddressOf C1FlexGrid1_BeforeCollapse
                                newNode.Expanded = False
                                AddHandler C1FlexGrid1.BeforeCollapse, AddressOf C1FlexGrid1_BeforeCollapse
                            End If
                        End If
                        lastProjekt = PROJEKTNR
                    End If
                End If
            Next

        Catch ex As System.Exception
            ' Any error stops the loop and only shows its message, so the controls keep whatever
            ' rows were added up to that point.
            MessageBox.Show(ex.Message)
        End Try
    End Sub
#End Region

#Region "Form Handling"
    ''' <summary>
    ''' VB's True is -1, so the structure flag is stored as -1 or 0 and read back with CBool in
    ''' frmProjTree_Load.
    ''' </summary>
    Private Sub frmProjTree_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If mvarShowStruktur Then
            Bechwin_Schreiben("bp_ProjTreeNet", "ShowStruktur", -1)
        Else
            Bechwin_Schreiben("bp_ProjTreeNet", "ShowStruktur", 0)
        End If

        'globale Variablen neu belegen für Configdatei
        mvarInFormHeight = Me.Height
        mvarInFormWidth = Me.Width
        mvarInFormPosX = Me.Left
        mvarInFormPosY = Me.Top
        ' The current size and position are copied into the config fields first so that
        ' SaveSetting_FRMStartLocationSize can write them.
        SaveSetting_FRMStartLocationSize()

        bpLibLicense.DestroyLicenseServer()
        DestroyTranslateServer()
    End Sub

    ''' <summary>
    ''' comeFromLoad stays True for the whole first build and is reset only after fensterNeuaufbau
    ''' returns.
    ''' </summary>
    Private Sub frmProjTree_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TransForm(Me, Nothing)
        comeFromLoad = True
        ' If nothing is stored yet, the default -1 turns the structure display on.
        mvarShowStruktur = CBool(Bechwin_Eintrag("bp_ProjTreeNet", "ShowStruktur", -1))
        chkShowStruktur.Checked = mvarShowStruktur
        C1FlexGrid1.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Normal).Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None

        ' The permission dictionary is filled only when it is empty, so reopening the form reuses
        ' the entries already loaded.
        If dicUserBerechtigungen.Count = 0 Then
            Fill_dicUserBerechtigungen("ALLE", Nothing)
        End If

        If bpLibLicense.IsStudent() Then
            mvarInIsStudent = True
        End If

        ' The button images are loaded before the combo box is filled and the tree is built,
        ' because those steps assign image keys.
        fill_imlBtnProFilter()

        fill_cmbProFilter("", True)

        fensterNeuaufbau()
        comeFromLoad = False

        'Configurationsdatei auslesen für Fenstergrösse
        If mvarInFormHeight <> 0 AndAlso mvarInFormWidth <> 0 AndAlso mvarInFormPosX <> 0 AndAlso mvarInFormPosY <> 0 Then
            Me.Height = mvarInFormHeight
            Me.Width = mvarInFormWidth
            Me.SetDesktopLocation(mvarInFormPosX, mvarInFormPosY)
        Else
            LoadSetting_FRMStartLocationSize()
        End If
    End Sub
#End Region

#Region "Immer"
    'Diese Funktion und die auf globaler Ebene ("Immer") muss als allerletztes vor Funktionsabschluss überprüft werden
    'Darf keinen Zweig unberücksichtigt lassen.
    Private Sub cmbProFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProFilter.SelectedIndexChanged
        ' Selecting an entry runs the same code as pressing Enter in the combo box.
        cmbProFilter_KeyUp(sender, New KeyEventArgs(Keys.Enter))
    End Sub

    Private Sub cmbProFilter_KeyUp(sender As Object, e As KeyEventArgs) Handles cmbProFilter.KeyUp
        If e.KeyCode = Keys.Enter Then                                  ' "Immer"...
            ' fill_cmbProFilter and the SelectedIndex = 0 assignments below change the selection.
            ' With the handler detached, those changes do not call this method again. The handler
            ' is attached again at the end of the Enter branch.
            RemoveHandler cmbProFilter.SelectedIndexChanged, AddressOf Me.cmbProFilter_SelectedIndexChanged


            ' The UserData key of the current grid row is remembered so that the same entry can be
            ' selected again after the rebuild.
            Dim selOBJ As String = ""
            If C1FlexGrid1.Row >= C1FlexGrid1.Rows.Fixed AndAlso C1FlexGrid1.Row <= C1FlexGrid1.Rows.Count - 1 Then
                selOBJ = C1FlexGrid1.Rows(C1FlexGrid1.Row).UserData.ToString()
            End If

            Dim tmpevaProFilter As String = cmbProFilter.Text.Trim
            ' "*", "**" and entries starting with "---" all mean no filter. A single trailing star
            ' is then removed: "12*" becomes "12" and "12**" becomes "12*".
            If tmpevaProFilter = "*" Or tmpevaProFilter = "**" Or tmpevaProFilter.Trim.StartsWith("---") Then
                tmpevaProFilter = ""
            End If
            If tmpevaProFilter <> "" Then
                If tmpevaProFilter.EndsWith("*") Then
                    tmpevaProFilter = tmpevaProFilter.Substring(0, tmpevaProFilter.Length - 1)

                End If

            End If

            If tmpevaProFilter <> "" Then
                '20140226 eingesetzt:
                Dim filterFandImListe As Boolean = False

                ' The stripped text is compared with the list entries. A value not yet in the list
                ' is appended to the stored filter list, using Chr(158) as the separator.
                For Each listFilter As String In cmbProFilter.Items
                    If tmpevaProFilter = listFilter Then
                        filterFandImListe = True
                        Exit For
                    End If
                Next

                If Not filterFandImListe Then
                    Bechwin_Schreiben("Projektfilter", "ALLGEMEIN", Bechwin_Eintrag("Projektfilter", "ALLGEMEIN", "") & Chr(158) & tmpevaProFilter)
                End If

                fill_cmbProFilter(tmpevaProFilter, False)
            Else
                ' With no filter, the first list entry is selected and the non-highlighted look is
                ' restored.
                cmbProFilter.SelectedIndex = 0
                cmbProFilter.BackColor = System.Drawing.Color.White
                btnProFilter.ImageKey = "btnprofilter_weiss"
            End If

            InProNrFilter = tmpevaProFilter
            fensterNeuaufbau()

            If tmpevaProFilter <> "" Then
                ' If the filter leaves the grid empty, the user is told, the filter is cleared and
                ' the tree is rebuilt once more without it.
                If C1FlexGrid1.Rows.Count = 0 Then
                    MsgBox(Trt("Keine Treffer für diesen Projektfilter gefunden"), vbInformation Or vbSystemModal, Trt("Keine Treffer"))
                    'Filter wieder entfernen und Dialog ohne Filter anzeigen
                    cmbProFilter.SelectedIndex = 0
                    InProNrFilter = ""
                    fensterNeuaufbau()
                End If
            End If

            If C1FlexGrid1.Rows.Count > 0 AndAlso selOBJ <> "" Then
                Try
                    ' If FindRowInUserData returns an index outside the grid, or throws an error,
                    ' the selection falls back to row 0.
                    C1FlexGrid1.Row = FindRowInUserData(C1FlexGrid1, selOBJ)
                    Flex_MakeRowVisibleNewGrid(C1FlexGrid1, C1FlexGrid1.Row)
                    C1FlexGrid1.TopRow = C1FlexGrid1.Row
                    If C1FlexGrid1.Row < 0 OrElse C1FlexGrid1.Row > C1FlexGrid1.Rows.Count - 1 Then
                        C1FlexGrid1.Row = 0
                    End If
                Catch
                    C1FlexGrid1.Row = 0
                End Try
            End If
            AddHandler cmbProFilter.SelectedIndexChanged, AddressOf Me.cmbProFilter_SelectedIndexChanged
        End If
    End Sub

    ''' <summary>
    ''' Opens the filter dialog with the current list, selection and structure filter, then applies
    ''' whatever the user confirmed.
    ''' </summary>
    Private Sub btnProFilter_Click(sender As Object, e As EventArgs) Handles btnProFilter.Click
        Dim FilterNeuAufbauString As Boolean = False
        Dim tmpString As String = ""
        ' Every entry is followed by Chr(158), so entries "A" and "B" give "A" & Chr(158) & "B" &
        ' Chr(158).
        For Each objProNrText As Object In cmbProFilter.Items
            tmpString &= objProNrText.ToString() & Chr(158)
        Next
        Dim dlgProjFilt As New frmProjektfilter(bProFilterIsOn, tmpString, cmbProFilter.SelectedIndex, InStrukturIDFilter)
        If whatKindOfTree = TREE_STRUKTUREN_MIT_PROJEKTEN Then
            ' The structure filter cannot be set in the dialog when the window already shows
            ' structures with projects.
            dlgProjFilt.MakeStrukturfilterEinstellbar = False
        End If
        dlgProjFilt.ShowDialog()

        If dlgProjFilt.OkPressed Then
            ' The old and new values are compared before they are assigned, so the rebuild happens
            ' only when the structure or the text filter actually changed.
            If InStrukturIDFilter <> dlgProjFilt.ChoosenStrukturID OrElse InProNrFilter <> dlgProjFilt.ChoosenFilter Then
                FilterNeuAufbauString = True
            End If

            ' Any ID of 0 or below is stored as -1, the value that fensterNeuaufbau treats as no
            ' structure filter.
            If dlgProjFilt.ChoosenStrukturID > 0 Then
                InStrukturIDFilter = dlgProjFilt.ChoosenStrukturID
            Else
                InStrukturIDFilter = -1
            End If

            ' An empty result normally leaves the filter as it is. Only when the dialog deleted or
            ' changed the list is the combo box reset to its first entry.
            If dlgProjFilt.ChoosenFilter = "" Then
                If dlgProjFilt.ListDeleted Or dlgProjFilt.ListChanged Then
                    'Wenn ganze Liste abgeschossen wird: kommt ja in Filter nichts zurück...
                    cmbProFilter.SelectedIndex = 0
                    InProNrFilter = cmbProFilter.Text
                End If
            Else
                cmbProFilter.Text = dlgProjFilt.ChoosenFilter
                InProNrFilter = cmbProFilter.Text
            End If

            'Neu! 20141113
            Dim abgeschlosseneProjekteAusblendenChanged As Boolean = False
            ' The checkbox hides closed projects, so its value is inverted to get the show flag.
            InShowGeschlosseneProjekte = Not dlgProjFilt.chkAbgeschlosseneProsAusbleneden.Checked
            If dlgProjFilt.ChkAbgeschlosseneProjekteAusblendenChanged Then
                abgeschlosseneProjekteAusblendenChanged = True
            End If

            ' A rebuild also happens after the list was deleted or changed, or after the
            ' closed-projects option was toggled, even if neither filter value changed.
            If FilterNeuAufbauString OrElse (dlgProjFilt.ChoosenFilter = "" AndAlso (dlgProjFilt.ListDeleted Or dlgProjFilt.ListChanged)) OrElse
                        abgeschlosseneProjekteAusblendenChanged Then
                ' After the normalisation above, the ID is either positive or -1, so the label is
                ' only updated when a real structure was chosen.
                If InStrukturIDFilter >= 0 Then 'muss in dieser Version immer so sein!
                    lblHutStrukturBez.Text = " " & Trt("Strukturwahl:") & " " & GetHutBezeichnung(InStrukturIDFilter)
                End If
                fensterNeuaufbau()
            End If

            ' The filter controls are highlighted when the stored NurAktivStatus setting is not
            ' "0" or a real number filter is set. Otherwise only a selection other than the first
            ' entry highlights them.
            If Bechwin_Eintrag("Projektfilter", "NurAktivStatus", 0) <> "0" OrElse (InProNrFilter <> "" AndAlso Not InProNrFilter.StartsWith("---")) Then
                btnProFilter.ImageKey = "btnprofilter_gelb"
                cmbProFilter.BackColor = System.Drawing.Color.FromArgb(255, 255, 168)
            Else
                If cmbProFilter.SelectedIndex = 0 Then
                    btnProFilter.ImageKey = "btnprofilter_weiss"
                    cmbProFilter.BackColor = System.Drawing.Color.White
                Else
                    btnProFilter.ImageKey = "btnprofilter_gelb"
                    cmbProFilter.BackColor = System.Drawing.Color.FromArgb(255, 255, 168)
                End If
            End If

        End If
        ' The dialog is disposed only after all its result properties have been read.
        dlgProjFilt.Dispose()
        dlgProjFilt = Nothing
    End Sub
#End Region

#Region "FensterNeuaufbau"
    ''' <summary>
    ''' Rebuilds the whole window from the current filter fields: it resets the toolbar and both
    ''' controls, refills them, then sets the highlighting, row heights, expansion and selection.
    ''' </summary>
    Private Sub fensterNeuaufbau()
        'Buttons, die immer disabled sind:
        NeuToolStripButton.Enabled = False
        ToolStripButtonNeueHierarchie.Enabled = False
        ToolStripButtonNeueUnterhierarchie.Enabled = False
        ToolStripButtonLoescheHierarchie.Enabled = False
        ToolStripSeparator3.Enabled = False
        ToolStripSeparator2.Enabled = False

        'Buttons, die immer invisible sind:
        NeuToolStripButton.Visible = False
        ToolStripButtonNeueHierarchie.Visible = False
        ToolStripButtonNeueUnterhierarchie.Visible = False
        ToolStripButtonLoescheHierarchie.Visible = False
        ToolStripSeparator3.Visible = False
        ToolStripSeparator2.Visible = False

        StrukturFilterEinAus(False)

        With TreeAuswahl
            .CheckBoxes = False
            .ShowLines = True
            .ShowPlusMinus = True
            .ShowRootLines = True
            .Indent = 9
            .Nodes.Clear()
        End With

        With C1FlexGrid1
            ' The grid is reset to two string columns with no rows before buildTree adds rows
            ' again.
            .Cols.Count = 2
            .Cols(0).Name = "NUMMER"
            .Cols(0).DataType = GetType(String)
            .Cols(1).Name = "BEZEICHNUNG"
            .Cols(1).DataType = GetType(String)
            .Rows.Count = 0
            .Tree.Column = treeColumnInGrid
        End With

        ' Drawing is switched off while rows are added and collapsed, and switched back on only
        ' after the selection is set.
        C1FlexGrid1.Redraw = False
        buildTree()
        ' The highlight is shown when closed projects are hidden or a number filter is set.
        If Not mvarInShowGeschlosseneProjekte OrElse mvarInProNrFilter <> "" Then
            FilterEinAus(True)
        Else
            FilterEinAus(False)
        End If
        If mvarInStrukturIDFilter > -1 Then
            StrukturFilterEinAus(True)
        Else
            StrukturFilterEinAus(False)
        End If

        ' Row heights are set after buildTree, because only the rows that exist at this point are
        ' changed.
        For Each gridrow As C1.Win.C1FlexGrid.Row In C1FlexGrid1.Rows
            gridrow.HeightDisplay = _RowDisplayHeight
        Next

        collapseAll()

        ' After everything is collapsed, the first row is expanded again only if it is a structure
        ' row ("ST" key) that has children.
        If C1FlexGrid1.Rows.Count > 0 Then
            Dim firstRow As Row = C1FlexGrid1.Rows(C1FlexGrid1.Rows.Fixed)
            Dim firstNode As Node = firstRow.Node

            If firstRow.UserData.ToString().StartsWith("ST") AndAlso firstNode.Children > 0 Then
                firstNode.Expanded = True
            End If
        End If

        positionToProjekt()

        C1FlexGrid1.Redraw = True
        If C1FlexGrid1.CanFocus Then
            C1FlexGrid1.Focus()
        End If
    End Sub

#End Region

#Region "NeuaufbausUnterformulare"

    Private Sub StrukturFilterEinAus(ByVal parEin As Boolean)
        ' The Static value is read on the first call, before any call has shrunk the row, so it
        ' keeps the panel row's original height for later calls that turn the filter display on
        ' again.
        Static lRowStylesHeight As Single = TableLayoutPanel1.RowStyles(0).Height
        With TableLayoutPanel1
            If parEin Then
                .RowStyles(0).Height = lRowStylesHeight
                btnDelStrukturfilter.Visible = True
                lblHutStrukturBez.Visible = True
            Else
                ' A height of 1 instead of 0 practically hides the structure filter row.
                .RowStyles(0).Height = 1
                btnDelStrukturfilter.Visible = False
                lblHutStrukturBez.Visible = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Switches between the highlighted and the normal look of the filter button and combo box, the
    ''' same two looks also set directly in btnProFilter_Click.
    ''' </summary>
    Private Sub FilterEinAus(ByVal parEin As Boolean)
        If parEin Then
            btnProFilter.ImageKey = "btnprofilter_gelb"
            cmbProFilter.BackColor = System.Drawing.Color.FromArgb(255, 255, 168)
        Else
            btnProFilter.ImageKey = "btnprofilter_weiss"
            cmbProFilter.BackColor = System.Drawing.Color.White
        End If
    End Sub

#End Region

#Region "TreeAuswahl"
    Private Sub TreeAuswahl_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeAuswahl.NodeMouseDoubleClick
        ' Shows the node's tag, for example "PR" followed by the project ID.
        MsgBox(e.Node.Tag.ToString())
    End Sub
#End Region

#Region "CommandButtons"
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Closing raises FormClosed, which saves the settings and shuts down the servers.
        Me.Close()
    End Sub
#End Region

End Class
