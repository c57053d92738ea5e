' Handles the events of the element catalogue form: ribbon buttons, context menus, and mouse and
' drag events of the tree grid (BechFlexTree) and the detail grid (BechFlexDetail). A refresh
' event from one grid is passed to the other grid and to the copy window's grid while that window
' is open and not disposed, so all views of an element stay in step. Copy, cut, delete and paste
' share the form-level list _CopyElementsList and act on TargetGrid, which the last mouse click on
' either grid sets. The filter toggle and combo box drive SetFilter, which refills the tree and
' removes the detail tab. On Shown the form prepares the grid and starts a background worker, and
' on closing it writes the window settings and the element cache.
Imports torviNex.ModAllgemein
Imports torviNex.ModLeistung
Imports BPKonstanten.mod.NETOffice
Imports torviNex._ClassEvents
Imports System.Runtime.InteropServices
Imports torviNex.ModAllgTranNET
Imports torviNex.FormElementKatalog

Imports bpEleKatBase.bpEleKat
Imports System.ComponentModel

Partial Public Class FormElementKatalog
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Answers a request for elements by GUID. obj must be a Collection, whose keys start at 1:
    ''' item 1 holds GUIDs separated by ";" and item 2 is passed unchanged to PostSend. GUIDs that
    ''' EleKat.GetElement cannot resolve are dropped. For example, "g1;g2;x" with x unknown sends an
    ''' XML list of two elements under STR_ELEMENTENET.
    ''' </summary>
    Private Sub ReturnElementsFromGUIDs(obj As Object)
        Dim aTemp As Collection
        aTemp = obj
        ' "g1;" splits into "g1" and an empty string, and the empty part is looked up like any
        ' other GUID.
        Dim sGUIDs() As String = Split(aTemp.Item(1), ";")
        Dim aGUIDs As New List(Of ClassInnerItem)

        For Each sGUID As String In sGUIDs
            ' The lookup runs once for the test and once more for the add, and only resolved
            ' elements enter the list.
            If EleKat.GetElement(sGUID) IsNot Nothing Then
                aGUIDs.Add(EleKat.GetElement(sGUID))
            End If
        Next
        Dim sElementList = EleKat.SerializeElementsToXML(aGUIDs)
        ' The serialized list goes as the last argument of PostSend, and the value from item 2 of
        ' the request goes with it.
        bppost.PostSend(, STR_ELEMENTENET, , , aTemp.Item(2), , , , , , , sElementList)
    End Sub


