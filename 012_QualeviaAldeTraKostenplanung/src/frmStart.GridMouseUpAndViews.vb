' Handles mouse clicks on the detail grid's header icons, keeps the five view menu items and their
' ribbon twins in step with the stored views, applies a chosen view, and routes ribbon navigation
' clicks to the toolbar handlers. Two pieces of state are shared across calls: the flag
' bShowPRZVONGPSCHAETZByRoot, and the settings written through Bechwin_Schreiben. The view index
' written in TSMIAnsichtX_Click is the one init_TSDDBAnsicht_TSMI reads back to decide which item
' is checked. The Tag values that init_TSDDBAnsicht_TSMI sets are the setting strings a later
' click loads into the grid.
Imports Qualevia.AldeTra.BPStrukturIdReturn
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Partial Public Class frmStart

    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Ribbon twins of TSMIAnsicht1 to TSMIAnsicht5; init_TSDDBAnsicht_TSMI copies each menu item's
    ''' Enabled, Checked and Tag onto them.
    ''' </summary>
    Private WithEvents RibbonToggleButtonAnsicht1AnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents RibbonToggleButtonAnsicht2AnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents RibbonToggleButtonAnsicht3AnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents RibbonToggleButtonAnsicht4AnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents RibbonToggleButtonAnsicht5AnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonToggleButton

    ''' <summary>
    ''' Ribbon navigation buttons; the shared click handler tells them apart by their Name.
    ''' </summary>
    Private WithEvents RibbonButtonMoveFirstSchaetzungNavigation As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonMovePrevSchaetzungNavigation As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonMoveNextSchaetzungNavigation As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonMoveLastSchaetzungNavigation As C1.Win.C1Ribbon.RibbonButton

    ''' <summary>
    ''' The switch icon is tested only when the close-icon test fails, so one click triggers at most
    ''' one action.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_MouseUp(sender As Object, e As MouseEventArgs) Handles C1FlexGridClassicDetail.MouseUp
        ' Stays empty unless the close-icon test yields a column name; an empty name means nothing
        ' is closed.
        Dim aColName As String = ""
        'Closebutton
        If closeColIconClicked(e.X, e.Y, aColName) Then
            'User click on CloseColIcon
            If aColName <> "" Then
                'User want to close a Column
                vergleichsProjekteAusblenden(aColName)

                'The following Setting is done, so that the next FormLoad Event (when project change) will not call vergleichsprojekteAusblenden
                If Not KoProjektAktuell Is Nothing Then
                    ' Both checks are needed because the persisted column list lives on the nested
                    ' object, which may not exist yet.
                    If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                        With KoProjektAktuell.KoBKBNetAktuell
                            Dim vglSchaetzSpalten As String = .VGLSchaetzSpalten
                            Try
                                ' The column name is dropped as a whole entry from the semicolon
                                ' list, and the following steps tidy the separators. For example,
                                ' removing "B" from "A;B;C" gives "A;C". Removing "A" gives "B;C".
                                vglSchaetzSpalten = String.Join(";", Array.FindAll(vglSchaetzSpalten.Split(";"c), Function(s) s <> aColName))
                                ' Entries that were already empty stay in the list after the
                                ' filter, so doubled separators are collapsed, e.g. "A;;B" becomes
                                ' "A;B".
                                vglSchaetzSpalten = Replace(vglSchaetzSpalten, ";;", ";")
                                ' Separators left at either end are stripped, e.g. ";A;C;" becomes
                                ' "A;C".
                                If vglSchaetzSpalten.StartsWith(";") Then vglSchaetzSpalten = vglSchaetzSpalten.Substring(1)
                                If vglSchaetzSpalten.EndsWith(";") Then vglSchaetzSpalten = vglSchaetzSpalten.Substring(0, vglSchaetzSpalten.Length - 1)
                            Catch
                                ' If VGLSchaetzSpalten is Nothing, Split throws, and the list is
                                ' reset to empty.
                                vglSchaetzSpalten = ""
                            End Try
                            ' The reduced list is written back and saved so the closed column
                            ' stays hidden for this project.
                            .VGLSchaetzSpalten = vglSchaetzSpalten
                            .Speichern()
                        End With
                    End If
                End If
            End If
        ElseIf switchColPRZVONGPSCHAETZIconClicked(e.X, e.Y, aColName) Then
            'User click on Button to switch ColPRZVONGPSCHAETZ
            bShowPRZVONGPSCHAETZByRoot = Not bShowPRZVONGPSCHAETZByRoot
            With C1FlexGridClassicDetail
                ' Index of the percentage column; its icon sits in the last fixed (header) row.
                Dim f As Integer = .ColIndex("PRZVONGPSCHAETZ")

                If bShowPRZVONGPSCHAETZByRoot Then
                    ' The header icon shows which mode is now active.
                    .Cell(CellPropertySettings.flexcpPicture, .FixedRows - 1, f, .FixedRows - 1, f) = My.Resources.flex_przroot
                Else
                    .Cell(CellPropertySettings.flexcpPicture, .FixedRows - 1, f, .FixedRows - 1, f) = My.Resources.flex_przparent
                End If
                ' The mode is stored as -1 for on and 0 for off, in the VB convention for True.
                Bechwin_Schreiben(GlobalAppName, "ShowPrzVonGPSchaetzByRoot", CInt(IIf(bShowPRZVONGPSCHAETZByRoot, -1, 0)))

                'Spalteninhalte haben sich geändert
                If bShowPRZVONGPSCHAETZByRoot Then
                    ' Every data row, from the first non-fixed row to the last, is recomputed with
                    ' the method for the new mode.
                    For iRow As Integer = .FixedRows To .Rows - 1
                        richtePRZVONGPSCHAETZByRoot(iRow)
                    Next
                Else
                    For iRow As Integer = .FixedRows To .Rows - 1
                        richtePRZVONGPSCHAETZ(iRow)
                    Next
                End If
            End With
        End If

    End Sub

    Private Sub popmnuVergleichsprojekteHinzufuegen_Click(sender As Object, e As System.EventArgs) Handles popmnuVergleichsprojekteHinzufuegen.Click
        ' Delegates to the main menu handler with both arguments Nothing, so that handler must not
        ' depend on sender or e.
        mnuVergleichsprojekteHinzufuegen_Click(Nothing, Nothing)
    End Sub

    Private Sub TSDDBAnsicht_DropDownOpening(sender As Object, e As System.EventArgs) Handles TSDDBAnsicht.DropDownOpening
        ' The items are rebuilt each time the dropdown opens, so they reflect the views stored at
        ' that moment.
        init_TSDDBAnsicht_TSMI()
    End Sub

    Private Sub init_TSDDBAnsicht_TSMI()
        ' Five slots are read (indexes 0 to 4), so the returned array must have at least five
        ' entries.
        Dim aNamen() As String = GetAnsichtenC1FlexGridClassicDetail()

        ' The stored index is 1-based: slot i is checked when it equals i + 1, e.g. "3" checks
        ' TSMIAnsicht3. An unparsable value becomes 0, which checks no item.
        Dim aEintrag As String = Bechwin_Eintrag(GlobalAppName, "AktuelleAnsicht", "").ToString
        Dim aIdx As Integer = 0
        If Not Integer.TryParse(aEintrag, aIdx) Then
            aIdx = 0
        End If

        ' A slot with a name is enabled and carries that name in its Tag as the setting to load;
        ' an empty slot is disabled, unchecked and has its Tag cleared.
        For i As Integer = 0 To 4
            If aNamen(i) <> "" Then
                Select Case i
                    Case 0
                        TSMIAnsicht1.Enabled = True
                        TSMIAnsicht1.Checked = (aIdx = (i + 1))
                        TSMIAnsicht1.Tag = aNamen(i)
                    Case 1
                        TSMIAnsicht2.Enabled = True
                        TSMIAnsicht2.Checked = (aIdx = (i + 1))
                        TSMIAnsicht2.Tag = aNamen(i)
                    Case 2
                        TSMIAnsicht3.Enabled = True
                        TSMIAnsicht3.Checked = (aIdx = (i + 1))
                        TSMIAnsicht3.Tag = aNamen(i)
                    Case 3
                        TSMIAnsicht4.Enabled = True
                        TSMIAnsicht4.Checked = (aIdx = (i + 1))
                        TSMIAnsicht4.Tag = aNamen(i)
                    Case 4
                        TSMIAnsicht5.Enabled = True
                        TSMIAnsicht5.Checked = (aIdx = (i + 1))
                        TSMIAnsicht5.Tag = aNamen(i)
                End Select
            Else
                Select Case i
                    Case 0
                        TSMIAnsicht1.Enabled = False
                        TSMIAnsicht1.Checked = False
                        TSMIAnsicht1.Tag = ""
                    Case 1
                        TSMIAnsicht2.Enabled = False
                        TSMIAnsicht2.Checked = False
                        TSMIAnsicht2.Tag = ""
                    Case 2
                        TSMIAnsicht3.Enabled = False
                        TSMIAnsicht3.Checked = False
                        TSMIAnsicht3.Tag = ""
                    Case 3
                        TSMIAnsicht4.Enabled = False
                        TSMIAnsicht4.Checked = False
                        TSMIAnsicht4.Tag = ""
                    Case 4
                        TSMIAnsicht5.Enabled = False
                        TSMIAnsicht5.Checked = False
                        TSMIAnsicht5.Tag = ""
                End Select
            End If
        Next

        ' The ribbon toggle buttons copy the menu state only after all five items are set.
        RibbonToggleButtonAnsicht1AnsichtSchaetzungstab.Enabled = TSMIAnsicht1.Enabled
        RibbonToggleButtonAnsicht1AnsichtSchaetzungstab.Pressed = TSMIAnsicht1.Checked
        RibbonToggleButtonAnsicht1AnsichtSchaetzungstab.Tag = TSMIAnsicht1.Tag

        RibbonToggleButtonAnsicht2AnsichtSchaetzungstab.Enabled = TSMIAnsicht2.Enabled
        RibbonToggleButtonAnsicht2AnsichtSchaetzungstab.Pressed = TSMIAnsicht2.Checked
        RibbonToggleButtonAnsicht2AnsichtSchaetzungstab.Tag = TSMIAnsicht2.Tag

        RibbonToggleButtonAnsicht3AnsichtSchaetzungstab.Enabled = TSMIAnsicht3.Enabled
        RibbonToggleButtonAnsicht3AnsichtSchaetzungstab.Pressed = TSMIAnsicht3.Checked
        RibbonToggleButtonAnsicht3AnsichtSchaetzungstab.Tag = TSMIAnsicht3.Tag

        RibbonToggleButtonAnsicht4AnsichtSchaetzungstab.Enabled = TSMIAnsicht4.Enabled
        RibbonToggleButtonAnsicht4AnsichtSchaetzungstab.Pressed = TSMIAnsicht4.Checked
        RibbonToggleButtonAnsicht4AnsichtSchaetzungstab.Tag = TSMIAnsicht4.Tag

        RibbonToggleButtonAnsicht5AnsichtSchaetzungstab.Enabled = TSMIAnsicht5.Enabled
        RibbonToggleButtonAnsicht5AnsichtSchaetzungstab.Pressed = TSMIAnsicht5.Checked
        RibbonToggleButtonAnsicht5AnsichtSchaetzungstab.Tag = TSMIAnsicht5.Tag

    End Sub

    Private Sub TSMIAnsichtX_Click(sender As Object, e As EventArgs) Handles TSMIAnsicht1.Click, TSMIAnsicht2.Click, TSMIAnsicht3.Click, TSMIAnsicht4.Click, TSMIAnsicht5.Click
        ' Outside the estimate view a click does nothing: no view is loaded and no index is
        ' stored.
        If bIsKostenschaetzungView Then
            Dim aTag As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            ' The Tag holds the setting string that init_TSDDBAnsicht_TSMI assigned; disabled
            ' items cannot be clicked, so an empty Tag is not loaded this way.
            Dim aSetting As String = aTag.Tag.ToString
            LoadSettingStringToFlex(C1FlexGridClassicDetail, aSetting)

            ' The last character of the item name is the 1-based view index, e.g. TSMIAnsicht4
            ' gives "4", which init_TSDDBAnsicht_TSMI reads back.
            Dim aIdx As String = aTag.Name.Substring(aTag.Name.Length - 1)
            Bechwin_Schreiben(GlobalAppName, "AktuelleAnsicht", aIdx)
        End If
    End Sub

    Private Sub RibbonButtonMoveXXXXSchaetzungNavigation_Click(sender As Object, e As EventArgs) Handles RibbonButtonMoveFirstSchaetzungNavigation.Click,
                                                                                                RibbonButtonMovePrevSchaetzungNavigation.Click,
                                                                                                RibbonButtonMoveNextSchaetzungNavigation.Click,
                                                                                                RibbonButtonMoveLastSchaetzungNavigation.Click
        ' Both sides are upper-cased, so the comparison ignores case; a name matching no branch
        ' does nothing.
        Dim aName As String = CType(sender, C1.Win.C1Ribbon.RibbonButton).Name.ToUpper

        If aName = "RibbonButtonMoveFirstSchaetzungNavigation".ToUpper Then
            ' The matching toolbar button is passed as sender and e as Nothing, so the ribbon
            ' reuses the toolbar navigation logic.
            TSBMoveXXXX_Click(TSBMoveFirst, Nothing)

        ElseIf aName = "RibbonButtonMovePrevSchaetzungNavigation".ToUpper Then
            TSBMoveXXXX_Click(TSBMovePrev, Nothing)

        ElseIf aName = "RibbonButtonMoveNextSchaetzungNavigation".ToUpper Then
            TSBMoveXXXX_Click(TSBMoveNext, Nothing)

        ElseIf aName = "RibbonButtonMoveLastSchaetzungNavigation".ToUpper Then
            TSBMoveXXXX_Click(TSBMoveLast, Nothing)
        End If

    End Sub

End Class
