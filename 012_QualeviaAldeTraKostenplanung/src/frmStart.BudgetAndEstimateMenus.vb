' Handles the main form's menu and context-menu commands for the current project's cost estimates.
' These commands toggle which estimate is active within its group, copy values between the budget
' and estimate total columns of the detail grid, choose which estimates appear in the comparison
' view, renumber positions and show version information. Commands that change data either go
' through the current project's estimate objects or run a direct UPDATE. They then reload those
' objects and write the recalculated values back into the detail grid. Several handlers only
' forward to other handlers of the form, passing Nothing for sender and event arguments. COM
' helper objects created here are released explicitly after use.
Imports System.Diagnostics.CodeAnalysis
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports Qualevia.Allgemein.DB
Imports Qualevia.AldeTra.Ekl
Imports Qualevia.AldeTra.Tagessystem
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1Themes
Imports GaebToolBoxV330Net
Imports Kostenplanung.Hilfsfunktionen

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Flips the active flag of the current estimate and sets it to False on every other estimate
    ''' with the same NachLBoderDIN value, so at most one estimate in that group stays active.
    ''' Choosing the command again on an active estimate turns it off. Every estimate in the group
    ''' is saved, and then the sibling tree icons and the status bar are redrawn.
    ''' </summary>
    Private Sub popmnuSchaetzungAKTIVSetzen_Click(sender As Object, e As EventArgs) Handles popmnuSchaetzungAKTIVSetzen.Click
        If Not KoProjektAktuell Is Nothing Then
            Dim aktBKBNet = KoProjektAktuell.KoBKBNetAktuell
            If Not aktBKBNet Is Nothing Then
                For Each KoBkB As cKoBKBNet In KoProjektAktuell.KoBKBNetCol
                    If KoBkB.NachLBoderDIN = aktBKBNet.NachLBoderDIN Then
                        If KoBkB.ID = aktBKBNet.ID Then
                            KoBkB.AktiveSchaetzung = Not KoBkB.AktiveSchaetzung
                        Else
                            KoBkB.AktiveSchaetzung = False
                        End If
                        ' If saving through the object throws, only the flag is written with a
                        ' direct UPDATE on BKBNet, so the toggle still reaches the database. The
                        ' exception itself is discarded.
                        Try
                            KoBkB.Speichern()
                        Catch
                            Dim SQL As String = "UPDATE [BKBNet] SET [AktiveSchaetzung] = " & KoBkB.AktiveSchaetzung
                            SQL &= " WHERE [ID] = " & KoBkB.ID.ToString
                            BPDBEngine.SetUpNonSELECT(KoBkB.FullDatabaseName, SQL)
                        End Try
                    End If
                Next
                'alle Kostenschätzungen in der aktuellen Sparte nach der AKTIV-Schätzung einfärben und ein a anhängen
                Dim parentNode As TreeNode = tvProjekte.SelectedNode.Parent
                ' Recomputes the icon key of every sibling node under the selected node's parent,
                ' using each node's Name as the key into KoBKBNetCol.
                For Each node As TreeNode In parentNode.Nodes
                    Dim cBkb As cKoBKBNet = KoProjektAktuell.KoBKBNetCol(node.Name)
                    Dim strTemp As String = ""
                    If cBkb.AktiveSchaetzung Then strTemp = "a"
                    Dim key As String
                    ' Later checks override earlier ones. LfdNr 1 to 9 gives "treeko" plus that
                    ' number, and any other LfdNr gives "treekox". bVergl = -1 replaces this with
                    ' "treekov", without the "a" suffix. Phase 1 to 3 replaces both with
                    ' "treekoph" plus the phase. Example: LfdNr 3, active, Phase 0 gives
                    ' "treeko3a", and the same estimate with Phase 2 gives "treekoph2a".
                    If cBkb.LfdNr > 0 And cBkb.LfdNr < 10 Then
                        key = "treeko" & CStr(cBkb.LfdNr) & strTemp
                    Else
                        key = "treekox" & strTemp
                    End If
                    If cBkb.bVergl = -1 Then
                        key = "treekov"
                    End If
                    If cBkb.Phase > 0 And cBkb.Phase <= 3 Then
                        key = "treekoph" & CStr(cBkb.Phase) & strTemp
                    End If
                    node.ImageKey = key
                    node.SelectedImageKey = key
                Next
                'refresh StatusBanner
                Dim LBDetailText As String = LBAktDetailAnzeige.Text
                Dim LBBNText As String = LBBruttoNetto.Text
                Dim LBAktSchaetzung As String = ""
                If Not KoProjektAktuell Is Nothing Then
                    If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                        ' Stays empty unless the current estimate is now active.
                        LBAktSchaetzung = IIf(KoProjektAktuell.KoBKBNetAktuell.AktiveSchaetzung, "*** " & Trt("AKTIVE SCHÄTZUNG") & " ***", "")
                    End If
                End If
                Dim LBPhaseSchaetzungText As String = LBPhaseSchaetzung.Text
                Dim SBLesestatus As String = LBLesestatus.Text
                Dim LBPositionText As String = LBPosition.Text
                SetStatusBarLabels(LBDetailText, LBBNText, LBAktSchaetzung, LBPhaseSchaetzungText, SBLesestatus, LBPositionText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes every estimate of the selected project, but only after a Yes answer. No and Cancel
    ''' both leave everything unchanged, and outside project view only a hint is shown.
    ''' </summary>
    Private Sub mnuProjektLoeschenKostenplanung_Click(sender As Object, e As EventArgs) Handles mnuProjektLoeschenKostenplanung.Click
        If Not bIsProjektView Then
            MsgBox(Trt("Positionieren sie sich erst auf ein Projekt."), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Kostenschätzungen löschen"))
            Exit Sub
        End If
        Dim ret = MsgBox(Trt("Sollen ALLE Kostenschätzungen zu Projekt") & ": '" & tvProjekte.SelectedNode.Text & Trt("' GELÖSCHT werden ?"), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.SystemModal)
        If ret = MsgBoxResult.Yes Then
            delKostenschaetzungenZuProjekt()
        End If
    End Sub

    Private Sub popmnuBudgetAlsSchaetzwertUebernehmen_Click(sender As Object, e As EventArgs) Handles popmnuBudgetAlsSchaetzwertUebernehmen.Click
        Dim msg = New bp_Runtime.bp_Misc
        Dim ret As Short
        ' The "#"-joined texts feed the COM message dialog. A result of 1 copies only into
        ' estimate cells that are zero, 2 overwrites all of them, and any other result does
        ' nothing.
        ret = msg.Message(Trt("Welche Schätzwerte sollen mit dem Budgetwert überschrieben werden?") & "#" & Trt("Nur Nullwerte") & "#" & Trt("Alle") & "#" & Trt("Abbrechen"), Trt("Budgetwert als Schätzwert übernehmen"), VBA.VbMsgBoxStyle.vbQuestion, "", False)
        Select Case ret
            Case 1
                copyGPBudgetToGPSchaetz(True)
            Case 2
                copyGPBudgetToGPSchaetz(False)
            Case Else
        End Select
        ' The COM dialog object is released explicitly rather than left to garbage collection.
        If Not msg Is Nothing AndAlso Marshal.IsComObject(msg) Then Marshal.ReleaseComObject(msg)
        msg = Nothing
    End Sub

    ''' <summary>
    ''' A locked budget column needs an extra confirmation to override the lock, followed by the
    ''' general overwrite warning. Declining either one stops without changes.
    ''' </summary>
    Private Sub popmnuSchaetzwertAlsBudgetUebernehmen_Click(sender As Object, e As EventArgs) Handles popmnuSchaetzwertAlsBudgetUebernehmen.Click
        If Not KoProjektAktuell Is Nothing Then
            If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                Dim ret As Boolean = True
                If KoProjektAktuell.KoBKBNetAktuell.GPBudgetGesperrt Then
                    ret = MsgBox(Trt("Budgetspalte ist gesperrt. Trotzdem überschreiben?"), MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, Trt("Schätzwert -> Budget")) = MsgBoxResult.Yes
                End If
                If ret = True Then
                    ret = MsgBox(Trt("Budgetwerte werden überschrieben!") & vbNewLine & Trt("Fortfahren?"), MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, Trt("Schätzwert -> Budget")) = MsgBoxResult.Yes
                    If ret = True Then copyGPSchaetzToGPBudget()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies each row's budget into its estimate cell, working upward from the last row to row 1.
    ''' Rows with a zero budget are skipped, as are rows whose estimate cell has the back color
    ''' sperrFarbeFlex. With parDontOverwrite set, non-zero estimates are kept. Example: budget 500
    ''' and estimate 200 stays 200 with True and becomes 500 with False. Each copied value is then
    ''' passed through flexDetailAfterEdit, so the grid's normal edit processing runs for that cell.
    ''' </summary>
    Private Sub copyGPBudgetToGPSchaetz(parDontOverwrite As Boolean)
        With C1FlexGridClassicDetail
            Dim colIndexGPBudget As Integer = .ColIndex("GPBUDGET")
            Dim colIndexGPSchaetz As Integer = .ColIndex("GPSCHAETZ")

            StartCursorAnimation(False)

            'Angenommen, es gibt Werte in der Budgetspalte, die größer null sind!!!!
            For rowIx As Integer = .Rows - 1 To 1 Step -1
                Dim valueBudget As Decimal = (.ValueMatrix(rowIx, colIndexGPBudget))
                Dim valueSchaetz As Decimal = (.ValueMatrix(rowIx, colIndexGPSchaetz))
                If valueBudget <> 0 Then
                    'dann hineinkopieren, falls nicht EP-Zelleneditierung manuell gesperrt!
                    If .Cell(CellPropertySettings.flexcpBackColor, rowIx, colIndexGPSchaetz).Equals(ModC1FlexNetC.sperrFarbeFlex) = False Then
                        Dim bDoCopy = True
                        If parDontOverwrite Then
                            'wenn Schätzwerte schon Werte enthalten, nicht überschreiben:
                            If valueSchaetz <> 0 Then bDoCopy = False
                        End If
                        If bDoCopy Then
                            .TextMatrix(rowIx, colIndexGPSchaetz) = valueBudget.ToString
                            flexDetailAfterEdit(rowIx, colIndexGPSchaetz, False, False)
                        End If
                    End If
                End If
            Next
            EndCursorAnimation()
        End With
    End Sub

    ''' <summary>
    ''' Sets the budget equal to the estimate for all details of the current estimate with a single
    ''' UPDATE keyed by KoID, instead of going row by row. It then reloads, recalculates the
    ''' GPBUDGET column and writes the budget, percentage and difference columns back into the grid.
    ''' It refuses to run if any row's DIMENSION is "%".
    ''' </summary>
    Private Sub copyGPSchaetzToGPBudget()
        'kopiere den GPSchaetz in den GPBudget:
        With C1FlexGridClassicDetail
            Dim colIndexGPBudget As Integer = .ColIndex("GPBUDGET")
            Dim colIndexGPSchaetz As Integer = .ColIndex("GPSCHAETZ")
            Dim dimensionCol As Integer = .ColIndex("DIMENSION")
            Dim DiffBudgetSchaetzCol As Integer = .ColIndex("DIFFBUDGETSCHAETZ")
            Dim PrzVonGPCol As Integer = .ColIndex("PRZVONGP")

            StartCursorAnimation(False)
            'Anfang der Bearbeitung: Hour Glas einschalten!
            'checken, ob %-Angaben in den Spalten vorkommen. Falls ja, Meldung machen und aussteigen.
            Dim hasPercent As Boolean = False
            ' Stops at the first "%" row. The cursor animation started above is ended before the
            ' message box, because the method exits right after it.
            For rowIx As Integer = 1 To (.Rows - 1)
                If .TextMatrix(rowIx, dimensionCol).Trim() = "%" Then
                    hasPercent = True
                    Exit For
                End If
            Next
            If hasPercent Then
                EndCursorAnimation()
                MsgBox(Trt("Prozentuale Budgetbezüge vorhanden.") & vbNewLine & Trt("Schätzwertübernahme als Budgetwert nicht möglich!"), MsgBoxStyle.SystemModal, Trt("Schätzwert -> Budget"))
                Exit Sub
            End If

            ' The first data row's RowData key is used only to reach a detail object whose
            ' FullDatabaseName tells the UPDATE which database to use. This needs at least one
            ' non-fixed row.
            Dim key = CStr(.RowData(.FixedRows))
            Dim kobknet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
            Dim kobkbDetail = CType(kobknet.KoBKBNetDetailCol(key), cKoBKBNetDetail)

            Dim SQLcommand As String = "UPDATE [BKBNetDetail] SET [GPBudget] = [GPSchaetz] "
            SQLcommand &= "WHERE [KoID] = " & kobknet.ID.ToString
            BPDBEngine.SetUpNonSELECT(kobkbDetail.FullDatabaseName, SQLcommand)
            ' Laden reloads the objects after the direct UPDATE so that NewCalcAll works on the
            ' new budget values rather than the old in-memory ones.
            kobknet.Laden()
            kobknet.NewCalcAll("GPBUDGET", False)

            'DB ist korrigiert -> im FlexGrid nachziehen:
            For rowIx As Integer = (.Rows - 1) To 1 Step -1
                Dim iKey = CStr(.RowData(rowIx))
                Dim kobkbDetailX = CType(kobknet.KoBKBNetDetailCol(iKey), cKoBKBNetDetail)
                Dim valueBudget As Decimal = kobkbDetailX.GPBudget
                Dim prozbezug As Double = kobkbDetailX.PrzVonGP
                Dim diffbudgSchaetz As Decimal = kobkbDetailX.DiffBudgetSchaetz
                .TextMatrix(rowIx, colIndexGPBudget) = valueBudget.ToString
                .TextMatrix(rowIx, PrzVonGPCol) = prozbezug.ToString
                .TextMatrix(rowIx, DiffBudgetSchaetzCol) = diffbudgSchaetz.ToString
            Next
            RefreshFlex(False)
            EndCursorAnimation()
        End With
    End Sub

    ''' <summary>
    ''' Follows the same steps as copyGPSchaetzToGPBudget, including the "%" check, reload,
    ''' recalculation and grid write-back, but sets every budget to 0.
    ''' </summary>
    Private Sub setzeGPBudgetNull()
        With C1FlexGridClassicDetail
            Dim colIndexGPBudget As Integer = .ColIndex("GPBUDGET")
            Dim colIndexGPSchaetz As Integer = .ColIndex("GPSCHAETZ")
            Dim dimensionCol As Integer = .ColIndex("DIMENSION")
            Dim DiffBudgetSchaetzCol As Integer = .ColIndex("DIFFBUDGETSCHAETZ")
            Dim PrzVonGPCol As Integer = .ColIndex("PRZVONGP")

            StartCursorAnimation(False)
            'Anfang der Bearbeitung: Hour Glas einschalten!
            'checken, ob %-Angaben in den Spalten vorkommen. Falls ja, Meldung machen und aussteigen.
            Dim hasPercent As Boolean = False
            For rowIx As Integer = 1 To (.Rows - 1)
                If .TextMatrix(rowIx, dimensionCol).Trim() = "%" Then
                    hasPercent = True
                    Exit For
                End If
            Next
            If hasPercent Then
                EndCursorAnimation()
                MsgBox(Trt("Prozentuale Budgetbezüge vorhanden.") & vbNewLine & Trt("Budgetwert = 0 setzen nicht möglich!"), MsgBoxStyle.SystemModal, Trt("Budget = 0 setzen"))
                Exit Sub
            End If

            Dim key = CStr(.RowData(.FixedRows))
            Dim kobknet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
            Dim kobkbDetail = CType(kobknet.KoBKBNetDetailCol(key), cKoBKBNetDetail)

            Dim SQLcommand As String = "UPDATE [BKBNetDetail] SET [GPBudget] = 0 "
            SQLcommand &= "WHERE [KoID] = " & kobknet.ID.ToString
            BPDBEngine.SetUpNonSELECT(kobkbDetail.FullDatabaseName, SQLcommand)
            kobknet.Laden()
            kobknet.NewCalcAll("GPBUDGET", False)

            'DB ist korrigiert -> im FlexGrid nachziehen:
            For rowIx As Integer = (.Rows - 1) To 1 Step -1
                Dim iKey = CStr(.RowData(rowIx))
                Dim kobkbDetailX = CType(kobknet.KoBKBNetDetailCol(iKey), cKoBKBNetDetail)
                Dim valueBudget As Decimal = kobkbDetailX.GPBudget
                Dim prozbezug As Double = kobkbDetailX.PrzVonGP
                Dim diffbudgSchaetz As Decimal = kobkbDetailX.DiffBudgetSchaetz
                .TextMatrix(rowIx, colIndexGPBudget) = valueBudget.ToString
                .TextMatrix(rowIx, PrzVonGPCol) = prozbezug.ToString
                .TextMatrix(rowIx, DiffBudgetSchaetzCol) = diffbudgSchaetz.ToString
            Next
            RefreshFlex(False)
            EndCursorAnimation()
        End With
    End Sub

    ''' <summary>
    ''' Collapses the whole grid, then expands only the rows whose detail has GPSchaetzErrechnet
    ''' set. AfterCollapse is detached while rows are expanded so its handler does not run for each
    ''' row, then reattached before the visible region is reformatted.
    ''' </summary>
    Private Sub TSMIAllesMitSchaetzwerten_Click(sender As Object, e As EventArgs) Handles TSMIAllesMitSchaetzwerten.Click
        If Not bIsKostenschaetzungView Then
            Exit Sub
        End If
        With C1FlexGridClassicDetail
            collapseAll()
            RemoveHandler .AfterCollapse, AddressOf Me.C1FlexGridClassicDetail_AfterCollapse
            For index As Integer = .FixedRows To .Rows - 1
                Dim key As String = .RowData(index).ToString
                Dim cKoBkbDetailX = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(key), cKoBKBNetDetail)
                If cKoBkbDetailX.GPSchaetzErrechnet Then
                    .IsCollapsed(index) = False
                End If
            Next
            AddHandler .AfterCollapse, AddressOf Me.C1FlexGridClassicDetail_AfterCollapse
            formatVisibleGridRegionFlexDetail()
        End With
    End Sub


    ''' <summary>
    ''' Collects the file version of the executable in the application directory, the four-part
    ''' assembly version and the "Programm Version" entry read through ModBpIniNET. It also lists
    ''' every loaded assembly with its file version and a GAC marker, and shows all of this in one
    ''' message box.
    ''' </summary>
    Private Sub mnuInfoZuKostenplanung_Click(sender As Object, e As EventArgs) Handles mnuInfoZuKostenplanung.Click
        Dim fVinfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe")
        Dim fileversion = "{0}"
        fileversion = String.Format(fileversion, fVinfo.FileVersion)
        Dim assemblyversion = "{0}.{1}.{2}.{3}"
        assemblyversion = String.Format(assemblyversion, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)

        Dim ret As String
        ret = ModBpIniNET.Bechwin_Eintrag("Programm Version", "Version", "")
        Dim allassemblies As String = ""
        For Each asm As Reflection.Assembly In My.Application.Info.LoadedAssemblies
            Dim filevers As String = ""
            Try
                ' An assembly without AssemblyFileVersionAttribute makes index 0 of the empty
                ' attribute array throw, which the catch turns into an empty file version.
                filevers = CType(asm.GetCustomAttributes(GetType(System.Reflection.AssemblyFileVersionAttribute), False)(0), System.Reflection.AssemblyFileVersionAttribute).Version
            Catch ex As Exception
                filevers = ""
            End Try
            allassemblies &= asm.FullName & IIf(asm.GlobalAssemblyCache, " aus GAC", "").ToString() & " Fileversion: " & filevers & vbNewLine
        Next
        MsgBox("Kostenplanung.exe" & vbNewLine & Trt("Dateiversion") & ": " & fileversion & vbNewLine & Trt("Assemblyversion") & ": " & assemblyversion & vbNewLine & Trt("QUALEVIA AVA - Version") & ": " & ret & vbNewLine & vbNewLine & Trt("Geladene Assemblies") & ": " & vbNewLine & allassemblies, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Info zur Kostenplanung"))

    End Sub

    ''' <summary>
    ''' Renumbers the positions under the current detail and then refills the grid. The parent tree
    ''' node is looked up in TvDetailTreeNodeCache under "D" plus the detail ID, and a failed lookup
    ''' passes Nothing to fillFlexNeu.
    ''' </summary>
    Private Sub mnuNeuNummerierenVonPositionen_Click(sender As Object, e As EventArgs) Handles mnuNeuNummerierenVonPositionen.Click
        If Not bIsKostenschaetzungView Then
            Exit Sub
        End If
        Dim curBkbNet = KoProjektAktuell.KoBKBNetAktuell
        If Not curBkbNet Is Nothing Then
            Dim bkbDetail = curBkbNet.KoBKBNetDetailAktuell
            If Not bkbDetail Is Nothing Then
                curBkbNet.NeuNummerierenPositionen(bkbDetail)
                Dim iparent As TreeNode = Nothing
                Try
                    iparent = CType(curBkbNet.TvDetailTreeNodeCache("D" & CStr(bkbDetail.ID)), TreeNode)
                Catch ex As Exception
                    iparent = Nothing
                End Try
                fillFlexNeu(iparent, bkbDetail, False)
            End If
        End If
    End Sub

    Private Sub popmnuVergleichSchaetzungsauswahl_Click(sender As Object, e As EventArgs) Handles popmnuVergleichSchaetzungsauswahl.Click
        'Aktuell ist im Kostenschätzungs-TV-Baum oder Projektbaum-TV-Baum eine Kostenschätzung selektiert -> egal welche!
        If tvProjekte.SelectedNode.Name.Substring(0, 1) <> "X" Then
            MsgBox(Trt("Keine Schätzungsart aktiv!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Vergleich Schätzungsauswahl"))
            Exit Sub
        End If
        'jetzt wollen wir eine Auswahlliste der BKBNet's bauen, denn es sollen ja nicht immer alle angezeigt werden:
        Dim bkbNeuColl As New Collection
        Dim bkbNeuCollKeys As String = ""
        ' Children not found in KoBKBNetCol are skipped. Each estimate found is added under the
        ' key "I" plus its ID, and those with ShowInUebersicht set form the comma list of
        ' preselected keys.
        For Each nod As TreeNode In tvProjekte.SelectedNode.Nodes
            Dim key As String = nod.Name
            Dim bkbNet As cKoBKBNet = Nothing
            If KoProjektAktuell.KoBKBNetCol.Contains(key) Then
                bkbNet = KoProjektAktuell.KoBKBNetCol(key)
                bkbNeuColl.Add(bkbNet, "I" & CStr(bkbNet.ID))
                If bkbNet.ShowInUebersicht Then
                    bkbNeuCollKeys &= ",I" & CStr(bkbNet.ID)
                End If
            End If
        Next
        If bkbNeuCollKeys.StartsWith(",") Then bkbNeuCollKeys = bkbNeuCollKeys.Substring(1)
        If bkbNeuColl.Count > 0 Then
            'Jetzt wollen wir mal die auswahlliste bauen:
            Dim frm = New frmAuswahl
            frm.bWithMultilineSelect = True
            frm.sMultiLineSelectPreSelectionKeys = bkbNeuCollKeys

            frm.CollOfSingleDBObjects = bkbNeuColl
            frm.typeOfObjects = GetType(cKoBKBNet)
            frm.ShowDialog()
            ' A RetID above 0 means the selection was confirmed. Otherwise no estimate is changed
            ' and the comparison view is not rebuilt.
            If frm.RetID > 0 Then
                Dim retIDs As String = frm.RetIDs
                ' RetIDs is wrapped in commas so that each ID is matched as a whole. Example:
                ' "3,12" becomes ",3,12,", so estimate 12 finds ",12," while estimate 2 does not
                ' find ",2,".
                If retIDs.StartsWith(",") = False Then retIDs = "," & retIDs
                If retIDs.EndsWith(",") = False Then retIDs = retIDs & ","
                For Each bkbN As cKoBKBNet In bkbNeuColl
                    Dim tempIds As String = "," & CStr(bkbN.ID) & ","
                    If retIDs.Contains(tempIds) Then
                        bkbN.ShowInUebersicht = True
                    Else
                        bkbN.ShowInUebersicht = False
                    End If
                    ' Every offered estimate is saved, selected or not, so deselected ones lose
                    ' ShowInUebersicht in the database before viewKostenschaetzungVgl rebuilds the
                    ' view.
                    bkbN.Speichern()
                Next
                viewKostenschaetzungVgl(tvProjekte.SelectedNode)
            End If
            frm.Dispose()
        End If
    End Sub

    Private Sub mnuAktualisierenProjektbaum_Click(sender As Object, e As EventArgs) Handles mnuAktualisierenProjektbaum.Click
        'aktualisiert die Kostenliste = Projektbaum:
        Dim args = New KeyEventArgs(Keys.Enter)
        ' Refreshes the project tree by sending a simulated Enter key to the filter combo's KeyUp
        ' handler.
        cmbProFilter_KeyUp(cmbProFilter, args)
    End Sub

    Private Sub mnuProjektkostenauswertung_Click(sender As Object, e As EventArgs) Handles mnuProjektkostenauswertung.Click
        call_mnuproKos_click("")
    End Sub

    ''' <summary>
    ''' Runs the project cost evaluation through a COM component. Without a project number, a
    ''' selection dialog comes first; its return value is parsed with Val, and a positive ID shows
    ''' the cost status for that ID. With a project number, Make_ProKos_Kostenstand is called
    ''' directly with retID still 0.
    ''' </summary>
    Private Sub call_mnuproKos_click(Optional sD As String = "")
        Dim bFromAuswahl As Boolean
        Dim retID As Long
        If KoProjektAktuell Is Nothing Then Exit Sub
        Dim proKos As bp_AVA_ProKos.cls_AVA_ProKos
        Dim proNr As String
        Dim sProName As String = ""

        ' Any error jumps to einErr. In the design environment the debugger breaks and Resume
        ' retries the failing line; otherwise Resume Next continues after it.
        On Error GoTo einErr

        proKos = New bp_AVA_ProKos.cls_AVA_ProKos
        If proKos Is Nothing Then
            MsgBox(Trt("Keine Daten vorhanden!"), MsgBoxStyle.SystemModal + MsgBoxStyle.Critical + MsgBoxStyle.Question, "bp_AVA_ProKos.dll")
            Exit Sub
        End If

        proNr = KoProjektAktuell.ProNr
        If proNr = "" Then
            retID = Val(proKos.Show_Auswahl(proNr, sProName, bFromAuswahl, sD, True, True))
            If retID > 0 Then
                proKos.Show_ProKos_Kostenstand("", "", CInt(retID), sD, 2, False, False)
            End If
        Else
            proKos.Make_ProKos_Kostenstand(proNr, sProName, bFromAuswahl, CInt(retID), sD, False, False, 0)
        End If

        ' On the normal path Err is cleared, so execution falls through einErr without the error
        ' branch and reaches the COM release below.
        Err.Clear()
einErr:
        If Err.Number <> 0 Then
            If modDebug.IsDesignNET() Then
                Debugger.Break()
                Resume
            End If
            Resume Next
        End If
        If Not proKos Is Nothing AndAlso Marshal.IsComObject(proKos) Then Marshal.ReleaseComObject(proKos)
        proKos = Nothing
    End Sub

    Private Sub popmnuSchaetzungKopierenAktive_Click(sender As Object, e As EventArgs) Handles popmnuSchaetzungKopierenAktive.Click
        ' Forwards to the main-menu handler with Nothing for sender and arguments, so that handler
        ' receives no event data.
        mnuKopiereAktSchaetzung_Click(Nothing, Nothing)
    End Sub

    Private Sub popmnuSchaetzungLoeschen_Click(sender As Object, e As EventArgs) Handles popmnuSchaetzungLoeschen.Click
        ' Forwards to the main-menu delete handler in the same way, with Nothing for sender and
        ' arguments.
        mnuKostenschaetzungLoeschen_Click(Nothing, Nothing)
    End Sub

    Private Sub mnuFreieEingabePosition_Click(sender As Object, e As EventArgs) Handles mnuFreieEingabePosition.Click
        ' The three main-menu position insert commands work only in estimate view and otherwise
        ' forward to the matching context-menu handlers.
        If bIsKostenschaetzungView = False Then Exit Sub
        popmnuPositionFreieEingabeEinfuegen_Click(Nothing, Nothing)
    End Sub

    Private Sub mnuStammtextePosition_Click(sender As Object, e As EventArgs) Handles mnuStammtextePosition.Click
        If bIsKostenschaetzungView = False Then Exit Sub
        popmnuPositionStammtexteEinfuegen_Click(Nothing, Nothing)
    End Sub

    Private Sub mnuLeistungsverzeichnisPosition_Click(sender As Object, e As EventArgs) Handles mnuLeistungsverzeichnisPosition.Click
        If bIsKostenschaetzungView = False Then Exit Sub
        popmnuPositionEinfuegenAVA_Click(Nothing, Nothing)
    End Sub

End Class