#Disable Warning BC40018 ' Handlernamen sind die gleichen
    ''' <summary>
    ''' Closing only; FormElementKatalog_FormClosing does the saving, so every close button leads
    ''' through the same path.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton2.Click
        'Von nun kann i eben nu schliassn
        Me.Close()
    End Sub
#Enable Warning BC40018 ' Handlernamen sind die gleichen

    Private Sub ToolStripButtonExit_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonExit.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Refuses drops on the tree while the filter is on. With the filter off, the effect is left as
    ''' it was already set. SetupContextMenuStripTree disables the tree's editing menu items for the
    ''' same state.
    ''' </summary>
    Private Sub BechFlexTree_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles BechFlexTree.DragOver
        If RibbonToggleButtonFilter.Pressed Then
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ''' <summary>
    ''' Passes the tree's content-only refresh to the detail grid and the copy window, but not back
    ''' to the tree, so the refresh cannot loop.
    ''' </summary>
    Private Sub BechFlexTree_ElementInhaltOnlyNeedsRefresh(Nummer As String) Handles BechFlexTree.ElementInhaltOnlyNeedsRefresh
        BechFlexDetail.RefreshGridElementInhaltOnly(0, Nummer)
        ' _CopyWindow can still hold a form the user has already closed, so IsDisposed is checked
        ' along with Nothing.
        If _CopyWindow IsNot Nothing AndAlso Not _CopyWindow.IsDisposed Then
            _CopyWindow.EleTreeGrid1.RefreshGridElementInhaltOnly(0, Nummer)
        End If
    End Sub

    Private Sub BechFlexTree_ElementInhaltOnlyNeedsRefreshGUID(GUID As String) Handles BechFlexTree.ElementInhaltOnlyNeedsRefreshGUID
        BechFlexDetail.RefreshGridElementInhaltOnlyByGUID(GUID)
        If _CopyWindow IsNot Nothing AndAlso Not _CopyWindow.IsDisposed Then
            _CopyWindow.EleTreeGrid1.RefreshGridElementInhaltOnlyByGUID(GUID)
        End If
    End Sub

    ''' <summary>
    ''' The detail grid is not redrawn during the row refresh. Because
    ''' BechFlexDetail_BeforeRowColChange only runs fillSubDetails when Redraw is True, any row
    ''' change during this refresh does not refill the sub-details either.
    ''' </summary>
    Private Sub BechFlexTree_ElementNeedsRefresh(Nummer As String) Handles BechFlexTree.ElementNeedsRefresh
        BechFlexDetail.Redraw = False
        BechFlexDetail.RefreshGridElement(0, Nummer)
        BechFlexDetail.Redraw = True
        If _CopyWindow IsNot Nothing AndAlso Not _CopyWindow.IsDisposed Then
            _CopyWindow.EleTreeGrid1.RefreshGridElement(0, Nummer)
        End If
    End Sub

    ''' <summary>
    ''' Restricts editing of the "Preis" column only. When the row's item is a ClassInnerPosition,
    ''' the price combo is bound to that position's StammPreise before editing starts. For any other
    ''' item, or a row without an element, the edit is cancelled. Other columns pass through
    ''' untouched.
    ''' </summary>
    Private Sub BechFlexDetail_BeforeEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles BechFlexDetail.BeforeEdit
        Dim Spaltenname As String = BechFlexDetail.Cols(e.Col).Name
        If Spaltenname = "Preis" And BechFlexDetail.GetElement(e.Row) IsNot Nothing Then
            If TypeOf (BechFlexDetail.GetElement(e.Row)).Item Is ClassInnerPosition Then
                Me._C1ComboPreise.DataSource = CType(BechFlexDetail.GetElement(e.Row).Item, ClassInnerPosition).StammPreise
            Else
                If Spaltenname = "Preis" Then e.Cancel = True
            End If
        Else
            If Spaltenname = "Preis" Then e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Reads the IPC storage area of the shared clipboard. The drop is taken into the target row
    ''' only when the sending module's name starts with "LBS"; for example "LBSxyz" is taken, while
    ''' "ABC" is ignored.
    ''' </summary>
    Private Sub BechFlexDetail_DragDropExternal(targetRow As Integer) Handles BechFlexDetail.DragDropExternal
        clsClip.GetData(bp_Runtime.enumCLIP_StorageArea.IPC_STG)
        If Strings.Left(clsClip.sModul, 3) = "LBS" Then
            TakeClipPos(targetRow)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the tree's handlers: a change in the detail grid refreshes the tree and the copy
    ''' window, but not the detail grid itself.
    ''' </summary>
    Private Sub BechFlexDetail_ElementInhaltOnlyNeedsRefresh(Nummer As String) Handles BechFlexDetail.ElementInhaltOnlyNeedsRefresh
        BechFlexTree.RefreshGridElementInhaltOnly(0, Nummer)
        If _CopyWindow IsNot Nothing AndAlso Not _CopyWindow.IsDisposed Then
            _CopyWindow.EleTreeGrid1.RefreshGridElementInhaltOnly(0, Nummer)
        End If
    End Sub

    Private Sub BechFlexDetail_ElementInhaltOnlyNeedsRefreshGUID(GUID As String) Handles BechFlexDetail.ElementInhaltOnlyNeedsRefreshGUID
        BechFlexTree.RefreshGridElementInhaltOnlyByGUID(GUID)
        If _CopyWindow IsNot Nothing AndAlso Not _CopyWindow.IsDisposed Then
            _CopyWindow.EleTreeGrid1.RefreshGridElementInhaltOnlyByGUID(GUID)
        End If
    End Sub

    ''' <summary>
    ''' Redraw is switched off around the tree row refresh and on again before the copy window is
    ''' updated.
    ''' </summary>
    Private Sub BechFlexDetail_ElementNeedsRefresh(Nummer As String) Handles BechFlexDetail.ElementNeedsRefresh
        BechFlexTree.Redraw = False
        BechFlexTree.RefreshGridElement(0, Nummer)
        BechFlexTree.Redraw = True
        If _CopyWindow IsNot Nothing AndAlso Not _CopyWindow.IsDisposed Then
            _CopyWindow.EleTreeGrid1.RefreshGridElement(0, Nummer)
        End If
    End Sub


    ''' <summary>
    ''' A right click shows the tree menu only when the selection's top row is above 0, so row 0
    ''' gets no menu. Any mouse button makes the tree the TargetGrid for the ribbon copy, cut,
    ''' delete and paste buttons.
    ''' </summary>
    Private Sub BechFlexTree_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles BechFlexTree.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            BechFlexTree.HitTest(e.Location.X, e.Location.Y)

            If BechFlexTree.Selection.TopRow > 0 Then
                ContextMenuStripTree.Show(BechFlexTree, e.Location)
            End If
        End If
        Me.TargetGrid = BechFlexTree
    End Sub
    ''' <summary>
    ''' Pastes the internal copy list into the tree. The second argument False separates this from
    ''' the "as new element" variant below, and both pass -2.
    ''' </summary>
    Private Sub EinfügenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EinfügenToolStripMenuItem.Click
        BechFlexTree.PasteElements(_CopyElementsList, False, -2)
    End Sub

    Private Sub EinfügenAlsNeuesElementToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles EinfügenAlsNeuesElementToolStripMenuItem1.Click
        BechFlexTree.PasteElements(_CopyElementsList, True, -2)
    End Sub
    ''' <summary>
    ''' Reuses the paste handler, which ignores its sender and event arguments, so Nothing is passed
    ''' for both.
    ''' </summary>
    Private Sub EToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EToolStripMenuItem.Click
        EinfügenToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    Private Sub SchließenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SchließenToolStripMenuItem.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Each of the four position-type items calls ChangeAktPosStatusDetail with its ClassPosstatus
    ''' value.
    ''' </summary>
    Private Sub NormalpositionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NormalpositionToolStripMenuItem.Click
        ChangeAktPosStatusDetail(ClassPosstatus.Normalposition)
    End Sub

    Private Sub EventualpositionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EventualpositionToolStripMenuItem.Click
        ChangeAktPosStatusDetail(ClassPosstatus.Eventualposition)
    End Sub

    Private Sub GrundpositionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GrundpositionToolStripMenuItem.Click
        ChangeAktPosStatusDetail(ClassPosstatus.Grundposition)
    End Sub

    Private Sub AlternativpositionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AlternativpositionToolStripMenuItem.Click
        ChangeAktPosStatusDetail(ClassPosstatus.Alternativposition)
    End Sub

    ''' <summary>
    ''' Rebuilds the enabled and checked states each time the menu opens, so they match the current
    ''' detail row.
    ''' </summary>
    Private Sub ContextMenuStripDetail_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripDetail.Opening
        SetupContextMenuStripDetail()
    End Sub

    ''' <summary>
    ''' Sets the position type of the current detail row. The order is: change the container, save
    ''' it with EleKat.SaveElementToDB, redraw the row from the saved container, then recalculate
    ''' the price. The menu items that call this are only enabled for Position rows (see
    ''' SetupContextMenuStripDetail), so a current element exists when it is reached from the menu.
    ''' </summary>
    Private Sub ChangeAktPosStatusDetail(newStatus As String)
        Dim aCurrentItem As ClassContainer = GetCurrentElement(BechFlexDetail)
        aCurrentItem.PosStatus = newStatus
        EleKat.SaveElementToDB(aCurrentItem)
        Me.BechFlexDetail.FillRowData(aCurrentItem, BechFlexDetail.Row, -1)
        Me.BechFlexDetail.UpdatePreis()
    End Sub

    ''' <summary>
    ''' Enables the Positionstyp submenu only for Position rows and checks the one item matching
    ''' PosStatus. A status outside the four leaves all of them unchecked. The element capture and
    ''' insert items depend on the tree selection instead: they are enabled when an element is
    ''' selected there whose Typ is not FeinElement.
    ''' </summary>
    Private Sub SetupContextMenuStripDetail()
        Dim aAktEL As ClassContainer = GetCurrentElement(BechFlexDetail)
        ' "Is Nothing = False" means IsNot Nothing, and AndAlso keeps .Typ from being read on
        ' Nothing.
        If aAktEL Is Nothing = False AndAlso aAktEL.Typ = ClassElementTyp.Position Then
            PositionstypToolStripMenuItem.Enabled = True
            AlternativpositionToolStripMenuItem.Checked = False
            GrundpositionToolStripMenuItem.Checked = False
            NormalpositionToolStripMenuItem.Checked = False
            EventualpositionToolStripMenuItem.Checked = False
            If aAktEL.PosStatus = ClassPosstatus.Alternativposition Then
                AlternativpositionToolStripMenuItem.Checked = True
            ElseIf aAktEL.PosStatus = ClassPosstatus.Grundposition Then
                GrundpositionToolStripMenuItem.Checked = True
            ElseIf aAktEL.PosStatus = ClassPosstatus.Normalposition Then
                NormalpositionToolStripMenuItem.Checked = True
            ElseIf aAktEL.PosStatus = ClassPosstatus.Eventualposition Then
                EventualpositionToolStripMenuItem.Checked = True
            End If
        Else
            PositionstypToolStripMenuItem.Enabled = False
        End If
        If BechFlexTree.SelectedElement IsNot Nothing AndAlso BechFlexTree.SelectedElement.Typ <> ClassElementSubTyp.FeinElement Then
            Me.ElementErfassenToolStripMenuItem.Enabled = True
            Me.ElementEinfügenToolStripMenuItem.Enabled = True
        Else
            Me.ElementErfassenToolStripMenuItem.Enabled = False
            Me.ElementEinfügenToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reads the GUID cell of the grid's current row and resolves it through EleKat.GetContainer.
    ''' Any exception from reading the cell or resolving it returns Nothing, so callers test for
    ''' Nothing instead of catching.
    ''' </summary>
    Private Function GetCurrentElement(BechFlexGrid As ElementKatalogGrid) As ClassContainer
        Dim iRowNr As Integer = BechFlexGrid.Row
        Try
            Return EleKat.GetContainer(CStr(BechFlexGrid(iRowNr, BechFlexGrid.GUIDCol)))
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as GetCurrentElement, but for a given row instead of the current one.
    ''' </summary>
    Private Function GetElement(BechFlexGrid As ElementKatalogGrid, rowNr As Integer) As ClassContainer
        Try
            Return EleKat.GetContainer(CStr(BechFlexGrid(rowNr, BechFlexGrid.GUIDCol)))
        Catch
            Return Nothing
        End Try
    End Function



    Private Sub ÜberschriftEinfügenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ÜberschriftEinfügenToolStripMenuItem.Click
        AddUeberschriftDetail()
    End Sub

    ''' <summary>
    ''' Shared by the context menu and the ribbon button, so both add the heading through the same
    ''' call.
    ''' </summary>
    Private Sub AddUeberschriftDetail()
        BechFlexDetail.AddUeberschrift()
    End Sub


    ''' <summary>
    ''' take_it runs while the form is still open, and the form closes afterwards.
    ''' </summary>
    Private Sub RibbonButtonTakeExit_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonTakeExit.Click
        take_it()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes the selected detail elements only when CheckMessageDelete returns True.
    ''' </summary>
    Private Sub LöschenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LöschenToolStripMenuItem.Click
        If CheckMessageDelete() Then
            BechFlexDetail.DeleteSelectedElements()
        End If
    End Sub


    ''' <summary>
    ''' Serializes the tree's current item when there is one. take_it runs in either case.
    ''' </summary>
    Private Sub RibbonButtonTake_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonTake.Click
        If GetCurrentElement(BechFlexTree) IsNot Nothing Then EleKat.SerializeElementToXML(GetCurrentElement(BechFlexTree).Item)
        take_it()
    End Sub

    ''' <summary>
    ''' Decides how the tree is filled. With the filter pressed but no type chosen (index below 1,
    ''' so -1 or 0) and an empty search text, the tree is filled normally and the toggle is
    ''' released. Otherwise the combo index becomes a type name, and FillFilter gets that name and
    ''' the search text. In all three branches the first view tab is selected and the detail tab is
    ''' removed.
    ''' </summary>
    Private Sub SetFilter()
        If RibbonToggleButtonFilter.Pressed Then
            If RibbonComboBoxFilter.SelectedIndex < 1 And Me.RibbonTextBoxSearchText.Text = "" Then
                BechFlexTree.FillNormal()
                ' The combo handler relies on a change of Pressed to run SetFilter through
                ' PressedButtonChanged, so here SetFilter runs again through the unpressed branch.
                RibbonToggleButtonFilter.Pressed = False
                TabControlAnsicht.SelectedIndex = 0
                TabControlAnsicht.TabPages.Remove(TabPageDetail)
            Else
                Dim sFilter As String = UCase(RibbonComboBoxFilter.Text)

                ' Index 1 to 4 map to the upper-case type names. Any other index gives "", so
                ' index 0 with search "abc" calls FillFilter("", "abc"), a search across all
                ' types.
                Select Case RibbonComboBoxFilter.SelectedIndex

                    Case 1
                        sFilter = "GEBÄUDEELEMENT"
                    Case 2
                        sFilter = "MAKROELEMENT"
                    Case 3
                        sFilter = "GROBELEMENT"
                    Case 4
                        sFilter = "FEINELEMENT"
                    Case Else
                        sFilter = ""
                End Select
                BechFlexTree.FillFilter(sFilter, Me.RibbonTextBoxSearchText.Text)
                TabControlAnsicht.SelectedIndex = 0
                TabControlAnsicht.TabPages.Remove(TabPageDetail)
            End If
        Else
            BechFlexTree.FillNormal()
            TabControlAnsicht.SelectedIndex = 0
            TabControlAnsicht.TabPages.Remove(TabPageDetail)
        End If
    End Sub

    Private Sub RibbonToggleButtonFilter_PressedButtonChanged(sender As System.Object, e As System.EventArgs) Handles RibbonToggleButtonFilter.PressedButtonChanged
        SetFilter()
    End Sub

    ''' <summary>
    ''' Keeps the toggle in line with the combo box. If there is nothing to filter, the toggle is
    ''' released, or SetFilter is called directly when it is already released. If there is something
    ''' to filter, the toggle is pressed, or SetFilter is called directly when it is already
    ''' pressed. A change of Pressed runs SetFilter through its event, so each path reaches
    ''' SetFilter.
    ''' </summary>
    Private Sub RibbonComboBoxFilter_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles RibbonComboBoxFilter.SelectedIndexChanged
        If RibbonComboBoxFilter.SelectedIndex < 1 And Me.RibbonTextBoxSearchText.Text = "" Then
            If RibbonToggleButtonFilter.Pressed Then
                RibbonToggleButtonFilter.Pressed = False
            Else
                SetFilter()
            End If
        Else
            If RibbonToggleButtonFilter.Pressed = False Then
                RibbonToggleButtonFilter.Pressed = True
            Else
                SetFilter()
            End If
        End If
    End Sub

    Private Sub NeueGruppeToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NeueGruppeToolStripMenuItem.Click
        AddGruppeTree()
    End Sub


    ''' <summary>
    ''' The seven tree editing items are enabled or disabled together, by filter state only.
    ''' </summary>
    Private Sub SetupContextMenuStripTree()
        If RibbonToggleButtonFilter.Pressed Then
            NeuesElementToolStripMenuItem.Enabled = False
            NeueGruppeToolStripMenuItem.Enabled = False
            NeuesUnterelementToolStripMenuItem.Enabled = False
            NeueHierarchieToolStripMenuItem.Enabled = False
            EinfügenAlsNeuesElementToolStripMenuItem1.Enabled = False
            EinfügenToolStripMenuItem.Enabled = False
            LöschenToolStripMenuItem1.Enabled = False
        Else
            NeuesElementToolStripMenuItem.Enabled = True
            NeueGruppeToolStripMenuItem.Enabled = True
            NeuesUnterelementToolStripMenuItem.Enabled = True
            NeueHierarchieToolStripMenuItem.Enabled = True
            EinfügenAlsNeuesElementToolStripMenuItem1.Enabled = True
            EinfügenToolStripMenuItem.Enabled = True
            LöschenToolStripMenuItem1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Adds a new group to the tree and fills the details for the row that is current after
    ''' AddElement. It then starts editing that row at the column index that BechFlexDetail gives
    ''' for "Kurztext".
    ''' </summary>
    Private Sub AddGruppeTree()
        Dim eeItem As ClassInnerGruppe = New ClassInnerGruppe()
        BechFlexTree.AddElement(eeItem)
        fillDetails((BechFlexTree.GetElement(BechFlexTree.Row).GUID))
        BechFlexTree.StartEditing(BechFlexTree.Row, BechFlexDetail.Cols("Kurztext").Index)
    End Sub


    ''' <summary>
    ''' Creates a new element from the tree selection and does nothing without one. With a
    ''' ClassInnerElement selected, bSameLevel False opens the dialog as (item, True) and uses
    ''' AddElement, while True opens it as (item, False) and uses AddElementSameLevel. Any other
    ''' selected item gets the plain dialog, and bSameLevel stays as passed. For example, the menu
    ''' passes True and the ribbon passes False. The dialog is disposed whether or not OK was
    ''' pressed.
    ''' </summary>
    Private Sub AddElement(Optional bSameLevel As Boolean = False)

        If BechFlexTree.SelectedElement Is Nothing = False Then

            Dim frmNeuesElement As FormNeuesElement

            If TypeOf BechFlexTree.SelectedElement.Item Is ClassInnerElement And bSameLevel = False Then
                frmNeuesElement = New FormNeuesElement(BechFlexTree.SelectedElement.Item, True)
            ElseIf TypeOf BechFlexTree.SelectedElement.Item Is ClassInnerElement Then
                frmNeuesElement = New FormNeuesElement(BechFlexTree.SelectedElement.Item, False)
                bSameLevel = True
            Else
                frmNeuesElement = New FormNeuesElement()
            End If

            frmNeuesElement.ParentWindow = Me
            frmNeuesElement.ImageList1 = ImageListElementKatalog

            If frmNeuesElement.ShowDialog() = DialogResult.OK Then
                Dim eeItem As New ClassInnerElement()

                ' The type is upper-cased, so "Grobelement" is stored as "GROBELEMENT", the same
                ' spelling that SetFilter passes to FillFilter.
                eeItem.Typ = UCase(frmNeuesElement.ComboBoxElementtyp.Text)
                eeItem.Kurztext = frmNeuesElement.TextBoxKurztext.Text
                eeItem.Nummer = frmNeuesElement.TextBoxNummer.Text
                eeItem.Einheit = frmNeuesElement.C1ComboDimension.Text

                If bSameLevel Then
                    BechFlexTree.AddElementSameLevel(eeItem)
                Else
                    BechFlexTree.AddElement(eeItem)
                End If
                ' The details follow the row that is current after the insert.
                fillDetails(BechFlexTree.GetElement(BechFlexTree.Row).GUID)
            End If
            frmNeuesElement.Dispose()
            frmNeuesElement = Nothing
        End If


    End Sub


    ''' <summary>
    ''' Adds an element to the detail grid, with the dialog based on the tree's selection.
    ''' BechFlexTree.SelectedElement must be set before this runs, because its Item is read
    ''' directly. Only a ClassInnerElement selection gives the dialog a starting item.
    ''' </summary>
    Private Sub AddElementDetail()
        Dim iSelectedRowLevel As Integer = BechFlexDetail.Rows(BechFlexDetail.Row).Node.Level
        Dim frmNeuesElement As FormNeuesElement

        If TypeOf BechFlexTree.SelectedElement.Item Is ClassInnerElement Then
            frmNeuesElement = New FormNeuesElement(BechFlexTree.SelectedElement.Item, True)
        Else
            frmNeuesElement = New FormNeuesElement()
        End If
        frmNeuesElement.ParentWindow = Me
        frmNeuesElement.ImageList1 = ImageListElementKatalog
        If frmNeuesElement.ShowDialog() = DialogResult.OK Then
            Dim eeItem As New ClassInnerElement()

            eeItem.Typ = UCase(frmNeuesElement.ComboBoxElementtyp.Text)
            eeItem.Kurztext = frmNeuesElement.TextBoxKurztext.Text
            eeItem.Nummer = frmNeuesElement.TextBoxNummer.Text
            eeItem.Einheit = frmNeuesElement.C1ComboDimension.Text

            BechFlexDetail.AddElement(eeItem)
        End If
        frmNeuesElement.Dispose()
        frmNeuesElement = Nothing
    End Sub


    ''' <summary>
    ''' The context menu creates elements on the same level as the selection.
    ''' </summary>
    Private Sub NeuesElementToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NeuesElementToolStripMenuItem.Click
        AddElement(True)
    End Sub

    ''' <summary>
    ''' Fills the internal list used by every paste in this form and also places the selection on
    ''' the clipboard.
    ''' </summary>
    Private Sub KopierenToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles KopierenToolStripMenuItem2.Click
        _CopyElementsList = BechFlexDetail.GetElementsForCopy()
        BechFlexDetail.SetSelectionToClipboard()
    End Sub

    Private Sub EinfügenToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles EinfügenToolStripMenuItem1.Click
        BechFlexDetail.PasteElements(_CopyElementsList, False, -2)
    End Sub

    Private Sub KopierenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles KopierenToolStripMenuItem.Click
        _CopyElementsList = BechFlexTree.GetElementsForCopy()
        BechFlexTree.SetSelectionToClipboard()
    End Sub

    ''' <summary>
    ''' Cut from the detail grid keeps the internal list and deletes without CheckMessageDelete. It
    ''' does not touch the clipboard.
    ''' </summary>
    Private Sub AusschneidenToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles AusschneidenToolStripMenuItem2.Click
        _CopyElementsList = BechFlexDetail.GetElementsForCopy()
        BechFlexDetail.DeleteSelectedElements()
    End Sub

    ''' <summary>
    ''' Runs before the detail grid moves to another cell. Sub-details are filled only while Redraw
    ''' is on, so the row refreshes that switch it off skip them. The detail tab follows the new
    ''' row's item type: a position selects the long-text tab and an element selects the element
    ''' tab. Anything else leaves the tab as it is, and errors reading the new row are swallowed.
    ''' Ribbon buttons are updated in every case.
    ''' </summary>
    Private Sub BechFlexDetail_BeforeRowColChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles BechFlexDetail.BeforeRowColChange
        If BechFlexDetail.Redraw = True Then
            fillSubDetails()
        End If
        Try
            If TypeOf (BechFlexDetail.GetElement(e.NewRange.r1)).Item Is ClassInnerPosition Then
                TabControlDetail.SelectedTab = TabPagePositionLangtext
            ElseIf TypeOf (BechFlexDetail.GetElement(e.NewRange.r1)).Item Is ClassInnerElement Then
                TabControlDetail.SelectedTab = TabPageDetailElement

            End If
            BechFlexDetail.Focus()
        Catch
        End Try
        enableRibbonButtonsDetail()
    End Sub


    ''' <summary>
    ''' Makes the detail grid the target of the ribbon copy, cut, delete and paste buttons.
    ''' </summary>
    Private Sub BechFlexDetail_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles BechFlexDetail.MouseClick
        TargetGrid = BechFlexDetail
    End Sub

    ''' <summary>
    ''' The ribbon edit buttons do nothing until one grid has been clicked and so set as TargetGrid.
    ''' </summary>
    Private Sub RibbonButtonCopy_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonCopy.Click
        If TargetGrid IsNot Nothing Then
            _CopyElementsList = TargetGrid.GetElementsForCopy()
            TargetGrid.SetSelectionToClipboard()
        End If
    End Sub

    ''' <summary>
    ''' Ribbon cut, like the detail menu's cut, deletes without asking, while ribbon delete asks
    ''' first.
    ''' </summary>
    Private Sub RibbonButtonCut_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonCut.Click
        If TargetGrid IsNot Nothing Then
            _CopyElementsList = TargetGrid.GetElementsForCopy()
            TargetGrid.DeleteSelectedElements()
        End If
    End Sub

    Private Sub RibbonButtonDelete_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonDelete.Click
        If TargetGrid IsNot Nothing Then
            If CheckMessageDelete() Then
                TargetGrid.DeleteSelectedElements()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same arguments as the context menu paste (False, -2) on whichever grid was clicked last.
    ''' </summary>
    Private Sub RibbonButtonPaste_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonPaste.Click
        If TargetGrid IsNot Nothing Then
            TargetGrid.PasteElements(_CopyElementsList, False, -2)
        End If
    End Sub

    ''' <summary>
    ''' Starting a drag fills the same list that paste uses.
    ''' </summary>
    Private Sub BechFlexDetail_StartDrag(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles BechFlexDetail.StartDrag
        _CopyElementsList = BechFlexDetail.GetElementsForCopy()
    End Sub

    ''' <summary>
    ''' Loads settings, brings the window forward, and hides the tree and cuts it to its first row
    ''' before any loading. A marquee progress bar shows "Laden" and then the database step at 10.
    ''' The grid is set up before the worker starts. The worker reports progress, can be cancelled,
    ''' and is started at once.
    ''' </summary>
    Private Sub FormMain_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        _Settings.Laden()
        BringWindowToFront()
        BechFlexTree.Visible = False
        StartProgressBar(ProgressBarStyle.Marquee)
        SetProgressBarValue(Trt("Laden"), 0)


        SetUpGrid()

        BechFlexTree.Rows.Count = 1
        SetProgressBarValue(Trt("Lade Elemente aus Datenbank"), 10)

        backgroundWorker1 = New BackgroundWorker()
        backgroundWorker1.WorkerReportsProgress = True
        backgroundWorker1.WorkerSupportsCancellation = True

        backgroundWorker1.RunWorkerAsync()


    End Sub

    ''' <summary>
    ''' Called from another thread, it queues itself onto the UI thread with BeginInvoke. On the UI
    ''' thread, TopMost is switched on and off again around SetForegroundWindow and SetFocusApi, so
    ''' the form comes above other windows without staying topmost.
    ''' </summary>
    Private Sub BringWindowToFront()
        If Me.InvokeRequired Then
            Dim d As New delegateBringWindowToFront(AddressOf BringWindowToFront)
            Me.BeginInvoke(d)
        Else
            Me.TopMost = True
            Dim ra As Long
            ra = Me.Handle
            SetForegroundWindow(ra)
            SetFocusApi(ra)
            Me.TopMost = False
        End If
    End Sub
#Disable Warning BC40018 ' Handlernamen sind die gleichen
    Private Sub RibbonButtonBeenden_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonBeenden.Click
        Me.Close()
    End Sub
#Enable Warning BC40018 ' Handlernamen sind die gleichen


    ''' <summary>
    ''' Reads the "FRMMain" entry of section "NetELEKat", with "" as the default, and applies it to
    ''' the form. SaveSetting_FRMStartElemente writes the same entry.
    ''' </summary>
    Private Sub LoadSetting_FRMStartLocationSize()
        Dim std As String
        std = Bechwin_Eintrag("NetELEKat", "FRMMain", "")
        LoadSettingStringToForm(Me, std)
    End Sub

    ''' <summary>
    ''' Restores the window from the ini and makes the post on which the catalogue receives its
    ''' commands and getelements requests (clsPost_PostReceive).
    ''' </summary>
    Private Sub FormElementKatalog_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' The window geometry is restored first, and the post object is created only once, when it
        ' is still Nothing. ReturnElementsFromGUIDs sends its answers through this same object.
        LoadSetting_FRMStartLocationSize()
        If bppost Is Nothing Then bppost = New bp_Runtime.bp_Post
    End Sub

    ''' <summary>
    ''' Keeps the window position and the options for the next start, writes the binary cache of
    ''' the catalogue that LoadElemente reads, and closes the copy window with its position kept.
    ''' </summary>
    Private Sub FormElementKatalog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting_FRMStartElemente()
        _Settings.Speichern()
        If EleKat IsNot Nothing Then ClassElementeDBAccess.SaveElementeCache(EleKat)
        ' The copy window's geometry is written under "CopyWindow", and its ParentWindow is
        ' cleared before it is closed.
        If _CopyWindow IsNot Nothing AndAlso Not _CopyWindow.IsDisposed Then
            Bechwin_Schreiben("NetELEKat", "CopyWindow", BuildSettingsStringOfForm(_CopyWindow))
            _CopyWindow.ParentWindow = Nothing
            _CopyWindow.Close()
        End If
    End Sub

    ''' <summary>
    ''' Opens the master-text browser for taking positions; what the user takes there arrives
    ''' through its TakeData event (clsStamm_Takedata).
    ''' </summary>
    Private Sub GetStamm()
        ' The master-text object is created once and reused. Take-over mode is set again on every
        ' call, before the list is shown.
        If bpstamm Is Nothing Then bpstamm = New bpClsStammtext.clsBpStamm32
        bpstamm.bMitUebernahme = True
        bpstamm.bShowLb()
    End Sub

    ''' <summary>
    ''' A minimized window writes nothing, so the previously stored geometry stays for the next
    ''' start.
    ''' </summary>
    Private Sub SaveSetting_FRMStartElemente()
        Dim std As String
        If Me.WindowState <> FormWindowState.Minimized Then
            std = BuildSettingsStringOfForm(Me)
            Bechwin_Schreiben("NetELEKat", "FRMMain", std)
        End If
    End Sub

    ''' <summary>
    ''' A left double-click starts editing only in the "Nummer" or "Kurztext" column. Failures from
    ''' StartEditing, for example on a row that cannot be edited, are swallowed.
    ''' </summary>
    Private Sub BechFlexTree_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles BechFlexTree.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim hit As C1.Win.C1FlexGrid.HitTestInfo
            hit = BechFlexTree.HitTest(e.Location.X, e.Location.Y)

            If hit.Column = BechFlexTree.Cols("Nummer").Index Or hit.Column = (BechFlexTree.Cols("Kurztext").Index) Then
                Try
                    BechFlexTree.StartEditing(hit.Row, hit.Column)
                Catch
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' The detail grid's current element comes first, and the tree is asked only when the detail
    ''' grid has none. A detail element with an empty Datei1 shows nothing, and the tree is not
    ''' consulted. The comparison &gt; "" holds for any non-empty file name.
    ''' </summary>
    Private Sub RibbonButtonSkizze_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonSkizze.Click

        If GetCurrentElement(BechFlexDetail) IsNot Nothing Then
            If GetCurrentElement(BechFlexDetail).Datei1 > "" Then
                Dim aSkizze As New FormSkizze
                aSkizze.LoadSkizze(GetCurrentElement(BechFlexDetail).Datei1)
                aSkizze.ShowDialog()
                aSkizze.Dispose()
            End If
        ElseIf GetCurrentElement(BechFlexTree) IsNot Nothing Then
            If GetCurrentElement(BechFlexTree).Datei1 > "" Then
                Dim aSkizze As New FormSkizze
                aSkizze.LoadSkizze(GetCurrentElement(BechFlexTree).Datei1)
                aSkizze.ShowDialog()
                aSkizze.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same order as the sketch button, but it tests StammTextquelle and passes the whole container
    ''' to FormLangtext.
    ''' </summary>
    Private Sub RibbonButtonLangtext_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonLangtext.Click

        If GetCurrentElement(BechFlexDetail) IsNot Nothing Then
            If GetCurrentElement(BechFlexDetail).StammTextquelle > "" Then
                Dim aLangtext As New FormLangtext
                aLangtext.LoadLangtext(GetCurrentElement(BechFlexDetail))
                aLangtext.ShowDialog()
                aLangtext.Dispose()
            End If
        ElseIf GetCurrentElement(BechFlexTree) IsNot Nothing Then
            If GetCurrentElement(BechFlexTree).StammTextquelle > "" Then
                Dim aLangtext As New FormLangtext
                aLangtext.LoadLangtext(GetCurrentElement(BechFlexTree))
                aLangtext.ShowDialog()
                aLangtext.Dispose()
            End If

        End If
    End Sub


    ''' <summary>
    ''' A new position comes from the master-text browser, and GetStamm opens it.
    ''' </summary>
    Private Sub RibbonButtonNeuePosition_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonNeuePosition.Click
        GetStamm()
    End Sub

    ''' <summary>
    ''' Records whether the tab at index 1 is shown and then refreshes with fillHE. A tab switch
    ''' made by BechFlexDetail_BeforeRowColChange also comes through here.
    ''' </summary>
    Private Sub TabControlDetail_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TabControlDetail.SelectedIndexChanged
        If TabControlDetail.SelectedIndex = 1 Then
            _DetailsLangtextShown = True
        Else
            _DetailsLangtextShown = False
        End If
        fillHE()
    End Sub



    Private Sub RibbonButtonNeueUeberschrift_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonNeueUeberschrift.Click
        AddUeberschriftDetail()
    End Sub

    ''' <summary>
    ''' With view tab index 2 selected, the new element goes into the detail grid. Otherwise it goes
    ''' into the tree through AddElement with bSameLevel False.
    ''' </summary>
    Private Sub RibbonButtonNeuesElement_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonNeuesElement.Click
        If TabControlAnsicht.SelectedIndex = 2 Then
            Call AddElementDetail()
        Else
            Call AddElement(False)
        End If
    End Sub

    Private Sub PositionEinfügenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PositionEinfügenToolStripMenuItem.Click
        Call GetStamm()
    End Sub

    ''' <summary>
    ''' Opens the copy window. SetupContextMenuStripDetail enables this item only when the tree has
    ''' a selected element whose Typ is not FeinElement.
    ''' </summary>
    Private Sub ElementEinfügenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ElementEinfügenToolStripMenuItem.Click
        OpenCopyWindow()

    End Sub


End Class
